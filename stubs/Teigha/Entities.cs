// Stand-in for the CAD SDK (Teigha.DatabaseServices entities), written from the project's callers.
// Each entity keeps its defining data and gives its outline (polylines in world coordinates) for drawing, extents and DXF output.
using System;
using System.Collections.Generic;
using System.Linq;
using Teigha.Geometry;
using Teigha.Runtime;
using TColor = Teigha.Colors.Color;

namespace Teigha.DatabaseServices
{
    /// <summary>
    /// BaseLeft has the same value as BottomLeft here, so the two cannot be told apart; in the SDK
    /// BaseLeft is a value of its own.
    /// </summary>
    public enum AttachmentPoint { TopLeft = 1, TopCenter, TopRight, MiddleLeft, MiddleCenter, MiddleRight, BottomLeft, BottomCenter, BottomRight, BaseLeft = 7 }
    public enum Poly2dType { SimplePoly = 0, FitCurvePoly, QuadSplinePoly, CubicSplinePoly }
    public enum Poly3dType { SimplePoly = 0, QuadSplinePoly, CubicSplinePoly }
    public enum PolyMeshType { SimpleMesh = 0, QuadSurfaceMesh = 5, CubicSurfaceMesh = 6, BezierSurfaceMesh = 8 }

    public class Entity : DBObject
    {
        internal string _layerName;
        public string Layer { get => _layerName ?? "0"; set => _layerName = value; }
        public ObjectId LayerId
        {
            get => _db?.LayerByName(Layer)?.ObjectId ?? ObjectId.Null;
            set => _layerName = (value.Target as LayerTableRecord)?.Name ?? "0";
        }
        /// <summary>
        /// The doSubents argument is ignored and only this entity's layer is set; the SDK also sets
        /// the layer of subentities when it is true.
        /// </summary>
        public void SetLayerId(ObjectId id, bool doSubents) => LayerId = id;
        public TColor Color { get; set; } = TColor.FromColorIndex(Colors.ColorMethod.ByLayer, 256);
        public int ColorIndex { get => Color.ColorIndex; set => Color = TColor.FromColorIndex(Colors.ColorMethod.ByAci, (short)value); }
        public Colors.EntityColor EntityColor => Color.EntityColor;
        public string Linetype { get; set; } = "ByLayer";
        public ObjectId LinetypeId
        {
            get => _db?.Linetypes.Find(Linetype)?.ObjectId ?? ObjectId.Null;
            set => Linetype = (value.Target as LinetypeTableRecord)?.Name ?? "ByLayer";
        }
        public LineWeight LineWeight { get; set; } = LineWeight.ByLayer;
        public Colors.Transparency Transparency { get; set; } = default(Colors.Transparency);
        public bool Visible { get; set; } = true;
        public void SetDatabaseDefaults() => SetDatabaseDefaults(HostApplicationServices.WorkingDatabase);
        public void SetDatabaseDefaults(Database db)
        {
            // Only the layer is taken from the database here, while color, linetype and lineweight
            // are reset to ByLayer; the SDK takes all of them from the database's current
            // settings.
            Layer = (db?.Clayer.Target as LayerTableRecord)?.Name ?? "0";
            Color = TColor.FromColorIndex(Colors.ColorMethod.ByLayer, 256); Linetype = "ByLayer"; LineWeight = LineWeight.ByLayer;
        }
        /// <summary>Outline in world coordinates: each array is one open polyline (closed ones repeat the first point).</summary>
        internal virtual IEnumerable<Point3d[]> Outline() { yield break; }
        public Extents3d? Bounds
        {
            get
            {
                var e = new Extents3d(); bool any = false;
                foreach (var pl in Outline()) foreach (var p in pl) { e.AddPoint(p); any = true; }
                return any ? e : (Extents3d?)null;
            }
        }
        public Extents3d GeometricExtents => Bounds ?? throw new Runtime.Exception(ErrorStatus.InvalidInput, "entity has no extents");
        public virtual void TransformBy(Matrix3d m) => throw new Runtime.Exception(ErrorStatus.NotApplicable, GetType().Name + ".TransformBy");
        public virtual void Explode(DBObjectCollection entitySet) => throw new Runtime.Exception(ErrorStatus.NotApplicable, GetType().Name + ".Explode");
        /// <summary>
        /// Every entity without an override, including Circle, Arc and the polylines, reports the
        /// world XY plane here whatever its Normal; the SDK gives each planar entity its own plane.
        /// </summary>
        public virtual Plane GetPlane() => new Plane(Point3d.Origin, Vector3d.ZAxis);
        internal T CopyProps<T>(T e) where T : Entity { e._layerName = _layerName; e.Color = Color; e.Linetype = Linetype; e.LineWeight = LineWeight; return e; }
        internal static Point3d[] Closed(IList<Point3d> pts) => pts.Concat(new[] { pts[0] }).ToArray();
    }

