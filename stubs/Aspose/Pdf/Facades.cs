// Stand-in for Aspose.Pdf.Facades (PdfFileSecurity, DocumentPrivilege, KeySize, Algorithm,
// PdfViewer), as ReportManeger encrypts the finished report and prints it. PDFsharp encrypts
// (128-bit AES, owner password, print permissions); printing draws each page's
// image from the stand-in's PngDevice (PDFium) onto a System.Drawing.Printing.PrintDocument.
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using PdfSharp.Pdf.Security;

namespace Aspose.Pdf.Facades
{
    public enum KeySize
    {
        x128
    }

    public enum Algorithm
    {
        AES
    }

    public class DocumentPrivilege
    {
        private DocumentPrivilege()
        {
        }

        // A new privilege set that allows nothing.
        public static DocumentPrivilege ForbidAll
        {
            get { return new DocumentPrivilege(); }
        }

        public bool AllowPrint { get; set; }
        public bool AllowScreenReaders { get; set; }

        // 0 none, 1 low resolution, 2 full quality.
        public int PrintAllowLevel { get; set; }
    }

    public class PdfFileSecurity
    {
        private readonly Document _document;

        public PdfFileSecurity(Document inputDoc)
        {
            _document = inputDoc;
        }

        public bool EncryptFile(string userPassword, string ownerPassword, DocumentPrivilege privilege, KeySize keySize, Algorithm cipher)
        {
            PdfSecuritySettings settings = _document.Pdf.SecuritySettings;
            settings.UserPassword = userPassword ?? "";
            settings.OwnerPassword = ownerPassword;
            settings.PermitPrint = privilege.AllowPrint && privilege.PrintAllowLevel > 0;
            settings.PermitFullQualityPrint = privilege.AllowPrint && privilege.PrintAllowLevel > 1;
            // PDFsharp has no permission for screen readers alone; content extraction stays forbidden.
            settings.PermitExtractContent = false;
            settings.PermitModifyDocument = false;
            settings.PermitAnnotations = false;
            settings.PermitFormsFill = false;
            settings.PermitAssembleDocument = false;
            // The keySize and cipher arguments are not read, and 128-bit AES is always set,
            // whereas Aspose.Pdf encrypts with the key size and algorithm passed in.
            _document.Pdf.SecurityHandler.SetEncryptionToV4UsingAES();
            return true;
        }

        public bool Save(string outputFile)
        {
            _document.Save(outputFile);
            return true;
        }
    }

    public class PdfViewer : System.IDisposable
    {
        private Document _document;

        public bool AutoResize { get; set; }
        public bool AutoRotate { get; set; }
        private bool _printPageDialog = true;

        // Whether printing shows the page-by-page progress dialog.
        public bool PrintPageDialog
        {
            get { return _printPageDialog; }
            set { _printPageDialog = value; }
        }

        public void BindPdf(Document srcDoc)
        {
            _document = srcDoc;
        }

        public void PrintDocument()
        {
            using (PrintDocument print = new PrintDocument())
            {
                Print(print);
            }
        }

        public void PrintDocumentWithSettings(PageSettings pageSettings, PrinterSettings printerSettings)
        {
            using (PrintDocument print = new PrintDocument())
            {
                print.PrinterSettings = printerSettings;
                print.DefaultPageSettings = pageSettings;
                Print(print);
            }
        }

        // One printed page per PDF page; AutoResize fits the page into the printable area and
        // AutoRotate turns it to the paper's orientation.
        private void Print(PrintDocument print)
        {
            print.PrintController = PrintPageDialog ? new System.Windows.Forms.PrintControllerWithStatusDialog(new StandardPrintController()) : (PrintController)new StandardPrintController();
            Devices.PngDevice device = new Devices.PngDevice(new Devices.Resolution(150));
            int next = 1;
            print.PrintPage += (sender, e) =>
            {
                using (MemoryStream stream = new MemoryStream())
                {
                    device.Process(_document.Pages[next], stream);
                    stream.Position = 0;
                    using (Image image = Image.FromStream(stream))
                    {
                        RectangleF area = e.MarginBounds;
                        if (AutoRotate && (image.Width > image.Height) != (area.Width > area.Height)) image.RotateFlip(RotateFlipType.Rotate90FlipNone);
                        SizeF size = new SizeF(image.Width * 100f / 150, image.Height * 100f / 150);
                        if (AutoResize)
                        {
                            float scale = System.Math.Min(area.Width / size.Width, area.Height / size.Height);
                            size = new SizeF(size.Width * scale, size.Height * scale);
                        }
                        e.Graphics.DrawImage(image, area.X, area.Y, size.Width, size.Height);
                    }
                }
                next++;
                e.HasMorePages = next <= _document.Pages.Count;
            };
            if (_document.Pages.Count > 0) print.Print();
        }

        public void Close()
        {
            _document = null;
        }

        public void Dispose()
        {
            Close();
        }
    }
}
