/*
 * Renders a drawing's active layout to an image file, either by saving the bitmap from GetBitmap
 * or through a bitmap device built on the WinOpenGL module. Nested using blocks release helper
 * device, context, device and module in reverse order.
 */
using System.Drawing;
using Teigha.DatabaseServices;
using Teigha.Export_Import;
using Teigha.GraphicsInterface;
using Teigha.GraphicsSystem;
using Teigha.Runtime;

namespace Belnedex.Win.Drawing {
    partial class ImportExport {

        public static void SaveImage(Database database,
            LayoutHelperDevice helperDevice,
            int pWidth, int pHeight, string filePath,
            Color backGroundColor
            ) {
            // The bitmap is disposed after saving.
            using (Bitmap b = GetBitmap(database, helperDevice, pWidth, pHeight, backGroundColor))
                b.Save(filePath);
        }
        public static void SaveBitmap(Database database,
            int pWidth, int pHeight, string filePath,
            Color backGroundColor, int bit
            ) {

            using (GsModule gsModule =
                (GsModule)SystemObjects.DynamicLinker.LoadModule("WinOpenGL.txv", false, true)
            ) {
                using (Teigha.GraphicsSystem.Device d = gsModule.CreateBitmapDevice()) {
                    // Bits per pixel is set on the device's properties before any layout views are
                    // attached.
                    using (Dictionary dictionary = d.Properties)
                        dictionary.AtPut("BitPerPixel", new Teigha.Runtime.RxVariant(bit));

                    using (ContextForDbDatabase argContext = new ContextForDbDatabase(database)) {
                    argContext.PaletteBackground = backGroundColor;

                    using (LayoutHelperDevice helperDevice =
                        LayoutHelperDevice.SetupActiveLayoutViews(d, argContext)) {
                    helperDevice.SetLogicalPalette(Teigha.GraphicsSystem.Device.LightPalette);

                    // The rectangle starts at the origin, so pWidth by pHeight, for example 800 by
                    // 600, is the pixel size of the output.
                    System.Drawing.Rectangle r = new System.Drawing.Rectangle(0, 0, pWidth, pHeight);

                    helperDevice.OnSize(r);

                    // With plot generation switched on, the check below gives the device the
                    // caller's background color.
                    argContext.SetPlotGeneration(true);

                    if (argContext.IsPlotGeneration)
                        helperDevice.BackgroundColor = backGroundColor;
                    else
                    helperDevice.BackgroundColor = Color.FromArgb(0, 173, 174, 173);

                    // Views are drawn at the set size before the device contents are written to
                    // filePath.
                    helperDevice.Update();

                    Export_Import.ExportBitmap(helperDevice, filePath);
                    }
                    }
                }
            }
        }
    }
}