    public abstract class Curve : Entity
    {
        public virtual double StartParam => 0;
        public virtual double EndParam => 1;
        public abstract Point3d GetPointAtParameter(double param);
        public virtual Point3d StartPoint { get => GetPointAtParameter(StartParam); set { } }
        public virtual Point3d EndPoint { get => GetPointAtParameter(EndParam); set { } }
        public virtual bool Closed { get => StartPoint.IsEqualTo(EndPoint); set { } }
        internal virtual int Samples => 1;
        private IEnumerable<Point3d> Sample(double from, double to, int n) { for (int i = 0; i <= n; i++) yield return GetPointAtParameter(from + (to - from) * i / n); }
        private static double Len(IEnumerable<Point3d> pts) { double l = 0; Point3d? q = null; foreach (var p in pts) { if (q.HasValue) l += (p - q.Value).Length; q = p; } return l; }
        /// <summary>Length along the curve from its start, measured on a fine subdivision.</summary>
        public double GetDistanceAtParameter(double param) => Len(Sample(StartParam, param, Math.Max(1, Samples * 8)));
        public Point3d GetPointAtDist(double dist)
        {
            int n = Math.Max(1, Samples * 8); double step = (EndParam - StartParam) / n, acc = 0;
            var prev = GetPointAtParameter(StartParam);
            for (int i = 1; i <= n; i++)
            {
                var p = GetPointAtParameter(StartParam + step * i); double d = (p - prev).Length;
                if (acc + d >= dist && d > 0) return prev + (p - prev) * ((dist - acc) / d);
                acc += d; prev = p;
            }
            return prev;
        }
        public double Length => GetDistanceAtParameter(EndParam);
        internal override IEnumerable<Point3d[]> Outline() { yield return Sample(StartParam, EndParam, Samples).ToArray(); }
    }

    public class Line : Curve
    {
        public Line() { }
        public Line(Point3d start, Point3d end) { _s = start; _e = end; }
        private Point3d _s, _e;
        public override Point3d StartPoint { get => _s; set => _s = value; }
        public override Point3d EndPoint { get => _e; set => _e = value; }
        public Vector3d Delta => _e - _s;
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public override Point3d GetPointAtParameter(double t) => _s + (_e - _s) * t;
        public override bool Closed { get => false; set { } }
        public override void TransformBy(Matrix3d m) { _s = _s.TransformBy(m); _e = _e.TransformBy(m); }
    }

    public class Circle : Curve
    {
        public Circle() { }
        public Circle(Point3d center, Vector3d normal, double radius) { Center = center; Normal = normal; Radius = radius; }
        public Point3d Center { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Radius { get; set; }
        public double Diameter => Radius * 2;
        public override double EndParam => 2 * Math.PI;
        internal override int Samples => 64;
        public override Point3d GetPointAtParameter(double a) => Center + (Vector3d.XAxis * (Math.Cos(a) * Radius) + Vector3d.YAxis * (Math.Sin(a) * Radius)).TransformBy(Matrix3d.PlaneToWorld(Normal));
        public override bool Closed { get => true; set { } }
        public override void TransformBy(Matrix3d m)
        {
            var c = Center.TransformBy(m); var r = GetPointAtParameter(0).TransformBy(m);
            Normal = Normal.TransformBy(m).GetNormal(); Radius = (r - c).Length; Center = c;
        }
    }

    public class Arc : Curve
    {
        public Arc() { }
        public Arc(Point3d center, double radius, double startAngle, double endAngle) { Center = center; Radius = radius; StartAngle = startAngle; EndAngle = endAngle; }
        public Arc(Point3d center, Vector3d normal, double radius, double startAngle, double endAngle) : this(center, radius, startAngle, endAngle) { Normal = normal; }
        public Point3d Center { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Radius { get; set; }
        public double StartAngle { get; set; }
        public double EndAngle { get; set; }
        public double TotalAngle { get { double t = EndAngle - StartAngle; while (t <= 0) t += 2 * Math.PI; while (t > 2 * Math.PI) t -= 2 * Math.PI; return t; } }
        public override double StartParam => StartAngle;
        public override double EndParam => StartAngle + TotalAngle;
        internal override int Samples => Math.Max(2, (int)(TotalAngle / (2 * Math.PI) * 64));
        public override Point3d GetPointAtParameter(double a) => Center + (Vector3d.XAxis * (Math.Cos(a) * Radius) + Vector3d.YAxis * (Math.Sin(a) * Radius)).TransformBy(Matrix3d.PlaneToWorld(Normal));
        public override void TransformBy(Matrix3d m)
        {
            var s = StartPoint.TransformBy(m); var e = EndPoint.TransformBy(m); var c = Center.TransformBy(m);
            Normal = Normal.TransformBy(m).GetNormal(); Radius = (s - c).Length; Center = c;
            var toPlane = Matrix3d.WorldToPlane(Normal); var ls = (s - c).TransformBy(toPlane); var le = (e - c).TransformBy(toPlane);
            StartAngle = Math.Atan2(ls.Y, ls.X); EndAngle = Math.Atan2(le.Y, le.X);
        }
    }

