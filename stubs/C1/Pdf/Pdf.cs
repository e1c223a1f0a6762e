// Stand-in for ComponentOne C1Pdf, written from the project's callers: pages of images (metafiles are
// rendered to bitmaps first) written to PDF with PDFsharp; a font resolver serves text on Linux.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;

namespace C1.C1Pdf
{
    public enum FontTypeEnum { Standard, TrueType, Embedded }
    public enum ImageQualityEnum { Low, Default, High }

    /// <summary>A PDF built page by page: NewPage, PageSize, DrawImage/DrawString, Save.</summary>
    public class C1PdfDocument : IDisposable
    {
        internal class Page
        {
            public SizeF Size;
            public readonly List<Action<XGraphics>> Draw = new List<Action<XGraphics>>();
        }
        readonly List<Page> _pages = new List<Page>();
        int _current = -1;
        readonly SizeF _defaultSize;

        public C1PdfDocument() : this(PaperKind.Letter) { }
        public C1PdfDocument(PaperKind paperKind) : this(paperKind, false) { }
        public C1PdfDocument(PaperKind paperKind, bool landscape)
        {
            var s = PaperSize(paperKind);
            _defaultSize = landscape ? new SizeF(s.Height, s.Width) : s;
            NewPage();
        }
        public C1PdfDocument(SizeF pageSize) { _defaultSize = pageSize; NewPage(); }

        /// <summary>
        /// FontType and Compression are only stored. Save leaves font embedding and stream
        /// compression to PDFsharp's defaults, where C1Pdf chooses them from these settings.
        /// </summary>
        public FontTypeEnum FontType { get; set; } = FontTypeEnum.TrueType;
        public ImageQualityEnum ImageQuality { get; set; } = ImageQualityEnum.Default;
        public bool Compression { get; set; } = true;
        public PageCollection Pages => new PageCollection(this);
        public int CurrentPage { get => _current; set => _current = Math.Max(-1, Math.Min(value, _pages.Count - 1)); }
        public DocumentInfo DocumentInfo { get; } = new DocumentInfo();

        /// <summary>Points (1/72 inch) of the current page.</summary>
        public SizeF PageSize
        {
            get => _current >= 0 ? _pages[_current].Size : _defaultSize;
            set { if (_current < 0) NewPage(); _pages[_current].Size = value; }
        }
        public RectangleF PageRectangle => new RectangleF(PointF.Empty, PageSize);

        public void NewPage() { _pages.Add(new Page { Size = _current >= 0 ? _pages[_current].Size : _defaultSize }); _current = _pages.Count - 1; }

        int Dpi => ImageQuality == ImageQualityEnum.High ? 300 : ImageQuality == ImageQualityEnum.Low ? 96 : 150;

        /// <summary>Draws an image into rc (points); a metafile is rendered to a bitmap at the quality's resolution.</summary>
        public void DrawImage(Image img, RectangleF rc)
        {
            if (img == null) return;
            if (_current < 0) NewPage();
            byte[] png;
            // Metafiles are turned into bitmaps here, so their lines and text are pixels in the
            // PDF, unlike C1Pdf, which draws metafile records as vector graphics. At Default
            // quality, a 72 by 36 point box becomes a 150 by 75 pixel bitmap.
            if (img is Metafile mf)
            {
                int w = Math.Max(1, (int)Math.Round(rc.Width / 72f * Dpi)), h = Math.Max(1, (int)Math.Round(rc.Height / 72f * Dpi));
                using (var bmp = new Bitmap(w, h))
                {
                    bmp.SetResolution(Dpi, Dpi);
                    using (var g = Graphics.FromImage(bmp))
                    {
                        g.Clear(Color.White);
                        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
                        g.DrawImage(mf, new Rectangle(0, 0, w, h));
                    }
                    png = ToPng(bmp);
                }
            }
            else png = ToPng(img);
            _pages[_current].Draw.Add(gfx =>
            {
                using (var ms = new MemoryStream(png))
                using (var x = XImage.FromStream(ms))
                    gfx.DrawImage(x, rc.X, rc.Y, rc.Width, rc.Height);
            });
        }
        /// <summary>
        /// Alignment and size mode are dropped, so the image is always stretched to fill rc. C1Pdf
        /// clips, stretches or scales the image and aligns it as asked.
        /// </summary>
        public void DrawImage(Image img, RectangleF rc, ContentAlignment align, ImageSizeModeEnum mode) => DrawImage(img, rc);
        static byte[] ToPng(Image img) { using (var ms = new MemoryStream()) { img.Save(ms, ImageFormat.Png); return ms.ToArray(); } }

