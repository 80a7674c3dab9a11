// Stand-in for the Crystal Reports and NiceLabel engines that Fenbenex.AllPrint.Report hands .rpt and .lbl
// documents to. Neither engine can be had here. Plain stand-in: one page that shows the document, the engine that
// would render it, the database it would read and the parameter values it was given.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

namespace ReportEngine
{
    public static class DocumentRenderer
    {
        public static List<Bitmap> Render(string documentPath, string engineName, string database,
                                          IEnumerable<KeyValuePair<string, string>> parameters,
                                          int dpi, bool landscape)
        {
            if (!File.Exists(documentPath)) throw new FileNotFoundException(documentPath + " does not exist.", documentPath);
            int w = (int)(8.5 * dpi), h = 11 * dpi;
            var page = new Bitmap(landscape ? h : w, landscape ? w : h);
            page.SetResolution(dpi, dpi);
            using (Graphics g = Graphics.FromImage(page))
            using (var title = new Font(FontFamily.GenericSansSerif, dpi / 5f, FontStyle.Bold, GraphicsUnit.Pixel))
            using (var body = new Font(FontFamily.GenericSansSerif, dpi / 8f, GraphicsUnit.Pixel))
            {
                g.Clear(Color.White);
                float x = dpi / 2f, y = dpi / 2f, line = body.GetHeight(g) * 1.3f;
                g.DrawString(Path.GetFileName(documentPath), title, Brushes.Black, x, y);
                y += title.GetHeight(g) * 1.5f;
                g.DrawString(engineName + " document (rendered by the stand-in engine)", body, Brushes.Black, x, y); y += line;
                if (!string.IsNullOrEmpty(database)) { g.DrawString("Database: " + database, body, Brushes.Black, x, y); y += line; }
                y += line;
                foreach (var p in parameters)
                {
                    g.DrawString(p.Key + " = " + p.Value, body, Brushes.Black, x, y);
                    y += line;
                }
            }
            return new List<Bitmap> { page };
        }
    }
}