    public class Ellipse : Curve
    {
        public Ellipse() { }
        public Ellipse(Point3d center, Vector3d unitNormal, Vector3d majorAxis, double radiusRatio, double startAngle, double endAngle)
        { Center = center; Normal = unitNormal; MajorAxis = majorAxis; RadiusRatio = radiusRatio; StartAngle = startAngle; EndAngle = endAngle; }
        public Point3d Center { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public Vector3d MajorAxis { get; set; } = Vector3d.XAxis;
        public double RadiusRatio { get; set; } = 1;
        public Vector3d MinorAxis => Normal.CrossProduct(MajorAxis).GetNormal() * (MajorAxis.Length * RadiusRatio);
        public double StartAngle { get; set; }
        public double EndAngle { get; set; } = 2 * Math.PI;
        /// <summary>Parameter of the point at the given angle from the major axis.</summary>
        public double GetParameterAtAngle(double angle)
        {
            double t = Math.Atan2(Math.Sin(angle) / RadiusRatio, Math.Cos(angle));
            double turns = Math.Floor(angle / (2 * Math.PI)); t += turns * 2 * Math.PI; if (t < angle - Math.PI) t += 2 * Math.PI;
            return t;
        }
        public override double StartParam => GetParameterAtAngle(StartAngle);
        public override double EndParam { get { double e = GetParameterAtAngle(EndAngle); while (e <= StartParam) e += 2 * Math.PI; return e; } }
        internal override int Samples => 64;
        public override Point3d GetPointAtParameter(double t) => Center + MajorAxis * Math.Cos(t) + MinorAxis * Math.Sin(t);
        public override bool Closed { get => Math.Abs(EndAngle - StartAngle - 2 * Math.PI) < 1e-9 || Math.Abs(EndAngle - StartAngle) < 1e-12; set { } }
        public override void TransformBy(Matrix3d m) { Center = Center.TransformBy(m); MajorAxis = MajorAxis.TransformBy(m); Normal = Normal.TransformBy(m).GetNormal(); }
    }

    /// <summary>Lightweight 2-D polyline with bulges and widths.</summary>
    public class Polyline : Curve
    {
        internal readonly List<Point2d> Pts = new List<Point2d>(); internal readonly List<double> Bulges = new List<double>();
        private bool _closed;
        public Polyline() { }
        public Polyline(int vertices) { }
        public int NumberOfVertices => Pts.Count;
        public double ConstantWidth { get; set; }
        public double Elevation { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public override bool Closed { get => _closed; set => _closed = value; }
        /// <summary>
        /// The start and end widths are dropped and only the point and bulge are kept; the SDK
        /// stores per-vertex widths.
        /// </summary>
        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth) { Pts.Insert(index, pt); Bulges.Insert(index, bulge); }
        public Point2d GetPoint2dAt(int index) => Pts[index];
        public Point3d GetPoint3dAt(int index) => new Point3d(Pts[index].X, Pts[index].Y, Elevation);
        public void SetBulgeAt(int index, double bulge) => Bulges[index] = bulge;
        private int Segs => Pts.Count == 0 ? 0 : _closed ? Pts.Count : Pts.Count - 1;
        public override double EndParam => Segs;
        internal override int Samples => Math.Max(1, Segs * 16);
        public override Point3d GetPointAtParameter(double p)
        {
            if (Pts.Count == 0) return Point3d.Origin;
            int i = Math.Min((int)Math.Floor(p), Math.Max(0, Segs - 1)); double t = p - i;
            if (Segs == 0) return GetPoint3dAt(0);
            var a = GetPoint3dAt(i); var b = GetPoint3dAt((i + 1) % Pts.Count); double bu = Bulges[i];
            if (bu == 0) return a + (b - a) * t;
            var arc = BulgeArc(a, b, bu); double ang = arc.StartAngle + arc.TotalAngle * (bu > 0 ? t : 1 - t);
            return arc.GetPointAtParameter(ang);
        }
        internal static Arc BulgeArc(Point3d a, Point3d b, double bulge)
        {
            double theta = 4 * Math.Atan(Math.Abs(bulge)), chord = (b - a).Length, r = chord / (2 * Math.Sin(theta / 2));
            var mid = a + (b - a) / 2; var dir = (b - a).GetNormal(); var n = new Vector3d(-dir.Y, dir.X, 0);
            double h = r * Math.Cos(theta / 2); var c = mid + n * (bulge > 0 ? h : -h);
            double sa = Math.Atan2(a.Y - c.Y, a.X - c.X), ea = Math.Atan2(b.Y - c.Y, b.X - c.X);
            return bulge > 0 ? new Arc(c, r, sa, ea) : new Arc(c, r, ea, sa);
        }
        /// <summary>Explodes into lines and arcs.</summary>
        public override void Explode(DBObjectCollection entitySet)
        {
            for (int i = 0; i < Segs; i++)
            {
                var a = GetPoint3dAt(i); var b = GetPoint3dAt((i + 1) % Pts.Count);
                entitySet.Add(CopyProps(Bulges[i] == 0 ? (Entity)new Line(a, b) : BulgeArc(a, b, Bulges[i])));
            }
        }
        public override void TransformBy(Matrix3d m)
        {
            // Only the vertex X and Y are transformed, with Elevation used as Z and then
            // discarded, while Normal, Elevation and bulges stay unchanged; the SDK keeps the
            // polyline in its transformed plane.
            for (int i = 0; i < Pts.Count; i++) { var p = GetPoint3dAt(i).TransformBy(m); Pts[i] = new Point2d(p.X, p.Y); }
        }
    }

