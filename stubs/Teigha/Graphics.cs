// Stand-in for the CAD SDK (Teigha.GraphicsSystem, GraphicsInterface, Export_Import), written from the project's callers.
// The graphics system draws the held entities with System.Drawing into a bitmap, then onto the window when one is given.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Teigha.DatabaseServices;
using Teigha.Geometry;
using Teigha.Runtime;

namespace Teigha.GraphicsInterface
{
    public class Drawable : RXObject
    {
        protected virtual bool SubWorldDraw(WorldDraw wd) => true;
        internal bool DoWorldDraw(WorldDraw wd) => SubWorldDraw(wd);
    }

    /// <summary>Collects what a drawable draws, as world polylines.</summary>
    public class WorldDraw : RXObject
    {
        internal readonly List<Point3d[]> Lines = new List<Point3d[]>();
        public WorldGeometry Geometry { get; }
        public WorldDraw() { Geometry = new WorldGeometry(this); }
    }

    public class WorldGeometry : RXObject
    {
        private readonly WorldDraw _wd;
        internal WorldGeometry(WorldDraw wd) { _wd = wd; }
        public bool Polygon(Point3dCollection points) { if (points.Count > 0) _wd.Lines.Add(points.Concat(new[] { points[0] }).ToArray()); return true; }
        public bool Polyline(Polyline polyline) { _wd.Lines.Add(polyline.Points.ToArray()); return true; }
    }

    public class Polyline
    {
        public Point3dCollection Points { get; set; }
        public Vector3d Normal { get; set; }
        /// <summary>
        /// The sub-entity marker argument is ignored, so polylines drawn through this stub carry no
        /// marker, whereas the SDK ties the marker to the drawn segments.
        /// </summary>
        public Polyline(Point3dCollection points, Vector3d normal, IntPtr baseSubEntMarker) { Points = points; Normal = normal; }
    }

    public class FontDescriptor
    {
        public string TypeFace { get; }
        public bool Bold { get; }
        public bool Italic { get; }
        public int CharacterSet { get; }
        public int PitchAndFamily { get; }
        public string FileName { get; set; } = "";
        public FontDescriptor() : this("", false, false, 0, 0) { }
        public FontDescriptor(string typeFace, bool bold, bool italic, int characterSet, int pitchAndFamily) { TypeFace = typeFace ?? ""; Bold = bold; Italic = italic; CharacterSet = characterSet; PitchAndFamily = pitchAndFamily; }
    }

    public class Context : RXObject
    {
        public Database Database { get; protected set; }
    }

    public class ContextForDbDatabase : Context
    {
        public ContextForDbDatabase(Database database) { Database = database; }
        public Color PaletteBackground { get; set; } = Color.White;
        /// <summary>
        /// Both of these settings are only stored; the stub's renderer reads neither, unlike the
        /// SDK, where they change how the database is vectorized.
        /// </summary>
        public bool UseGsModel { get; set; }
        public bool IsPlotGeneration { get; private set; }
        public void SetPlotGeneration(bool plotGeneration) => IsPlotGeneration = plotGeneration;
        /// <summary>Plot style tables change nothing in this drawing; the table is read and kept as bytes.</summary>
        public void LoadPlotStyleTable(StreamBuf stream) { var ms = new System.IO.MemoryStream(); stream.Stream.CopyTo(ms); PlotStyleTable = ms.ToArray(); }
        internal byte[] PlotStyleTable;
    }

    public enum DrawableType { Geometry = 0, DistantLight = 1, PointLight = 2, SpotLight = 3, AmbientLight, SolidBackground, GradientBackground, ImageBackground, GroundPlaneBackground, Viewport, WebLight, SkyBackground, ImageBasedLightingBackground }
    public enum Projection { Planar = 1, Box, Cylinder, Sphere }
    public enum Tiling { InheritTiling = 0, Tile, Crop, Clamp, Mirror }
    public enum AutoTransform { InheritAutoTransform = 0, None = 1, Object = 2, Model = 4 }
    public enum Source { Scene = 0, File, Procedural }
    public enum Mode { Realistic = 0, Advanced, AdvancedMetal, AdvancedGlass }
    public enum IlluminationModel { BlinnShader = 0, MetalShader }

