// Stand-in for Aspose.Pdf.Text (Font, FontRepository, TextBuilder, TextFragment, TextFragmentState,
// Position), as ReportManeger writes footers and notes: a line of text at a position (the left end
// of its baseline, in PDF user space) in a font and size. PDFsharp draws it.
using PdfSharp.Drawing;

namespace Aspose.Pdf.Text
{
    public class Font
    {
        internal Font(string fontName)
        {
            FontName = fontName;
        }

        internal string FontName { get; private set; }
    }

    public static class FontRepository
    {
        public static Font FindFont(string fontName)
        {
            return new Font(fontName);
        }
    }

    public class Position
    {
        public Position(double xIndent, double yIndent)
        {
            XIndent = xIndent;
            YIndent = yIndent;
        }

        internal double XIndent { get; private set; }
        internal double YIndent { get; private set; }
    }

    public class TextFragmentState
    {
        public Font Font { get; set; }
        public float FontSize { get; set; }
    }

    public class TextFragment
    {
        private readonly string _text;

        public TextFragment(string text)
        {
            _text = text ?? "";
            TextState = new TextFragmentState { FontSize = 12 };
            Position = new Position(0, 0);
        }

        public TextFragmentState TextState { get; private set; }
        public Position Position { get; set; }

        // The text's box at its position: from the baseline's left end, its width and height.
        public Rectangle Rectangle
        {
            get
            {
                XFont font = XFont();
                XSize size = XGraphics.CreateMeasureContext(new XSize(1000, 1000), XGraphicsUnit.Point, XPageDirection.Downwards).MeasureString(_text, font);
                return new Rectangle(Position.XIndent, Position.YIndent, Position.XIndent + size.Width, Position.YIndent + size.Height);
            }
        }

        internal XFont XFont()
        {
            FontResolver.Install();
            return new XFont(TextState.Font != null ? TextState.Font.FontName : "Arial", TextState.FontSize);
        }

        internal void Draw(Page page)
        {
            if (_text.Length == 0) return;
            using (XGraphics g = page.Graphics())
                g.DrawString(_text, XFont(), XBrushes.Black, page.ToPage(Position.XIndent, Position.YIndent), XStringFormats.BaseLineLeft);
        }
    }

    public class TextBuilder
    {
        private readonly Page _page;

        public TextBuilder(Page page)
        {
            _page = page;
        }

        public void AppendText(TextFragment textFragment)
        {
            textFragment.Draw(_page);
        }
    }
}
