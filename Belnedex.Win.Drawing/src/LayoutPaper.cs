// Stand-in for the LayoutPaper of Belnedex.CadDrawing (which Belnedex.Win.Drawing does not reference): an empty paper extension.
using Teigha.GraphicsSystem;

namespace Belnedex.Win.Drawing {
    /// <summary>
    /// Paper drawing extension registered for layouts while a DrawingPage is open; it keeps the
    /// default paper drawing.
    /// </summary>
    public class LayoutPaper : LayoutPaperPE {
    }
}