    public class MaterialTexture : RXObject { }
    public class ImageFileTexture : MaterialTexture { public string SourceFileName { get; set; } = ""; }

    public class Mapper
    {
        public Projection Projection { get; } public Tiling Tiling { get; } public AutoTransform AutoTransform { get; } public Matrix3d Transform { get; }
        public Tiling VerticalTiling { get; }
        public Mapper(Projection projection, Tiling tiling, Tiling verticalTiling, AutoTransform autoTransform, Matrix3d transform) { Projection = projection; Tiling = tiling; VerticalTiling = verticalTiling; AutoTransform = autoTransform; Transform = transform; }
    }

    public class MaterialMap
    {
        public Source Source { get; } public MaterialTexture Texture { get; } public double BlendFactor { get; } public Mapper Mapper { get; }
        public MaterialMap(Source source, MaterialTexture texture, double blendFactor, Mapper mapper) { Source = source; Texture = texture; BlendFactor = blendFactor; Mapper = mapper; }
    }

    public class MaterialColor { }

    public class MaterialDiffuseComponent
    {
        public MaterialColor Color { get; } public MaterialMap Map { get; }
        public MaterialDiffuseComponent(MaterialColor color, MaterialMap map) { Color = color; Map = map; }
    }

    public enum Units { Undefined = 0, Inch = 1, Foot, Mile, Millimeter, Centimeter, Meter, Kilometer }

    /// <summary>Size and resolution unit of a raster image.</summary>
    public class GIRasterImageDesc : RXObject
    {
        private static readonly Dictionary<IntPtr, WeakReference> _live = new Dictionary<IntPtr, WeakReference>();
        private static long _next = 1;
        public int Width { get; } public int Height { get; } public Units Units { get; }
        public IntPtr UnmanagedObject { get; }
        public GIRasterImageDesc(int width, int height, Units units)
        {
            Width = width; Height = height; Units = units;
            lock (_live) { UnmanagedObject = new IntPtr(_next++); _live[UnmanagedObject] = new WeakReference(this); }
        }
        internal static GIRasterImageDesc FromUnmanaged(IntPtr p) { lock (_live) return _live.TryGetValue(p, out var w) ? w.Target as GIRasterImageDesc : null; }
        protected override void Dispose(bool disposing) { lock (_live) _live.Remove(UnmanagedObject); }
    }
}

namespace Teigha.GraphicsSystem
{
    using Teigha.GraphicsInterface;

    public enum RenderMode { BoundingBox = -1, k2DOptimized = 0, Optimized2D = 0, Wireframe = 1, HiddenLine = 2, FlatShaded = 3, GouraudShaded = 4, FlatShadedWithWireframe = 5, GouraudShadedWithWireframe = 6, None = 7 }
    public enum Projection { Parallel = 0, Perspective = 1 }
    public enum SelectionMode { Point = 0, Window, Crossing, Fence, WPoly, CPoly }
    public enum InvalidationHint { kInvalidateIsolines = 0, kInvalidateViewportCache, kInvalidateAll, kInvalidateAllStatic, kInvalidateMaterials, kInvalidateLinetypes, kInvalidateFacets }

    public class GsModule : RXObject
    {
        internal string Name { get; }
        internal GsModule(string name) { Name = name; }
        /// <summary>
        /// The module name is ignored. Every device draws through the same System.Drawing renderer,
        /// whereas the SDK draws with whichever rendering module was loaded.
        /// </summary>
        public Device CreateDevice() => new Device(false);
        public Device CreateBitmapDevice() => new Device(true);
    }

    public class Model : RXObject
    {
        internal int Generation;
        /// <summary>
        /// Every hint does the same thing here, bumping a counter, whereas the SDK discards only
        /// the cached graphics that the hint names.
        /// </summary>
        public void Invalidate(InvalidationHint hint) => Generation++;
    }

    public class DrawableDesc
    {
        public ObjectId PersistId { get; internal set; }
        public DrawableDesc Parent { get; internal set; }
    }