    public class Vertex2d : Entity
    {
        public Vertex2d() { }
        /// <summary>
        /// The widths and tangent are ignored here; the SDK keeps them on the vertex.
        /// </summary>
        public Vertex2d(Point3d position, double bulge, double startWidth, double endWidth, double tangent) { Position = position; Bulge = bulge; }
        public Point3d Position { get; set; }
        public double Bulge { get; set; }
    }

    /// <summary>Polyline whose vertices are objects of their own (2-D, 3-D).</summary>
    public abstract class VertexPolyline<TV> : Curve, IEnumerable<ObjectId> where TV : Entity
    {
        internal readonly List<TV> Vertices = new List<TV>();
        private bool _closed;
        public override bool Closed { get => _closed; set => _closed = value; }
        public ObjectId AppendVertex(TV vertex) { Vertices.Add(vertex); return _db != null ? _db.AddObject(vertex, ObjectId) : ObjectId.Null; }
        internal abstract Point3d Pos(TV v);
        internal virtual double BulgeOf(TV v) => 0;
        private int Segs => Vertices.Count == 0 ? 0 : _closed ? Vertices.Count : Vertices.Count - 1;
        public override double EndParam => Segs;
        internal override int Samples => Math.Max(1, Segs * 16);
        public override Point3d GetPointAtParameter(double p)
        {
            if (Vertices.Count == 0) return Point3d.Origin;
            if (Segs == 0) return Pos(Vertices[0]);
            int i = Math.Min((int)Math.Floor(p), Segs - 1); double t = p - i;
            var a = Pos(Vertices[i]); var b = Pos(Vertices[(i + 1) % Vertices.Count]); double bu = BulgeOf(Vertices[i]);
            if (bu == 0) return a + (b - a) * t;
            var arc = Polyline.BulgeArc(a, b, bu); return arc.GetPointAtParameter(arc.StartAngle + arc.TotalAngle * (bu > 0 ? t : 1 - t));
        }
        public override void Explode(DBObjectCollection entitySet)
        {
            for (int i = 0; i < Segs; i++)
            {
                var a = Pos(Vertices[i]); var b = Pos(Vertices[(i + 1) % Vertices.Count]); double bu = BulgeOf(Vertices[i]);
                entitySet.Add(CopyProps(bu == 0 ? (Entity)new Line(a, b) : Polyline.BulgeArc(a, b, bu)));
            }
        }
        internal override IEnumerable<Point3d[]> Outline()
            => Vertices.Count == 0 ? Enumerable.Empty<Point3d[]>() : Vertices.All(v => BulgeOf(v) == 0)
               ? new[] { (_closed ? Closed(Vertices.Select(Pos).ToList()) : Vertices.Select(Pos).ToArray()) } : base.Outline();
        public IEnumerator<ObjectId> GetEnumerator() => Vertices.Select(v => v.ObjectId).ToList().GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Polyline2d : VertexPolyline<Vertex2d>
    {
        public Polyline2d() { }
        /// <summary>
        /// The type, elevation and width arguments are ignored, and only points, bulges and closure
        /// are stored; the SDK keeps them on the polyline.
        /// </summary>
        public Polyline2d(Poly2dType type, Point3dCollection vertices, double elevation, bool closed, double startWidth, double endWidth, DoubleCollection bulges)
        { for (int i = 0; i < vertices.Count; i++) Vertices.Add(new Vertex2d { Position = vertices[i], Bulge = bulges != null && i < bulges.Count ? bulges[i] : 0 }); Closed = closed; }
        public double Elevation { get; set; }
        public double ConstantWidth { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        internal override Point3d Pos(Vertex2d v) => v.Position;
        internal override double BulgeOf(Vertex2d v) => v.Bulge;
        public override void TransformBy(Matrix3d m) { foreach (var v in Vertices) v.Position = v.Position.TransformBy(m); }
    }

    public class PolylineVertex3d : Entity
    {
        public PolylineVertex3d() { }
        public PolylineVertex3d(Point3d position) { Position = position; }
        public Point3d Position { get; set; }
    }

    public class Polyline3d : VertexPolyline<PolylineVertex3d>
    {
        public Polyline3d() { }
        public Polyline3d(Poly3dType type, Point3dCollection vertices, bool closed) { foreach (var p in vertices) Vertices.Add(new PolylineVertex3d(p)); Closed = closed; }
        internal override Point3d Pos(PolylineVertex3d v) => v.Position;
        public override void TransformBy(Matrix3d m) { foreach (var v in Vertices) v.Position = v.Position.TransformBy(m); }
    }

    public class DoubleCollection : List<double> { }

    public class PolyFaceMeshVertex : Entity
    {
        public PolyFaceMeshVertex() { }
        public PolyFaceMeshVertex(Point3d position) { Position = position; }
        public Point3d Position { get; set; }
    }

    public class FaceRecord : Entity
    {
        private readonly short[] _v = new short[4];
        public FaceRecord() { }
        public FaceRecord(short v1, short v2, short v3, short v4) { _v[0] = v1; _v[1] = v2; _v[2] = v3; _v[3] = v4; }
        /// <summary>1-based vertex number; negative hides the edge that starts there, 0 ends the face.</summary>
        public void SetVertexAt(short index, short vertexIndex) => _v[index] = vertexIndex;
        internal IEnumerable<short> Corners => _v.Where(x => x != 0);
    }

    public class PolyFaceMesh : Entity
    {
        internal readonly List<PolyFaceMeshVertex> Vertices = new List<PolyFaceMeshVertex>(); internal readonly List<FaceRecord> Faces = new List<FaceRecord>();
        public ObjectId AppendVertex(PolyFaceMeshVertex v) { Vertices.Add(v); return _db != null ? _db.AddObject(v, ObjectId) : ObjectId.Null; }
        public ObjectId AppendFaceRecord(FaceRecord f) { Faces.Add(f); return _db != null ? _db.AddObject(f, ObjectId) : ObjectId.Null; }
        internal override IEnumerable<Point3d[]> Outline()
        {
            foreach (var f in Faces)
            {
                var c = f.Corners.ToList();
                for (int i = 0; i < c.Count; i++)
                {
                    if (c[i] < 0) continue;
                    int a = Math.Abs(c[i]) - 1, b = Math.Abs(c[(i + 1) % c.Count]) - 1;
                    if (a < Vertices.Count && b < Vertices.Count) yield return new[] { Vertices[a].Position, Vertices[b].Position };
                }
            }
        }
        public override void TransformBy(Matrix3d m) { foreach (var v in Vertices) v.Position = v.Position.TransformBy(m); }
    }

    public class PolygonMeshVertex : Entity
    {
        public PolygonMeshVertex() { }
        public PolygonMeshVertex(Point3d position) { Position = position; }
        public Point3d Position { get; set; }
    }

    public class PolygonMesh : Entity
    {
        internal readonly List<PolygonMeshVertex> Vertices = new List<PolygonMeshVertex>();
        public PolygonMesh() { }
        /// <summary>
        /// The type argument is not stored, so PolyMeshType stays SimpleMesh unless set later,
        /// unlike in the SDK.
        /// </summary>
        public PolygonMesh(PolyMeshType type, int mSize, int nSize, Point3dCollection vertices, bool isMClosed, bool isNClosed)
        { MSize = (short)mSize; NSize = (short)nSize; foreach (var p in vertices) Vertices.Add(new PolygonMeshVertex(p)); IsMClosed = isMClosed; IsNClosed = isNClosed; }
        public short MSize { get; set; }
        public short NSize { get; set; }
        public bool IsMClosed { get; private set; }
        public bool IsNClosed { get; private set; }
        public PolyMeshType PolyMeshType { get; set; }
        public void MakeMClosed() => IsMClosed = true;
        public void MakeNClosed() => IsNClosed = true;
        public ObjectId AppendVertex(PolygonMeshVertex v) { Vertices.Add(v); return _db != null ? _db.AddObject(v, ObjectId) : ObjectId.Null; }
        internal override IEnumerable<Point3d[]> Outline()
        {
            int m = MSize, n = NSize; if (m * n == 0 || Vertices.Count < m * n) yield break;
            for (int i = 0; i < m; i++) { var row = Enumerable.Range(0, n).Select(j => Vertices[i * n + j].Position).ToList(); yield return IsNClosed ? Closed(row) : row.ToArray(); }
            for (int j = 0; j < n; j++) { var col = Enumerable.Range(0, m).Select(i => Vertices[i * n + j].Position).ToList(); yield return IsMClosed ? Closed(col) : col.ToArray(); }
        }
        public override void TransformBy(Matrix3d m) { foreach (var v in Vertices) v.Position = v.Position.TransformBy(m); }
    }

    /// <summary>Solids are held as their edge outlines (wireframe) under a transform.</summary>
    public class Solid3d : Entity
    {
        private readonly List<Point3d[]> _edges = new List<Point3d[]>();
        private Matrix3d _xf = Matrix3d.Identity;
        private static Point3d[] Ring(double z, double rx, double ry, int n = 48) => Enumerable.Range(0, n + 1).Select(i => new Point3d(rx * Math.Cos(2 * Math.PI * i / n), ry * Math.Sin(2 * Math.PI * i / n), z)).ToArray();
        /// <summary>Frustum along Z centred on the origin.</summary>
        public void CreateFrustum(double height, double xRadius, double yRadius, double topXRadius)
        {
            _edges.Clear(); double h = height / 2, k = xRadius == 0 ? 1 : topXRadius / xRadius;
            _edges.Add(Ring(-h, xRadius, yRadius)); _edges.Add(Ring(h, topXRadius, yRadius * k));
            for (int i = 0; i < 4; i++) { double a = Math.PI / 2 * i; _edges.Add(new[] { new Point3d(xRadius * Math.Cos(a), yRadius * Math.Sin(a), -h), new Point3d(topXRadius * Math.Cos(a), yRadius * k * Math.Sin(a), h) }); }
        }
        public void CreateSphere(double radius)
        {
            _edges.Clear(); var r = Ring(0, radius, radius);
            _edges.Add(r); _edges.Add(r.Select(p => new Point3d(p.X, 0, p.Y)).ToArray()); _edges.Add(r.Select(p => new Point3d(0, p.X, p.Y)).ToArray());
        }
        public override void TransformBy(Matrix3d m) => _xf = m * _xf;
        internal override IEnumerable<Point3d[]> Outline() => _edges.Select(e => e.Select(p => p.TransformBy(_xf)).ToArray());
    }

    /// <summary>A planar region held as the outline of the curve it was made from.</summary>
    public class Region : Entity
    {
        private List<Point3d[]> _loops = new List<Point3d[]>();
        public static DBObjectCollection CreateFromCurves(DBObjectCollection curveSegments)
        {
            var res = new DBObjectCollection();
            // Each curve becomes its own region with its sampled outline, whether or not it is
            // closed. The SDK instead joins connected curves into closed loops.
            foreach (var c in curveSegments.OfType<Curve>()) res.Add(new Region { _loops = c.Outline().ToList() });
            return res;
        }
        public override void TransformBy(Matrix3d m) => _loops = _loops.Select(l => l.Select(p => p.TransformBy(m)).ToArray()).ToList();
        internal override IEnumerable<Point3d[]> Outline() => _loops;
    }

    public class MText : Entity
    {
        public const string ColorChange = "\\C";
        public string Contents { get; set; } = "";
        /// <summary>The text without format codes (\P becomes a line break; other codes are dropped).</summary>
        public string Text => System.Text.RegularExpressions.Regex.Replace(Contents.Replace("\\P", "\n"), @"\\[A-Za-z][^;\\]*;|[{}]", "");
        public Point3d Location { get; set; }
        public double TextHeight { get; set; } = 2.5;
        public double Width { get; set; }
        public double Height { get; set; }
        public double Rotation { get; set; }
        public Vector3d Direction { get; set; } = Vector3d.XAxis;
        /// <summary>The plane's unit normal: a longer vector set here is normalised, as by the SDK.</summary>
        public Vector3d Normal { get => _normal; set => _normal = value.GetNormal(); }
        private Vector3d _normal = Vector3d.ZAxis;
        public AttachmentPoint Attachment { get; set; } = AttachmentPoint.TopLeft;
        public ObjectId TextStyleId { get; set; }
        private string[] Lines => Text.Split('\n');
        /// <summary>
        /// The height is estimated from the line count, with no font metrics. For example, two
        /// lines at TextHeight 2.5 give 2.5 × (10/3 − 2/3) ≈ 6.67.
        /// </summary>
        public double ActualHeight => TextHeight * (Lines.Length * 5 / 3.0 - 2 / 3.0);
        /// <summary>
        /// The width is estimated as characters × height × 0.8, so a longest line of 4 characters
        /// at height 2.5 gives 8. The SDK measures with the text style.
        /// </summary>
        public double ActualWidth => Lines.Max(l => l.Length) * TextHeight * 0.8;
        /// <summary>
        /// Only Location and Direction move; TextHeight, Width and Normal are unchanged, unlike in
        /// the SDK, where scaling and rotation out of plane affect them.
        /// </summary>
        public override void TransformBy(Matrix3d m) { var d = Location + Direction; Location = Location.TransformBy(m); Direction = (d.TransformBy(m) - Location).GetNormal(); }
        /// <summary>The text's box corners: the attachment point selects which corner Location is.</summary>
        internal Point3d TopLeft
        {
            get
            {
                int a = (int)Attachment - 1; double w = Math.Max(Width, ActualWidth), h = ActualHeight;
                var x = Direction.GetNormal(); var y = Normal.CrossProduct(x);
                return Location - x * (w * (a % 3) / 2) + y * (h * (a / 3) / 2);
            }
        }
        internal override IEnumerable<Point3d[]> Outline()
        {
            var x = Direction.GetNormal(); var y = Normal.CrossProduct(x); var tl = TopLeft;
            double w = Math.Max(Width, ActualWidth), h = ActualHeight;
            yield return new[] { tl, tl + x * w, tl + x * w - y * h, tl - y * h };
        }
    }

    public class DBText : Entity
    {
        public string TextString { get; set; } = "";
        public Point3d Position { get; set; }
        public double Height { get; set; } = 2.5;
        public double Rotation { get; set; }
        public double WidthFactor { get; set; } = 1;
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public ObjectId TextStyleId { get; set; }
        /// <summary>
        /// Only Position moves; Rotation, Height and Normal stay the same. The SDK rotates and
        /// scales the text too.
        /// </summary>
        public override void TransformBy(Matrix3d m) => Position = Position.TransformBy(m);
        internal override IEnumerable<Point3d[]> Outline()
        {
            // An empty text (an attribute that only carries a tag) has no extents, as in the CAD SDK.
            if (string.IsNullOrEmpty(TextString)) yield break;
            // The box width is estimated from the character count, and the box lies in the world
            // XY plane whatever the Normal; the SDK uses font metrics and the text's own plane.
            var x = new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0); var y = new Vector3d(-x.Y, x.X, 0); double w = TextString.Length * Height * 0.8 * WidthFactor;
            yield return new[] { Position, Position + x * w, Position + x * w + y * Height, Position + y * Height };
        }
    }

