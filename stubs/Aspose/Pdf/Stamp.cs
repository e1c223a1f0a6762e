// Stand-in for Aspose.Pdf.Stamp, ImageStamp, HorizontalAlignment and VerticalAlignment, as
// ReportManeger places logos and the out-of-spec mark: aligned in the page's media box with
// margins, at the given width and height (the image's own size where they are 0).
using PdfSharp.Drawing;

namespace Aspose.Pdf
{
    public enum HorizontalAlignment
    {
        Left,
        Center,
        Right
    }

    public enum VerticalAlignment
    {
        Top,
        Center,
        Bottom
    }

    public abstract class Stamp
    {
        public HorizontalAlignment HorizontalAlignment { get; set; }
        public VerticalAlignment VerticalAlignment { get; set; }
        public double TopMargin { get; set; }
        public double LeftMargin { get; set; }
        public double RightMargin { get; set; }

        internal abstract void Put(Page page, XGraphics g);

        // Top left corner, in PDF user space, of a stamp of this size on the page.
        internal XPoint Place(Page page, double width, double height)
        {
            Rectangle box = page.MediaBox;
            double x = HorizontalAlignment == HorizontalAlignment.Left ? box.LLX + LeftMargin
                : HorizontalAlignment == HorizontalAlignment.Right ? box.URX - RightMargin - width
                : box.LLX + (box.Width - width) / 2;
            double y = VerticalAlignment == VerticalAlignment.Top ? box.URY - TopMargin
                : VerticalAlignment == VerticalAlignment.Bottom ? box.LLY + height
                : box.LLY + (box.Height + height) / 2;
            return new XPoint(x, y);
        }
    }

    public class ImageStamp : Stamp
    {
        private readonly string _fileName;

        public ImageStamp(string fileName)
        {
            _fileName = fileName;
        }

        public double Width { get; set; }
        public double Height { get; set; }

        // 0..100; PDFsharp keeps the image as it is.
        public int Quality { get; set; }

        internal override void Put(Page page, XGraphics g)
        {
            using (XImage image = XImage.FromFile(_fileName))
            {
                double width = Width > 0 ? Width : image.PointWidth;
                double height = Height > 0 ? Height : image.PointHeight;
                XPoint corner = Place(page, width, height);
                g.DrawImage(image, new XRect(page.ToPage(corner.X, corner.Y), new XSize(width, height)));
            }
        }
    }
}