    public abstract class SelectionReactor : RXObject
    {
        public abstract bool Selected(DrawableDesc drawableDesc);
    }

    public class ImpDevice : RXObject
    {
        public virtual void Update() { }
        public virtual void OnSize(Size size) { }
        public void OnSize(Rectangle rect) => OnSize(rect.Size);
    }

    public class Device : ImpDevice
    {
        internal readonly bool IsBitmap;
        internal Device(bool bitmap)
        {
            IsBitmap = bitmap;
            Properties = bitmap ? new Dictionary("BitPerPixel") : new Dictionary("WindowHWND", "WindowHDC", "DoubleBufferEnabled", "UseTextOut");
            Properties.Put = (key, value) => { if (key == "WindowHDC") ReleaseMonoDc(value.IntPtr); };
        }
        /// <summary>
        /// The device draws through the window handle, not the device context it is given. Under Mono a context taken
        /// with Graphics.GetHdc keeps its Graphics busy (it cannot even be disposed), so the stand-in hands it back at once.
        /// </summary>
        private static void ReleaseMonoDc(IntPtr hdc)
        {
            if (hdc == IntPtr.Zero || Type.GetType("Mono.Runtime") == null) return;
            try { GdipReleaseDC(hdc, hdc); } catch (DllNotFoundException) { } catch (EntryPointNotFoundException) { }
        }
        [System.Runtime.InteropServices.DllImport("gdiplus")]
        private static extern int GdipReleaseDC(IntPtr graphics, IntPtr hdc);
        public Dictionary Properties { get; protected set; }
        public static Color[] LightPalette { get { var p = Colors.AciPalette.Table; p[7] = Color.Black; return p; } }
        public static Color[] DarkPalette => Colors.AciPalette.Table;
        public Color BackgroundColor { get; set; } = Color.Black;
        public Model Model { get; } = new Model();
        internal Color[] Palette = DarkPalette;
        public void SetLogicalPalette(Color[] palette) => Palette = palette;
        internal Size Size = new Size(1, 1);
        public override void OnSize(Size size) => Size = new Size(Math.Max(1, size.Width), Math.Max(1, size.Height));
        public void Invalidate() => Model.Invalidate(InvalidationHint.kInvalidateAll);
        internal Bitmap LastImage;
        protected override void Dispose(bool disposing) { LastImage?.Dispose(); LastImage = null; }
    }

    /// <summary>A device showing one layout of a database through its active view.</summary>
    public class LayoutHelperDevice : Device
    {
        private readonly Database _db;
        internal readonly ContextForDbDatabase Ctx;
        public View ActiveView { get; }
        private LayoutHelperDevice(Device device, Context ctx) : base(device.IsBitmap)
        {
            Properties = device.Properties; Ctx = ctx as ContextForDbDatabase; _db = ctx.Database;
            ActiveView = new View(this);
            var vp = _db.ActiveViewport;
            if (vp.Width > 0 && vp.Height > 0)
            {
                // The centre is in display coordinates: the view direction's plane axes (arbitrary axis), origin at the target.
                var dcs = Matrix3d.PlaneToWorld(vp.ViewDirection); var target = vp.Target + new Vector3d(vp.CenterPoint.X, vp.CenterPoint.Y, 0).TransformBy(dcs);
                ActiveView.SetView(target + vp.ViewDirection, target, Vector3d.YAxis.TransformBy(dcs), vp.Width, vp.Height, Projection.Parallel);
            }
            else
            {
                var e = _db.Model.Bounds ?? new Extents3d(new Point3d(0, 0, 0), new Point3d(100, 100, 0));
                var c = e.MinPoint + (e.MaxPoint - e.MinPoint) / 2;
                ActiveView.SetView(c + Vector3d.ZAxis, c, Vector3d.YAxis, Math.Max(1e-6, e.MaxPoint.X - e.MinPoint.X), Math.Max(1e-6, e.MaxPoint.Y - e.MinPoint.Y), Projection.Parallel);
            }
            vp.GsView = ActiveView;
        }
        public static LayoutHelperDevice SetupActiveLayoutViews(Device device, Context context) => new LayoutHelperDevice(device, context);
        /// <summary>
        /// The layout id is ignored. Like SetupActiveLayoutViews, this always shows the database's
        /// active viewport, whereas the SDK sets up the views of the given layout.
        /// </summary>
        public static LayoutHelperDevice SetupLayoutViews(ObjectId layoutId, Device device, Context context) => new LayoutHelperDevice(device, context);
        public Database Database => _db;