        public void DrawString(string text, Font font, Color color, RectangleF rc)
        {
            if (_current < 0) NewPage();
            string family = font.FontFamily.Name; double size = font.SizeInPoints; var style = (XFontStyleEx)(int)font.Style;
            _pages[_current].Draw.Add(gfx =>
            {
                FontResolver.Install();
                var xf = new XFont(family, size, style);
                gfx.DrawString(text, xf, new XSolidBrush(XColor.FromArgb(color.ToArgb())), new XRect(rc.X, rc.Y, rc.Width, rc.Height), XStringFormats.TopLeft);
            });
        }
        public void DrawString(string text, Font font, Brush brush, RectangleF rc) => DrawString(text, font, (brush as SolidBrush)?.Color ?? Color.Black, rc);
        public void DrawRectangle(Pen pen, RectangleF rc)
        {
            if (_current < 0) NewPage();
            var c = pen.Color; double w = pen.Width;
            _pages[_current].Draw.Add(g => g.DrawRectangle(new XPen(XColor.FromArgb(c.ToArgb()), w), rc.X, rc.Y, rc.Width, rc.Height));
        }
        public void DrawLine(Pen pen, float x1, float y1, float x2, float y2)
        {
            if (_current < 0) NewPage();
            var c = pen.Color; double w = pen.Width;
            _pages[_current].Draw.Add(g => g.DrawLine(new XPen(XColor.FromArgb(c.ToArgb()), w), x1, y1, x2, y2));
        }

        public void Save(string fileName) { using (var fs = File.Create(fileName)) Save(fs); }
        public void Save(Stream stream)
        {
            using (var doc = new PdfDocument())
            {
                // Only Title and Author are written. Subject and Creator of DocumentInfo never
                // reach the file, unlike C1Pdf.
                if (!string.IsNullOrEmpty(DocumentInfo.Title)) doc.Info.Title = DocumentInfo.Title;
                if (!string.IsNullOrEmpty(DocumentInfo.Author)) doc.Info.Author = DocumentInfo.Author;
                foreach (var p in _pages.DefaultIfEmpty(new Page { Size = _defaultSize }))
                {
                    var page = doc.AddPage();
                    page.Width = XUnit.FromPoint(p.Size.Width);
                    page.Height = XUnit.FromPoint(p.Size.Height);
                    using (var gfx = XGraphics.FromPdfPage(page))
                        foreach (var d in p.Draw) d(gfx);
                }
                doc.Save(stream, false);
            }
        }
        public void Clear() { _pages.Clear(); _current = -1; }
        public void Dispose() { _pages.Clear(); }

        internal void RemoveAll() { _pages.Clear(); _current = -1; }
        internal int PageCount => _pages.Count;
        internal void RemoveAt(int i) { _pages.RemoveAt(i); _current = Math.Min(_current, _pages.Count - 1); }

        /// <summary>Paper sizes in points.</summary>
        static SizeF PaperSize(PaperKind k)
        {
            switch (k)
            {
                case PaperKind.A3: return new SizeF(842, 1191);
                case PaperKind.A4: case PaperKind.A4Small: return new SizeF(595, 842);
                case PaperKind.A5: return new SizeF(420, 595);
                case PaperKind.B4: return new SizeF(729, 1032);
                case PaperKind.B5: return new SizeF(516, 729);
                case PaperKind.Legal: return new SizeF(612, 1008);
                case PaperKind.Tabloid: case PaperKind.Ledger: return new SizeF(792, 1224);
                default: return new SizeF(612, 792);
            }
        }
    }
    public enum ImageSizeModeEnum { Clip, Stretch, Scale }

    public class DocumentInfo
    {
        public string Title { get; set; }
        public string Author { get; set; }
        public string Subject { get; set; }
        public string Creator { get; set; }
    }

    public class PageCollection
    {
        readonly C1PdfDocument _doc;
        internal PageCollection(C1PdfDocument d) { _doc = d; }
        public int Count => _doc.PageCount;
        public void Clear() => _doc.RemoveAll();
        public void RemoveAt(int index) => _doc.RemoveAt(index);
    }

    /// <summary>Maps any family to a TrueType file of the machine (Windows fonts or /usr/share/fonts).</summary>
    internal class FontResolver : IFontResolver
    {
        static bool _installed;
        static readonly Dictionary<string, string> Files = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        internal static void Install()
        {
            if (_installed) return;
            _installed = true;
            if (GlobalFontSettings.FontResolver != null) return;
            var dirs = new[] { Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts", "/usr/local/share/fonts" };
            foreach (var d in dirs.Where(d => !string.IsNullOrEmpty(d) && Directory.Exists(d)))
                foreach (var f in Directory.EnumerateFiles(d, "*.ttf", SearchOption.AllDirectories))
                    Files[Path.GetFileNameWithoutExtension(f)] = f;
            try { GlobalFontSettings.FontResolver = new FontResolver(); } catch (InvalidOperationException) { }
        }
        public FontResolverInfo ResolveTypeface(string familyName, bool bold, bool italic)
        {
            string key = familyName.Replace(" ", "") + (bold ? "-Bold" : "") + (italic ? (bold ? "Oblique" : "-Oblique") : "");
            if (Files.ContainsKey(key)) return new FontResolverInfo(key);
            if (Files.ContainsKey(familyName.Replace(" ", ""))) return new FontResolverInfo(familyName.Replace(" ", ""), bold, italic);
            string fallback = bold ? "DejaVuSans-Bold" : "DejaVuSans";
            if (Files.ContainsKey(fallback)) return new FontResolverInfo(fallback);
            var any = Files.Keys.FirstOrDefault();
            return any == null ? null : new FontResolverInfo(any, bold, italic);
        }
        public byte[] GetFont(string faceName) => Files.TryGetValue(faceName, out var f) ? File.ReadAllBytes(f) : null;
    }
}
