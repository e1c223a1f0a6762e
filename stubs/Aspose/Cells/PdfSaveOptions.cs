// Stand-in for Aspose.Cells.PdfSaveOptions, SaveFormat, ProtectionType, CellsHelper and the
// Aspose.Cells.Rendering enums, with the members VALVIRIO.SystemDrawing sets. The plain renderer draws every page
// the same way; the optimization, image type, compression and compliance are kept but not used.
namespace Aspose.Cells
{
    public enum SaveFormat
    {
        Pdf
    }

    public enum ProtectionType
    {
        All
    }

    public class PdfSaveOptions
    {
        public PdfSaveOptions(SaveFormat saveFormat)
        {
            SaveFormat = saveFormat;
        }

        internal SaveFormat SaveFormat { get; private set; }
        public Rendering.PdfOptimizationType OptimizationType { get; set; }
        public System.Drawing.Imaging.ImageFormat ImageType { get; set; }
        public Rendering.PdfCompressionCore PdfCompression { get; set; }
        public Rendering.PdfCompliance Compliance { get; set; }
    }

    public static class CellsHelper
    {
        private static int _dpi = 96;

        // Screen resolution that row heights are rounded to (whole pixels).
        public static int DPI
        {
            get { return _dpi; }
            set { _dpi = value; }
        }
    }
}

namespace Aspose.Cells.Rendering
{
    public enum PdfOptimizationType
    {
        Standard,
        MinimumSize
    }

    public enum PdfCompressionCore
    {
        Lzw
    }

    public enum PdfCompliance
    {
        PdfA1a
    }
}