        /// <summary>Draws the model space into a bitmap, then onto the window or device context given in the properties.</summary>
        public override void Update()
        {
            var bmp = Renderer.Render(_db, ActiveView, Size, BackgroundColor, Palette);
            LastImage?.Dispose(); LastImage = bmp;
            if (IsBitmap) return;
            var hwnd = Properties["WindowHWND"]?.IntPtr ?? IntPtr.Zero; var hdc = Properties["WindowHDC"]?.IntPtr ?? IntPtr.Zero;
            var ctl = hwnd != IntPtr.Zero ? System.Windows.Forms.Control.FromHandle(hwnd) : null;
            if (ctl != null) { if (ctl.IsHandleCreated && ctl.Visible) using (var g = ctl.CreateGraphics()) g.DrawImageUnscaled(bmp, 0, 0); }
            else if (hdc != IntPtr.Zero) { try { using (var g = Graphics.FromHdc(hdc)) g.DrawImageUnscaled(bmp, 0, 0); } catch (System.Exception) { } }
        }
    }

    /// <summary>A parallel view: eye coordinates have the target at the origin, x right, y up and z toward the viewer.</summary>
    public class View : RXObject
    {
        private readonly Device _device;
        internal readonly List<Drawable> Drawables = new List<Drawable>();
        internal View(Device device) { _device = device; }
        public Point3d Position { get; private set; } = new Point3d(0, 0, 1);
        public Point3d Target { get; private set; }
        public Vector3d UpVector { get; private set; } = Vector3d.YAxis;
        public double FieldWidth { get; private set; } = 1;
        public double FieldHeight { get; private set; } = 1;
        /// <summary>
        /// Perspective is recorded, but ProjectionMatrix is always parallel, so a perspective view
        /// is drawn as a parallel one, unlike the SDK.
        /// </summary>
        public bool IsPerspective { get; private set; }
        /// <summary>
        /// The render mode is stored but never read, so every mode draws as plain outlines; the SDK
        /// shades or hides lines according to it.
        /// </summary>
        public RenderMode Mode { get; set; }
        public Device Device => _device;
        public void SetView(Point3d position, Point3d target, Vector3d upVector, double fieldWidth, double fieldHeight, Projection projection)
        {
            Position = position; Target = target; FieldWidth = fieldWidth; FieldHeight = fieldHeight; IsPerspective = projection == Projection.Perspective;
            var d = (position - target).GetNormal(); var up = upVector - d * upVector.DotProduct(d);
            UpVector = up.Length < 1e-12 ? d.GetPerpendicularVector().GetNormal() : up.GetNormal();
        }
        public void Zoom(double factor) { FieldWidth /= factor; FieldHeight /= factor; }
        /// <summary>Moves position and target by a vector given in eye coordinates.</summary>
        public void Dolly(Vector3d v) { var w = v.TransformBy(ViewingMatrix.Inverse()); Position += w; Target += w; }
        public void Dolly(double x, double y, double z) => Dolly(new Vector3d(x, y, z));
        public void Orbit(double x, double y)
        {
            var m = ViewingMatrix.Inverse(); var xAxis = Vector3d.XAxis.TransformBy(m); var yAxis = Vector3d.YAxis.TransformBy(m);
            var r = Matrix3d.Rotation(y, yAxis, Target) * Matrix3d.Rotation(x, xAxis, Target);
            SetView(Position.TransformBy(r), Target, UpVector.TransformBy(r), FieldWidth, FieldHeight, IsPerspective ? Projection.Perspective : Projection.Parallel);
        }
        public Matrix3d ViewingMatrix
        {
            get
            {
                var z = (Position - Target).GetNormal(); var y = UpVector; var x = y.CrossProduct(z);
                var rot = new Matrix3d(new double[] { x.X, x.Y, x.Z, 0, y.X, y.Y, y.Z, 0, z.X, z.Y, z.Z, 0, 0, 0, 0, 1 });
                return rot * Matrix3d.Displacement(-Target.GetAsVector());
            }
        }
        /// <summary>Eye coordinates to -1..1, the field widened to the device's aspect.</summary>
        public Matrix3d ProjectionMatrix
        {
            get
            {
                double w = FieldWidth, h = FieldHeight, aspect = (double)_device.Size.Width / _device.Size.Height;
                if (w / h > aspect) h = w / aspect; else w = h * aspect;
                return new Matrix3d(new double[] { 2 / w, 0, 0, 0, 0, 2 / h, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 });
            }
        }
        public Matrix3d ScreenMatrix
        {
            get { double w = _device.Size.Width, h = _device.Size.Height; return new Matrix3d(new double[] { w / 2, 0, 0, w / 2, 0, -h / 2, 0, h / 2, 0, 0, 1, 0, 0, 0, 0, 1 }); }
        }
        public Matrix3d WorldToDeviceMatrix => ScreenMatrix * ProjectionMatrix * ViewingMatrix;
        /// <summary>The device rectangle: lower left (0, height) and upper right (width, 0).</summary>
        public Extents2d Viewport => Extents2d.Raw(new Point2d(0, _device.Size.Height), new Point2d(_device.Size.Width, 0));
        public void Invalidate() => _device.Model.Invalidate(InvalidationHint.kInvalidateAll);
        /// <summary>
        /// The rectangle is ignored and the whole view is invalidated, whereas the SDK can
        /// invalidate only that region.
        /// </summary>
        public void Invalidate(Rectangle rect) => Invalidate();
        /// <summary>
        /// The model argument is ignored; the drawable is only added to this view's list.
        /// </summary>
        public void Add(Drawable drawable, Model model) { if (!Drawables.Contains(drawable)) Drawables.Add(drawable); }
        public bool Erase(Drawable drawable) => Drawables.Remove(drawable);
        /// <summary>Reports each model-space entity whose outline lies in (Window) or touches (Crossing) the device rectangle.</summary>
        public void Select(Point2dCollection points, SelectionReactor reactor, SelectionMode mode)
        {
            // Only the first two points are used, as box corners. Every mode except Window is
            // treated as a crossing box, so Point, Fence, WPoly and CPoly do not select by their
            // own shapes as they do in the SDK.
            if (points.Count < 2) return;
            double x1 = Math.Min(points[0].X, points[1].X), x2 = Math.Max(points[0].X, points[1].X), y1 = Math.Min(points[0].Y, points[1].Y), y2 = Math.Max(points[0].Y, points[1].Y);
            var db = (_device as LayoutHelperDevice)?.Database; if (db == null) return;
            var xf = WorldToDeviceMatrix;
            foreach (var e in db.Model.Entities.Where(en => !en.IsErased).ToList())
            {
                var pts = e.Outline().Select(pl => pl.Select(p => p.TransformBy(xf)).ToArray()).ToList();
                bool Inside(Point3d p) => p.X >= x1 && p.X <= x2 && p.Y >= y1 && p.Y <= y2;
                bool hit = mode == SelectionMode.Window ? pts.Count > 0 && pts.All(pl => pl.All(Inside))
                    : pts.Any(pl => pl.Any(Inside) || pl.Zip(pl.Skip(1), (a, b) => SegmentHitsBox(a, b, x1, y1, x2, y2)).Any(h => h));
                if (hit && !reactor.Selected(new DrawableDesc { PersistId = e.ObjectId, Parent = new DrawableDesc { PersistId = db.Model.ObjectId } })) return;
            }
        }
        private static bool SegmentHitsBox(Point3d a, Point3d b, double x1, double y1, double x2, double y2)
        {
            for (int i = 0; i <= 32; i++) { var p = a + (b - a) * (i / 32.0); if (p.X >= x1 && p.X <= x2 && p.Y >= y1 && p.Y <= y2) return true; }
            return false;
        }
    }

