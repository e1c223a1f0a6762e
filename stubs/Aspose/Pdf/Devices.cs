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
        /// <summary>
        /// One value serves both axes here, whereas Aspose.Pdf's Resolution can also take separate
        /// horizontal and vertical values.
        /// </summary>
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
                        WriteWithResolution(png, output);
                    }
                }
            }
        }

        // libgdiplus writes no pHYs chunk, so a reader would take the image for 96 dpi: the chunk
        // with the resolution goes in after IHDR.
        private void WriteWithResolution(Bitmap png, Stream output)
        {
            byte[] encoded;
            using (MemoryStream ms = new MemoryStream())
            {
                png.Save(ms, ImageFormat.Png);
                encoded = ms.ToArray();
            }
            uint perMetre = (uint)System.Math.Round(_resolution.X / 0.0254);
            byte[] chunk = new byte[21];
            byte[] type = { (byte)'p', (byte)'H', (byte)'Y', (byte)'s' };
            PutUInt(chunk, 0, 9);
            type.CopyTo(chunk, 4);
            PutUInt(chunk, 8, perMetre);
            PutUInt(chunk, 12, perMetre);
            chunk[16] = 1;
            PutUInt(chunk, 17, Crc(chunk, 4, 13));
            const int afterHeader = 8 + 25;
            output.Write(encoded, 0, afterHeader);
            output.Write(chunk, 0, chunk.Length);
            output.Write(encoded, afterHeader, encoded.Length - afterHeader);
        }

        private static void PutUInt(byte[] b, int at, uint v)
        {
            b[at] = (byte)(v >> 24); b[at + 1] = (byte)(v >> 16); b[at + 2] = (byte)(v >> 8); b[at + 3] = (byte)v;
        }

        private static uint Crc(byte[] b, int start, int count)
        {
            uint c = 0xFFFFFFFF;
            for (int i = start; i < start + count; i++)
            {
                c ^= b[i];
                for (int k = 0; k < 8; k++) c = (c & 1) != 0 ? 0xEDB88320 ^ (c >> 1) : c >> 1;
            }
            return ~c;
        }
    }
}
