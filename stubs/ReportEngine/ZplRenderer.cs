// Stand-in for a ZPL label renderer (the engine that turns Zebra ZPL commands into a picture of the label).
// Plain stand-in: it draws the text fields (^FO/^FT + ^A/^CF + ^FD...^FS) and boxes (^GB) of each ^XA...^XZ label;
// a barcode field (^B*) is drawn as a framed box holding its data text. Other commands are ignored.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Globalization;

namespace ReportEngine
{
    public static class ZplRenderer
    {
        /// <summary>One bitmap per ^XA...^XZ label, widthInches x heightInches at dpi (^PW/^LL override the size).</summary>
        public static List<Bitmap> Render(string zpl, int dpi, double widthInches, double heightInches, bool antiAlias)
        {
            var pages = new List<Bitmap>();
            if (zpl == null) return pages;
            foreach (string label in SplitLabels(zpl))
            {
                int width = (int)Math.Round(widthInches * dpi), height = (int)Math.Round(heightInches * dpi);
                string[] cmds = label.Split('^');
                foreach (string c in cmds)
                {
                    if (c.StartsWith("PW")) width = Int(Arg(c, 2, 0), width);
                    if (c.StartsWith("LL")) height = Int(Arg(c, 2, 0), height);
                }
                var bmp = new Bitmap(Math.Max(width, 1), Math.Max(height, 1));
                bmp.SetResolution(dpi, dpi);
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    g.Clear(Color.White);
                    g.SmoothingMode = antiAlias ? SmoothingMode.AntiAlias : SmoothingMode.None;
                    g.TextRenderingHint = antiAlias ? TextRenderingHint.AntiAlias : TextRenderingHint.SingleBitPerPixelGridFit;
                    DrawLabel(g, cmds);
                }
                pages.Add(bmp);
            }
            return pages;
        }

        static IEnumerable<string> SplitLabels(string zpl)
        {
            int pos = 0;
            while (true)
            {
                int start = zpl.IndexOf("^XA", pos, StringComparison.OrdinalIgnoreCase);
                if (start < 0) yield break;
                int end = zpl.IndexOf("^XZ", start + 3, StringComparison.OrdinalIgnoreCase);
                if (end < 0) end = zpl.Length;
                yield return zpl.Substring(start + 3, end - start - 3);
                pos = Math.Min(end + 3, zpl.Length);
            }
        }

        static void DrawLabel(Graphics g, string[] cmds)
        {
            int homeX = 0, homeY = 0, x = 0, y = 0, fontHeight = 30, defaultHeight = 30;
            bool baseline = false, barcode = false;
            foreach (string raw in cmds)
            {
                string c = raw.Replace("\r", "").Replace("\n", "");
                if (c.Length < 2) continue;
                string code = c.Substring(0, 2).ToUpperInvariant();
                if (code == "LH") { homeX = Int(Arg(c, 2, 0), 0); homeY = Int(Arg(c, 2, 1), 0); }
                else if (code == "FO" || code == "FT")
                {
                    x = homeX + Int(Arg(c, 2, 0), 0); y = homeY + Int(Arg(c, 2, 1), 0);
                    baseline = code == "FT"; fontHeight = defaultHeight; barcode = false;
                }
                else if (code == "CF") defaultHeight = fontHeight = Int(Arg(c, 2, 1), defaultHeight);
                else if (c[0] == 'A' && c.Length > 1) fontHeight = Int(Arg(c, 1, 1), fontHeight);
                else if (c[0] == 'B' && code != "BY") barcode = true;
                else if (code == "GB")
                {
                    int w = Int(Arg(c, 2, 0), 1), h = Int(Arg(c, 2, 1), 1), t = Math.Max(Int(Arg(c, 2, 2), 1), 1);
                    if (t >= Math.Min(w, h)) g.FillRectangle(Brushes.Black, x, y, Math.Max(w, t), Math.Max(h, t));
                    else using (var pen = new Pen(Color.Black, t) { Alignment = PenAlignment.Inset }) g.DrawRectangle(pen, x, y, w, h);
                }
                else if (code == "FD")
                {
                    string text = c.Substring(2);
                    using (var font = new Font(FontFamily.GenericSansSerif, Math.Max(fontHeight, 4) * 0.75f, GraphicsUnit.Pixel))
                    {
                        SizeF size = g.MeasureString(text, font);
                        float top = baseline ? y - size.Height : y;
                        if (barcode)
                        {
                            var box = new RectangleF(x, top, size.Width + 8, Math.Max(size.Height * 2, fontHeight) + 8);
                            g.DrawRectangle(Pens.Black, box.X, box.Y, box.Width, box.Height);
                            g.DrawString(text, font, Brushes.Black, box.X + 4, box.Bottom - size.Height - 4);
                        }
                        else g.DrawString(text, font, Brushes.Black, x, top);
                    }
                }
            }
        }

        static string Arg(string cmd, int skip, int index)
        {
            string[] parts = cmd.Substring(Math.Min(skip, cmd.Length)).Split(',');
            return index < parts.Length ? parts[index].Trim() : "";
        }

        static int Int(string s, int fallback)
        {
            int v;
            return int.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out v) ? v : fallback;
        }
    }
}