    public class AttributeReference : DBText
    {
        public AttributeReference() { }
        public AttributeReference(Point3d position, string text, string tag, ObjectId style) { Position = position; TextString = text; Tag = tag; TextStyleId = style; }
        public string Tag { get; set; } = "";
        public bool Invisible { get; set; }
    }

    public class AttributeCollection : IEnumerable<ObjectId>
    {
        private readonly BlockReference _owner; internal readonly List<AttributeReference> Items = new List<AttributeReference>();
        internal AttributeCollection(BlockReference owner) { _owner = owner; }
        public ObjectId AppendAttribute(AttributeReference a) { Items.Add(a); return _owner.Database != null ? _owner.Database.AddObject(a, _owner.ObjectId) : ObjectId.Null; }
        public int Count => Items.Count;
        public IEnumerator<ObjectId> GetEnumerator() => Items.Select(a => a.ObjectId).ToList().GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>An insert of a block: the block's entities under the block transform.</summary>
    public class BlockReference : Entity
    {
        public BlockReference(Point3d position, ObjectId blockTableRecord) { Position = position; BlockTableRecord = blockTableRecord; AttributeCollection = new AttributeCollection(this); }
        public Point3d Position { get; set; }
        public double Rotation { get; set; }
        public Scale3d ScaleFactors { get; set; } = new Scale3d(1);
        public Vector3d Normal { get => _normal; set => _normal = value.GetNormal(); }
        private Vector3d _normal = Vector3d.ZAxis;
        public ObjectId BlockTableRecord { get; set; }
        public string Name => (BlockTableRecord.Target as BlockTableRecord)?.Name ?? "";
        public AttributeCollection AttributeCollection { get; }
        public Matrix3d BlockTransform
        {
            get
            {
                var s = ScaleFactors;
                return Matrix3d.Displacement(Position.GetAsVector()) * Matrix3d.PlaneToWorld(Normal) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin)
                    * new Matrix3d(new double[] { s.X, 0, 0, 0, 0, s.Y, 0, 0, 0, 0, s.Z, 0, 0, 0, 0, 1 });
            }
        }
        /// <summary>The plane of the reference's own coordinate system (its position and normal), where Rotation turns its X axis.</summary>
        public override Plane GetPlane() => new Plane(Position, Normal);
        internal IEnumerable<Entity> BlockEntities => (BlockTableRecord.Target as BlockTableRecord)?.Entities.Where(e => !e.IsErased) ?? Enumerable.Empty<Entity>();
        internal override IEnumerable<Point3d[]> Outline()
        {
            var xf = BlockTransform;
            foreach (var e in BlockEntities) foreach (var pl in e.Outline()) yield return pl.Select(p => p.TransformBy(xf)).ToArray();
            foreach (var a in AttributeCollection.Items) foreach (var pl in a.Outline()) yield return pl;
        }
        public override void TransformBy(Matrix3d m)
        {
            // ScaleFactors are left unchanged, so a scaling matrix only moves the insert; the SDK
            // scales the reference as well.
            var x = Position + Vector3d.XAxis.TransformBy(BlockTransform); Position = Position.TransformBy(m);
            Normal = Normal.TransformBy(m).GetNormal(); var nx = (x.TransformBy(m) - Position).TransformBy(Matrix3d.WorldToPlane(Normal)); Rotation = Math.Atan2(nx.Y, nx.X);
            foreach (var a in AttributeCollection.Items) a.TransformBy(m);
        }
        /// <summary>Copies of the block's entities under the block transform.</summary>
        public override void Explode(DBObjectCollection entitySet)
        {
            foreach (var e in BlockEntities) { var c = (Entity)e.Clone(); c.TransformBy(BlockTransform); entitySet.Add(c); }
        }
    }

