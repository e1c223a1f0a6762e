// Stand-in for Aspose.Pdf.PageCollection, Page, Rectangle, PageSize and Rotation, written from the
// callers in VALVIRIO.SystemDrawing: 1-based pages, count, add and insert the pages of another document, delete
// pages, media box, stamps and images. PDFsharp does the work.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using PdfSharp.Drawing;
using PdfSharp.Pdf;

namespace Aspose.Pdf
{
    public class PageCollection : IEnumerable<Page>
    {
        private readonly Document _document;

        internal PageCollection(Document document)
        {
            _document = document;
        }

        public int Count
        {
            get { return _document.Pdf.PageCount; }
        }

        // 1-based.
        public Page this[int index]
        {
            get { return new Page(_document, _document.Pdf.Pages[index - 1]); }
        }

        public void Add(PageCollection pages)
        {
            Insert(Count + 1, pages);
        }

        // The pages of another document go in before page number index (1-based).
        public void Insert(int index, PageCollection pages)
        {
            using (PdfDocument source = pages._document.OpenForImport())
            {
                for (int i = 0; i < source.PageCount; i++)
                {
                    _document.Pdf.Pages.Insert(index - 1 + i, source.Pages[i]);
                }
            }
        }

        public void Delete(int[] pages)
        {
            foreach (int number in pages.Distinct().OrderByDescending(n => n))
            {
                _document.Pdf.Pages.RemoveAt(number - 1);
            }
        }

        public IEnumerator<Page> GetEnumerator()
        {
            for (int i = 1; i <= Count; i++) yield return this[i];
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public class Page
    {
        internal readonly Document Document;
        internal readonly PdfPage PdfPage;

        internal Page(Document document, PdfPage page)
        {
            Document = document;
            PdfPage = page;
        }

        public int Number
        {
            get { return Array.IndexOf(PdfPage.Owner.Pages.Cast<PdfPage>().ToArray(), PdfPage) + 1; }
        }

        public Rectangle MediaBox
        {
            get { PdfRectangle box = PdfPage.MediaBox; return new Rectangle(box.X1, box.Y1, box.X2, box.Y2); }
            set { PdfPage.MediaBox = new PdfRectangle(new XPoint(value.LLX, value.LLY), new XPoint(value.URX, value.URY)); }
        }

        // The visible page: the crop box, which is the media box unless the page sets another.
        public Rectangle Rect
        {
            get { PdfRectangle box = PdfPage.EffectiveCropBoxReadOnly; return new Rectangle(box.X1, box.Y1, box.X2, box.Y2); }
        }

        public Rotation Rotate
        {
            get
            {
                switch (((PdfPage.Rotate % 360) + 360) % 360)
                {
                    case 90: return Rotation.on90;
                    case 180: return Rotation.on180;
                    case 270: return Rotation.on270;
                    default: return Rotation.None;
                }
            }
        }

        public void AddStamp(Stamp stamp)
        {
            using (XGraphics g = Graphics())
            {
                stamp.Put(this, g);
            }
        }

        public void AddImage(string imageStream, Rectangle imageRect)
        {
            using (XGraphics g = Graphics())
            using (XImage image = XImage.FromFile(imageStream))
            {
                g.DrawImage(image, new XRect(ToPage(imageRect.LLX, imageRect.URY), new XSize(imageRect.Width, imageRect.Height)));
            }
        }

        // Drawing on top of the page's content.
        internal XGraphics Graphics()
        {
            return XGraphics.FromPdfPage(PdfPage, XGraphicsPdfPageOptions.Append);
        }

        // PDF user space (y up) to PDFsharp's drawing space (y down from the page height; PDFsharp
        // writes x unchanged and y as the media box's height less y, whatever the box's origin).
        internal XPoint ToPage(double x, double y)
        {
            PdfRectangle box = PdfPage.MediaBox;
            return new XPoint(x, box.Height - y);
        }
    }

    public class Rectangle
    {
        public Rectangle(double llx, double lly, double urx, double ury)
        {
            LLX = llx;
            LLY = lly;
            URX = urx;
            URY = ury;
        }

        public double LLX { get; set; }
        public double LLY { get; set; }
        public double URX { get; set; }
        public double URY { get; set; }

        public double Width
        {
            get { return URX - LLX; }
        }

        public double Height
        {
            get { return URY - LLY; }
        }
    }

    // Page sizes in points.
    public class PageSize
    {
        private PageSize(double width, double height)
        {
            Width = width;
            Height = height;
        }

        public static PageSize PageLetter
        {
            get { return new PageSize(612, 792); }
        }

        public double Width { get; private set; }
        public double Height { get; private set; }
    }

    public enum Rotation
    {
        None,
        on90,
        on180,
        on270
    }
}
