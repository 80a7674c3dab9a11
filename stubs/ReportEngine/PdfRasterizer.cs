// Stand-in for a PDF rasteriser (the engine that turns PDF pages into pictures for printing and previewing).
// Pages that are whole images (as the PDF files Fenbenex.AllPrint writes) are read straight from their JPEG
// streams; any other PDF is handed to poppler's pdftoppm or to Ghostscript when one of them is installed.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Text;

namespace ReportEngine
{
    public static class PdfRasterizer
    {
        public static List<Bitmap> Render(string pdfPath, int dpi)
        {
            byte[] data = File.ReadAllBytes(pdfPath);
            var pages = ReadJpegPages(data);
            if (pages.Count > 0) return pages;
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                string prefix = Path.Combine(dir, "page");
                if (!Run("pdftoppm", "-r " + dpi + " -png \"" + pdfPath + "\" \"" + prefix + "\"") &&
                    !Run("gs", "-q -dNOPAUSE -dBATCH -sDEVICE=png16m -r" + dpi + " -sOutputFile=\"" + prefix + "-%03d.png\" \"" + pdfPath + "\""))
                    throw new InvalidOperationException("No PDF renderer found for " + pdfPath + " (install poppler-utils or ghostscript).");
                var files = Directory.GetFiles(dir, "page*.png");
                Array.Sort(files, StringComparer.Ordinal);
                foreach (string f in files)
                    using (var img = Image.FromFile(f)) pages.Add(new Bitmap(img));
                return pages;
            }
            finally { try { Directory.Delete(dir, true); } catch { } }
        }

        // Image XObjects with /DCTDecode hold a whole JPEG file between "stream" and "endstream".
        static List<Bitmap> ReadJpegPages(byte[] data)
        {
            var pages = new List<Bitmap>();
            string text = Encoding.GetEncoding(28591).GetString(data);
            int pos = 0;
            while ((pos = text.IndexOf("/DCTDecode", pos, StringComparison.Ordinal)) >= 0)
            {
                int s = text.IndexOf("stream", pos, StringComparison.Ordinal);
                if (s < 0) break;
                s += 6;
                if (text[s] == '\r') s++;
                if (text[s] == '\n') s++;
                int e = text.IndexOf("endstream", s, StringComparison.Ordinal);
                if (e < 0) break;
                using (var ms = new MemoryStream(data, s, e - s))
                    pages.Add(new Bitmap(Image.FromStream(ms)));
                pos = e;
            }
            return pages;
        }

        static bool Run(string tool, string args)
        {
            try
            {
                using (var p = Process.Start(new ProcessStartInfo(tool, args) { UseShellExecute = false, CreateNoWindow = true, RedirectStandardError = true }))
                {
                    p.StandardError.ReadToEnd();
                    p.WaitForExit();
                    return p.ExitCode == 0;
                }
            }
            catch (System.ComponentModel.Win32Exception) { return false; }
        }
    }
}
