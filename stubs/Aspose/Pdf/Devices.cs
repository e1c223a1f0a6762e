// Stand-in for Aspose.Pdf.Devices (Resolution, PngDevice), as PrintPreviewDialog and the stand-in's
// PdfViewer turn a page into an image: the page, as the document holds it now, is drawn by
// Docnet.Core (PDFium) at the resolution onto a white PNG.
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using Docnet.Core;
using Docnet.Core.Models;
using Docnet.Core.Readers;

namespace Aspose.Pdf.Devices
{
    public class Resolution
    {
        public Resolution(int value)
        {
            X = value;
        }

        internal int X { get; private set; }
    }

    public class PngDevice
    {
        private readonly Resolution _resolution;

        public PngDevice(Resolution resolution)
        {
            _resolution = resolution;
        }

        public void Process(Page page, Stream output)
        {
            int index = page.Number - 1;
            byte[] content = page.Document.Content();
            lock (DocLib.Instance)
            {
                using (IDocReader reader = DocLib.Instance.GetDocReader(content, new PageDimensions(_resolution.X / 72.0)))
                using (IPageReader pageReader = reader.GetPageReader(index))
                {
                    int width = pageReader.GetPageWidth(), height = pageReader.GetPageHeight();
                    byte[] bgra = pageReader.GetImage();
                    using (Bitmap rendered = new Bitmap(width, height, PixelFormat.Format32bppArgb))
                    using (Bitmap png = new Bitmap(width, height, PixelFormat.Format32bppArgb))
                    {
                        BitmapData data = rendered.LockBits(new System.Drawing.Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
                        for (int y = 0; y < height; y++) Marshal.Copy(bgra, y * width * 4, data.Scan0 + y * data.Stride, width * 4);
                        rendered.UnlockBits(data);
                        png.SetResolution(_resolution.X, _resolution.X);
                        using (Graphics g = Graphics.FromImage(png))
                        {
                            g.Clear(Color.White);
                            g.DrawImageUnscaled(rendered, 0, 0);
                        }
                        png.Save(output, ImageFormat.Png);
                    }
                }
            }
        }
    }
}
