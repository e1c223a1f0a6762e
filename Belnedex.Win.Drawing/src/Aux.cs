/*
 * Resolves which viewport and graphics view describe the drawing's current space, and loads the
 * current layout's plot style table into a rendering context. In model space, GetActiveViewportId
 * returns the database's current viewport record. In paper space, it walks from the current
 * space's block record to its layout and then to that layout's current viewport. GetActiveTopView
 * builds on this to prefer that viewport's own view in paper space. Every object opened here is
 * disposed before the method returns.
 */
using Teigha.DatabaseServices;
using Teigha.GraphicsInterface;
using Teigha.GraphicsSystem;
using Teigha.Runtime;

namespace Belnedex.Win.Drawing {
    public class Aux {

        public static ObjectId GetActiveViewportId(Database database) {

            // When TileMode is set, the drawing is in model space, whose current viewport is a
            // viewport table record.
            if (database.TileMode) {
                return database.CurrentViewportTableRecordId;
            }
            else {
                ObjectId currentViewportTableRecordId;
                ObjectId currentSpaceId = database.CurrentSpaceId;
                BlockTableRecord spaceRecord = (BlockTableRecord)currentSpaceId.GetObject(OpenMode.ForRead);
                try {
                    // The one variable is reused: it holds the layout id here and the layout's
                    // current viewport id below.
                    currentSpaceId = spaceRecord.LayoutId;
                    using (Teigha.DatabaseServices.Layout layout = (Teigha.DatabaseServices.Layout)currentSpaceId.GetObject(OpenMode.ForRead)) {
                        currentSpaceId = layout.CurrentViewportId;
                    }
                    currentViewportTableRecordId = currentSpaceId;
                } finally {
                    if ((object)spaceRecord != null)
                        spaceRecord.Dispose();
                }
                return currentViewportTableRecordId;
            }
        }
        public static void PreparePlotstyles(Database database, ContextForDbDatabase ctx) {
            BlockTableRecord spaceRecord = (BlockTableRecord)database.CurrentSpaceId.GetObject(OpenMode.ForRead);
            try {
                using (Teigha.DatabaseServices.Layout layout = (Teigha.DatabaseServices.Layout)spaceRecord.LayoutId.GetObject(OpenMode.ForRead)) {
                    // Plot output follows the layout's plot-styles-for-plotting flag, while screen
                    // display follows its show-plot-styles flag.
                    if (ctx.IsPlotGeneration ? layout.PlotPlotStyles : layout.ShowPlotStyles) {
                        string currentStyleSheet = layout.CurrentStyleSheet;
                        // An empty style sheet name, or a name FindFile cannot resolve, leaves the
                        // context without a plot style table and raises nothing.
                        if (currentStyleSheet.Length > 0) {
                            HostAppServ current = (HostAppServ)HostApplicationServices.Current;
                            string path = current.FindFile(currentStyleSheet, database, FindFileHint.Default);
                            if (path.Length > 0) {
                                using (FileStreamBuf fileStreamBuf = new FileStreamBuf(path)) {
                                    ctx.LoadPlotStyleTable(fileStreamBuf);
                                }
                            }
                        }
                    }
                }
            }
            finally {
                if ((object)spaceRecord != null)
                    spaceRecord.Dispose();
            }
        }
        public static View GetActiveTopView(Database database, LayoutHelperDevice helperDevice) {
            View activeView = helperDevice.ActiveView;
            // In paper space, the helper device's view is replaced by the current viewport's view;
            // if either wrapper is null, the helper device's view is kept.
            if (!database.TileMode) {
                using (DBObject dbObject = GetActiveViewportId(database).GetObject(OpenMode.ForWrite)) {
                    AbstractViewportData abstractViewportData = new AbstractViewportData(dbObject);
                    if ((DisposableWrapper)null != (DisposableWrapper)abstractViewportData) {
                        View gsView = abstractViewportData.GsView;
                        if ((DisposableWrapper)null != (DisposableWrapper)gsView)
                            activeView = gsView;
                    }
                }
            }
            return activeView;
        }
    }
}