    /// <summary>Protocol extension that draws a layout's paper; the stand-in shows the model layout only.</summary>
    public abstract class LayoutPaperPE : RXObject
    {
        public static RXClass GetClass() => RXObject.GetClass(typeof(LayoutPaperPE));
        public virtual bool DrawPaper(Layout layout, WorldDraw worldDraw, Point3dCollection points) => false;
        public virtual bool DrawBorder(Layout layout, WorldDraw worldDraw, Point3dCollection points) => false;
        public virtual bool DrawMargins(Layout layout, WorldDraw worldDraw, Point3dCollection points) => false;
    }

    internal static class Renderer
    {
        internal static Bitmap Render(Database db, View view, Size size, Color back, Color[] palette)
        {
            var bmp = new Bitmap(size.Width, size.Height);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(back); g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                var xf = view.WorldToDeviceMatrix;
                foreach (var e in db.Model.Entities.Where(x => !x.IsErased && x.Visible)) Draw(g, db, e, xf, Matrix3d.Identity, null, back, palette);
                foreach (var d in view.Drawables) { var wd = new WorldDraw(); d.DoWorldDraw(wd); using (var pen = new Pen(Contrast(back))) foreach (var pl in wd.Lines) DrawPolyline(g, pen, pl, xf); }
            }
            return bmp;
        }
        private static Color Contrast(Color back) => back.GetBrightness() > 0.5 ? Color.Black : Color.White;
        private static Color Resolve(Database db, Entity e, Colors.Color byBlock, Color back, Color[] palette)
        {
            var c = e.Color;
            if (c.IsByBlock) c = byBlock ?? Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7);
            if (c.IsByLayer) c = db.LayerByName(e.Layer)?.Color ?? Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7);
            if (c.IsByColor) return c.ColorValue;
            return c.ColorIndex == 7 ? Contrast(back) : palette[Math.Max(0, Math.Min(255, (int)c.ColorIndex))];
        }
        private static void Draw(Graphics g, Database db, Entity e, Matrix3d xf, Matrix3d block, Colors.Color byBlock, Color back, Color[] palette)
        {
            var layer = db.LayerByName(e.Layer);
            if (layer != null && (layer.IsOff || layer.IsFrozen)) return;
            var color = Resolve(db, e, byBlock, back, palette);
            if (e is BlockReference br)
            {
                var inner = block * br.BlockTransform; var bc = e.Color.IsByLayer ? (layer?.Color ?? e.Color) : e.Color;
                foreach (var c in br.BlockEntities) Draw(g, db, c, xf, inner, bc, back, palette);
                foreach (var a in br.AttributeCollection.Items) Draw(g, db, a, xf, block, bc, back, palette);
                return;
            }
            var full = xf * block;
            if (e is RasterImage ri && ri.ImageDefId.Target is RasterImageDef def && def.Image != null)
            {
                var o = ri.Orientation; PointF P(Point3d p) { var q = p.TransformBy(full); return new PointF((float)q.X, (float)q.Y); }
                try { g.DrawImage(def.Image, new[] { P(o.Origin + o.Yaxis), P(o.Origin + o.Xaxis + o.Yaxis), P(o.Origin) }); } catch (System.Exception) { }
                return;
            }
            if (e is MText mt) { DrawText(g, mt.Text, mt.TopLeft, mt.Direction, mt.Normal.CrossProduct(mt.Direction.GetNormal()), mt.TextHeight, full, color, false); return; }
            if (e is DBText dt) { var x = new Vector3d(Math.Cos(dt.Rotation), Math.Sin(dt.Rotation), 0); DrawText(g, dt.TextString, dt.Position, x, new Vector3d(-x.Y, x.X, 0), dt.Height, full, color, true); return; }
            float w = 1;
            var lw = e.LineWeight == LineWeight.ByLayer ? layer?.LineWeight ?? LineWeight.ByLineWeightDefault : e.LineWeight;
            if (db.LineWeightDisplay && (int)lw > 0) w = Math.Max(1, (int)lw / 25f);
            using (var pen = new Pen(color, w)) foreach (var pl in e.Outline()) DrawPolyline(g, pen, pl, full);
        }
        private static void DrawPolyline(Graphics g, Pen pen, Point3d[] pl, Matrix3d xf)
        {
            if (pl.Length < 2) return;
            var pts = pl.Select(p => { var q = p.TransformBy(xf); return new PointF((float)Clamp(q.X), (float)Clamp(q.Y)); }).ToArray();
            g.DrawLines(pen, pts);
        }
        private static double Clamp(double v) => Math.Max(-1e6, Math.Min(1e6, v));
        private static void DrawText(Graphics g, string text, Point3d corner, Vector3d xDir, Vector3d yDir, double height, Matrix3d xf, Color color, bool baseline)
        {
            var p0 = corner.TransformBy(xf); var px = (corner + xDir.GetNormal() * height).TransformBy(xf); var py = (corner + yDir.GetNormal() * height).TransformBy(xf);
            float size = (float)(py - p0).Length; if (size < 2 || size > 2000 || string.IsNullOrEmpty(text)) return;
            var state = g.Save();
            g.TranslateTransform((float)p0.X, (float)p0.Y); g.RotateTransform((float)(Math.Atan2(px.Y - p0.Y, px.X - p0.X) * 180 / Math.PI));
            using (var font = new Font(FontFamily.GenericSansSerif, size, GraphicsUnit.Pixel)) using (var brush = new SolidBrush(color))
                g.DrawString(text, font, brush, 0, baseline ? -size : 0);
            g.Restore(state);
        }
    }
}