    public class RasterImageDef : DBObject
    {
        public string SourceFileName { get; set; } = "";
        public bool IsLoaded { get; private set; }
        internal System.Drawing.Image Image;
        /// <summary>
        /// A missing or unreadable path leaves IsLoaded false without an error here. Pixels come
        /// from System.Drawing rather than the SDK's raster services.
        /// </summary>
        public void Load() { if (Image == null && System.IO.File.Exists(SourceFileName)) Image = System.Drawing.Image.FromFile(SourceFileName); IsLoaded = Image != null; }
        /// <summary>Gives the image its description; without loaded pixels a blank white image of that size is used.</summary>
        public void SetImage(IntPtr desc, IntPtr unused, bool modifyDatabase)
        {
            var d = GraphicsInterface.GIRasterImageDesc.FromUnmanaged(desc);
            if (Image == null && d != null && d.Width > 0 && d.Height > 0) { var b = new System.Drawing.Bitmap(d.Width, d.Height); using (var g = System.Drawing.Graphics.FromImage(b)) g.Clear(System.Drawing.Color.White); Image = b; }
            IsLoaded = Image != null;
        }
        public static ObjectId CreateImageDictionary(Database db)
        {
            if (!db.NamedObjects.Contains("ACAD_IMAGE_DICT")) db.NamedObjects.SetAt("ACAD_IMAGE_DICT", new DBDictionary());
            return db.NamedObjects.GetAt("ACAD_IMAGE_DICT");
        }
    }

