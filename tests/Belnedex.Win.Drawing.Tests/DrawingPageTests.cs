/*
 * Checks DrawingPage against a small DXF written to a temp file: rendering into a 200 by 200 white
 * page fitted to the drawing, saving and reopening, and hit testing. Each test opens the file
 * through one helper that sets size and background before FileOpen and fits the view afterwards.
 */
using System.Drawing;
using System.IO;
using System.Linq;
using Teigha.DatabaseServices;
using Xunit;

namespace Belnedex.Win.Drawing.Tests {
    public class DrawingPageTests {
        // A red line from (0,0) to (100,100) and a circle of radius 20 at (80,20).
        private const string Dxf = "0\nSECTION\n2\nENTITIES\n0\nLINE\n8\n0\n62\n1\n10\n0\n20\n0\n30\n0\n11\n100\n21\n100\n31\n0\n"
            + "0\nCIRCLE\n8\n0\n10\n80\n20\n20\n30\n0\n40\n20\n0\nENDSEC\n0\nEOF\n";

        private static DrawingPage Open(string path) {
            DrawingPage page = new DrawingPage();
            page.Width = 200;
            page.Height = 200;
            page.BackGroundColor = Color.White;
            page.FileOpen(path, false);
            // The circle spans x 60-100 and y 0-40, inside the line's 0-100 box, so a fit at
            // factor 1.0 maps 0-100 onto the full 200 pixels.
            page.ZoomFitPage(1.0);
            return page;
        }

        private static string WriteDxf() {
            string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".dxf");
            File.WriteAllText(path, Dxf);
            return path;
        }

        [Fact]
        public void FileOpenShowsTheDrawing() {
            DrawingPage page = Open(WriteDxf());
            using (Bitmap image = page.GetImage()) {
                Assert.Equal(new Size(200, 200), image.Size);
                // The fitted line runs corner to corner, so the centre is red and the top left corner blank.
                Color centre = image.GetPixel(100, 100);
                Assert.True(centre.R > 200 && centre.G < 100, centre.ToString());
                Assert.Equal(Color.White.ToArgb(), image.GetPixel(2, 2).ToArgb());
            }
            page.Close();
        }

        [Fact]
        public void SaveFileWritesWhatReadsBack() {
            DrawingPage page = Open(WriteDxf());
            string saved = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".dxf");
            // SaveFile returns null on success.
            Assert.Null(page.SaveFile(saved, DrawingPage.FileFormats.DXF, DrawingPage.FileVersions.AC2000, false));
            page.Close();

            DrawingPage again = Open(saved);
            BlockTableRecord model = (BlockTableRecord)again.Database.CurrentSpaceId.GetObject();
            // The reopened model space must hold the line and then the circle, in that order.
            Assert.Equal(new[] { "Line", "Circle" }, model.Cast<ObjectId>().Select(id => id.GetObject().GetType().Name));
            // A failed save is returned, not thrown.
            Assert.NotNull(again.SaveFile(Path.Combine(saved, "no", "x.dxf"), DrawingPage.FileFormats.DWG, DrawingPage.FileVersions.Latest, false));
            again.Close();
        }

        [Fact]
        public void HitTestEntitiesPicksOnlyWhatIsUnderThePoint() {
            DrawingPage page = Open(WriteDxf());
            // (100,100) is where the line crosses the view centre; (20,20) lies in the empty
            // top-left part, away from both entities.
            Assert.Single(page.HitTestEntities(100, 100, 3));
            Assert.Empty(page.HitTestEntities(20, 20, 3));
            page.Close();
        }
    }
}
