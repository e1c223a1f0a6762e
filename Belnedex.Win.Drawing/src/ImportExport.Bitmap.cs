/*
 * Renders a database to an in-memory bitmap by drawing it on an OpenGL bitmap device and exporting
 * the picture through a temporary file. The device's layout views are set up from a
 * plot-generation context and sized to the requested pixels. They can be aligned to another
 * device's active view, then updated and exported. The exported file is reloaded and copied so it
 * can be removed before returning.
 */
using System.Drawing;
using Teigha.DatabaseServices;
using Teigha.Export_Import;
using Teigha.GraphicsInterface;
using Teigha.GraphicsSystem;
using Teigha.Runtime;

namespace Belnedex.Win.Drawing {
    partial class ImportExport {

        /// <summary>
        /// Draws the database on a bitmap device of the given size, through a view set like the
        /// active view of helperDevice, and returns the picture.
        /// </summary>
        public static Bitmap GetBitmap(Database database,
            LayoutHelperDevice helperDevice,
            int pWidth, int pHeight,
            Color backGroundColor
            ) {
            // GetTempFileName creates an empty file, and the finally block deletes it whether the
            // export succeeds or throws.
            string filePath = System.IO.Path.GetTempFileName();
            try {
                using (GsModule gsModule = (GsModule)SystemObjects.DynamicLinker.LoadModule("WinOpenGL.txv", false, true))
                using (Teigha.GraphicsSystem.Device d = gsModule.CreateBitmapDevice())
                using (ContextForDbDatabase argContext = new ContextForDbDatabase(database)) {
                    argContext.PaletteBackground = backGroundColor;
                    argContext.SetPlotGeneration(true);

                    using (LayoutHelperDevice bitmapDevice = LayoutHelperDevice.SetupActiveLayoutViews(d, argContext)) {
                        bitmapDevice.SetLogicalPalette(Teigha.GraphicsSystem.Device.LightPalette);
                        bitmapDevice.OnSize(new Rectangle(0, 0, pWidth, pHeight));
                        bitmapDevice.BackgroundColor = backGroundColor;
                        // When helperDevice is null, the bitmap keeps the view that
                        // SetupActiveLayoutViews gives the active layout.
                        if (helperDevice != null) {
                            View v = helperDevice.ActiveView;
                            bitmapDevice.ActiveView.SetView(v.Position, v.Target, v.UpVector, v.FieldWidth, v.FieldHeight,
                                v.IsPerspective ? Teigha.GraphicsSystem.Projection.Perspective : Teigha.GraphicsSystem.Projection.Parallel);
                        }
                        // Update has to run before the export so the device has drawn the scene.
                        bitmapDevice.Update();
                        Export_Import.ExportBitmap(bitmapDevice, filePath);
                    }
                }
                // The file is read into memory so that it can be deleted here.
                using (Bitmap b = new Bitmap(filePath)) {
                    return new Bitmap(b);
                }
            }
            finally {
                System.IO.File.Delete(filePath);
            }
        }
    }
}