    [Flags]
    public enum ImageDisplayOptions { Show = 1, ShowUnAligned = 2, Clip = 4, Transparent = 8 }

    public enum FrameSetting { ImageFrameOff = 0, ImageFrameAbove = 1, ImageFrameBelow = 2, ImageFrameOnNoPlot = 3 }

    public class RasterVariables : DBObject
    {
        public FrameSetting ImageFrame { get; set; } = FrameSetting.ImageFrameOnNoPlot;
    }

    /// <summary>A raster image placed by its orientation: origin, and the image's full width and height vectors.</summary>
    public class RasterImage : Entity
    {
        public ObjectId ImageDefId { get; set; }
        public CoordinateSystem3d Orientation { get; set; } = new CoordinateSystem3d(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis);
        public bool ShowImage { get => (DisplayOptions & ImageDisplayOptions.Show) != 0; set => DisplayOptions = value ? DisplayOptions | ImageDisplayOptions.Show : DisplayOptions & ~ImageDisplayOptions.Show; }
        public ImageDisplayOptions DisplayOptions { get; set; } = ImageDisplayOptions.Show;
        public bool ImageTransparency { get; set; }
        public override void TransformBy(Matrix3d m) { var o = Orientation.Origin.TransformBy(m); Orientation = new CoordinateSystem3d(o, Orientation.Xaxis.TransformBy(m), Orientation.Yaxis.TransformBy(m)); }
        internal override IEnumerable<Point3d[]> Outline()
        {
            var o = Orientation.Origin; yield return new[] { o, o + Orientation.Xaxis, o + Orientation.Xaxis + Orientation.Yaxis, o + Orientation.Yaxis, o };
        }
    }

    public class Material : DBObject
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public GraphicsInterface.MaterialDiffuseComponent Diffuse { get; set; }
        public GraphicsInterface.IlluminationModel IlluminationModel { get; set; }
        public GraphicsInterface.Mode Mode { get; set; }
    }

    public class Light : Entity
    {
        public Point3d Position { get; set; }
        public Point3d TargetLocation { get; set; }
        public GraphicsInterface.DrawableType LightType { get; set; } = GraphicsInterface.DrawableType.PointLight;
        public override void TransformBy(Matrix3d m) { Position = Position.TransformBy(m); TargetLocation = TargetLocation.TransformBy(m); }
    }
}