namespace Teigha.DatabaseServices
{
    using Teigha.Runtime;

    /// <summary>Viewing transforms of a view.</summary>
    public class AbstractViewPE : RXObject
    {
        private readonly GraphicsSystem.View _view;
        public AbstractViewPE(RXObject view) { _view = view as GraphicsSystem.View; }
        public Matrix3d WorldToEye => _view.ViewingMatrix;
        public Matrix3d EyeToWorld => _view.ViewingMatrix.Inverse();
        public Point3d Target => _view.Target;
        public Vector3d Direction => _view.Position - _view.Target;
        public Vector3d UpVector => _view.UpVector;
        public double FieldWidth => _view.FieldWidth;
        public double FieldHeight => _view.FieldHeight;
    }

    /// <summary>Joins a viewport record with the graphics view that shows it.</summary>
    public class AbstractViewportData : RXObject
    {
        private readonly ViewportTableRecord _vp;
        public AbstractViewportData(RXObject viewport) { _vp = viewport as ViewportTableRecord; }
        public GraphicsSystem.View GsView => _vp?.GsView;
        public void SetView(GraphicsSystem.View view)
        {
            if (_vp == null) return;
            _vp.CenterPoint = new Point2d(0, 0); _vp.Target = view.Target;
            _vp.ViewDirection = view.Position - view.Target; _vp.Width = view.FieldWidth; _vp.Height = view.FieldHeight;
        }
    }

}

namespace Teigha.Export_Import
{
    public static class Export_Import
    {
        /// <summary>Saves the device's last drawn picture; the file name's extension picks the format (BMP when unknown).</summary>
        public static void ExportBitmap(GraphicsSystem.Device device, string fileName)
        {
            if (device.LastImage == null) device.Update();
            var ext = System.IO.Path.GetExtension(fileName).ToLowerInvariant();
            var fmt = ext == ".png" ? System.Drawing.Imaging.ImageFormat.Png : ext == ".jpg" || ext == ".jpeg" ? System.Drawing.Imaging.ImageFormat.Jpeg
                : ext == ".gif" ? System.Drawing.Imaging.ImageFormat.Gif : ext == ".tif" || ext == ".tiff" ? System.Drawing.Imaging.ImageFormat.Tiff : System.Drawing.Imaging.ImageFormat.Bmp;
            device.LastImage.Save(fileName, fmt);
        }
    }
}
