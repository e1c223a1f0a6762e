// Stand-in for the CAD SDK's file input and output, written from the project's callers: ASCII DXF only.
// Writes the tables (viewport, linetypes, layers, text styles), the blocks and the model space entities; reads such a file back.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Teigha.Geometry;
using TColor = Teigha.Colors.Color;

namespace Teigha.DatabaseServices
{
    /// <summary>
    /// Writes a database as one ASCII DXF text, section by section, through the small W writer,
    /// which puts each group code and its value on lines of their own. Reading splits the text into
    /// records at each code 0 and attaches vertices and attributes to the record that owns them. A
    /// first pass creates blocks and image definitions. A second pass fills the tables, the blocks
    /// and model space.
    /// </summary>
    internal static class DxfFile
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        private const double Deg = 180 / Math.PI;

        #region Write
        private sealed class W
        {
            private readonly TextWriter _t; public W(TextWriter t) { _t = t; }
            public W P(int code, object value)
            {
                string s = value is double d ? d.ToString("R", Inv) : Convert.ToString(value, Inv);
                _t.Write(code.ToString().PadLeft(3)); _t.Write("\r\n"); _t.Write(s.Replace("\r", "").Replace("\n", "\\P")); _t.Write("\r\n"); return this;
            }
            public W Pt(int code, Point3d p) => P(code, p.X).P(code + 10, p.Y).P(code + 20, p.Z);
        }

        internal static void Write(Database db, TextWriter tw, DwgVersion version)
        {
            var w = new W(tw);
            // Only the $ACADVER string depends on the version here, and the sections and entity
            // types written stay the same. The real writer also changes its output for older
            // versions; for R12, for example, it writes no LWPOLYLINE.
            string ver = version <= DwgVersion.v12 ? "AC1009" : version <= DwgVersion.v15 ? "AC1015" : version <= DwgVersion.v18 ? "AC1018" : version <= DwgVersion.v21 ? "AC1021" : version <= DwgVersion.v24 ? "AC1024" : "AC1027";
            w.P(0, "SECTION").P(2, "HEADER").P(9, "$ACADVER").P(1, ver).P(9, "$DWGCODEPAGE").P(3, "UTF-8");
            var ext = db.Model.Bounds;
            if (ext.HasValue) w.P(9, "$EXTMIN").Pt(10, ext.Value.MinPoint).P(9, "$EXTMAX").Pt(10, ext.Value.MaxPoint);
            w.P(9, "$LWDISPLAY").P(290, db.LineWeightDisplay ? 1 : 0).P(0, "ENDSEC");
            w.P(0, "SECTION").P(2, "TABLES");
            var vp = db.ActiveViewport;
            w.P(0, "TABLE").P(2, "VPORT").P(0, "VPORT").P(2, vp.Name).P(70, 0).P(12, vp.CenterPoint.X).P(22, vp.CenterPoint.Y)
             .P(16, vp.ViewDirection.X).P(26, vp.ViewDirection.Y).P(36, vp.ViewDirection.Z).Pt(17, vp.Target).P(40, vp.Height).P(41, vp.Height > 0 ? vp.Width / vp.Height : 1).P(0, "ENDTAB");
            w.P(0, "TABLE").P(2, "LTYPE");
            foreach (LinetypeTableRecord lt in db.Linetypes.Records.Where(r => !r.IsErased))
            {
                w.P(0, "LTYPE").P(2, lt.Name).P(70, 0).P(3, lt.AsciiDescription).P(72, 65).P(73, lt.NumDashes).P(40, lt.PatternLength);
                foreach (var d in lt.Dashes) w.P(49, d).P(74, 0);
            }
            w.P(0, "ENDTAB").P(0, "TABLE").P(2, "LAYER");
            foreach (LayerTableRecord l in db.Layers.Records.Where(r => !r.IsErased))
            {
                w.P(0, "LAYER").P(2, l.Name).P(70, (l.IsFrozen ? 1 : 0) | (l.IsLocked ? 4 : 0)).P(62, (l.IsOff ? -1 : 1) * Math.Max((short)1, l.Color.ColorIndex));
                if (l.Color.IsByColor) w.P(420, l.Color.ColorValue.ToArgb() & 0xFFFFFF);
                w.P(6, (l.LinetypeObjectId.Target as LinetypeTableRecord)?.Name ?? "Continuous").P(370, (int)l.LineWeight);
            }
            w.P(0, "ENDTAB").P(0, "TABLE").P(2, "STYLE");
            foreach (TextStyleTableRecord s in db.Styles.Records.Where(r => !r.IsErased))
                w.P(0, "STYLE").P(2, s.Name).P(70, 0).P(40, s.TextSize).P(41, s.XScale).P(50, s.ObliquingAngle * Deg).P(42, s.PriorSize).P(3, s.Font.TypeFace.Length > 0 ? s.Font.TypeFace : s.FileName).P(4, s.BigFontFileName);
            w.P(0, "ENDTAB").P(0, "ENDSEC");
            w.P(0, "SECTION").P(2, "BLOCKS");
            foreach (BlockTableRecord b in db.Blocks.Records.Where(r => !r.IsErased && r != db.Model && r != db.Paper))
            {
                w.P(0, "BLOCK").P(8, "0").P(2, b.Name).P(70, 0).Pt(10, b.Origin).P(3, b.Name);
                foreach (var e in b.Entities.Where(x => !x.IsErased)) WriteEntity(w, e);
                w.P(0, "ENDBLK").P(8, "0");
            }
            w.P(0, "ENDSEC").P(0, "SECTION").P(2, "ENTITIES");
            // Only model space entities are written, and no object gets a code 5 handle except
            // image definitions. The real DXF output also holds the paper space entities and a
            // handle for every object.
            foreach (var e in db.Model.Entities.Where(x => !x.IsErased)) WriteEntity(w, e);
            w.P(0, "ENDSEC").P(0, "SECTION").P(2, "OBJECTS");
            // Here the OBJECTS section holds only image definitions, with none of the dictionaries
            // or layouts that the real output writes.
            foreach (var def in db.Objects.OfType<RasterImageDef>().Where(d => !d.IsErased)) w.P(0, "IMAGEDEF").P(5, def.Handle.ToString("X")).P(1, def.SourceFileName);
            w.P(0, "ENDSEC").P(0, "EOF");
        }

        private static W Common(W w, string type, Entity e)
        {
            w.P(0, type).P(8, e.Layer);
            if (!string.Equals(e.Linetype, "ByLayer", StringComparison.OrdinalIgnoreCase)) w.P(6, e.Linetype);
            if (!e.Color.IsByLayer) w.P(62, e.Color.ColorIndex);
            if (e.Color.IsByColor) w.P(420, e.Color.ColorValue.ToArgb() & 0xFFFFFF);
            if (e.LineWeight != LineWeight.ByLayer) w.P(370, (int)e.LineWeight);
            return w;
        }

        private static void WriteEntity(W w, Entity e)
        {
            switch (e)
            {
                case Line l: Common(w, "LINE", e).Pt(10, l.StartPoint).Pt(11, l.EndPoint); break;
                case Arc a: Common(w, "ARC", e).Pt(10, a.Center).P(40, a.Radius).P(50, a.StartAngle * Deg).P(51, a.EndAngle * Deg).Pt(210, a.Normal.GetAsPoint()); break;
                case Circle c: Common(w, "CIRCLE", e).Pt(10, c.Center).P(40, c.Radius).Pt(210, c.Normal.GetAsPoint()); break;
                case Ellipse el: Common(w, "ELLIPSE", e).Pt(10, el.Center).Pt(11, el.MajorAxis.GetAsPoint()).Pt(210, el.Normal.GetAsPoint()).P(40, el.RadiusRatio).P(41, el.StartParam).P(42, el.EndParam); break;
                case Polyline p:
                    Common(w, "LWPOLYLINE", e).P(90, p.NumberOfVertices).P(70, p.Closed ? 1 : 0).P(43, p.ConstantWidth).P(38, p.Elevation);
                    for (int i = 0; i < p.NumberOfVertices; i++) { w.P(10, p.Pts[i].X).P(20, p.Pts[i].Y); if (p.Bulges[i] != 0) w.P(42, p.Bulges[i]); }
                    break;
                case Polyline2d p2:
                    Common(w, "POLYLINE", e).P(66, 1).Pt(10, new Point3d(0, 0, p2.Elevation)).P(70, p2.Closed ? 1 : 0);
                    foreach (var v in p2.Vertices) w.P(0, "VERTEX").P(8, e.Layer).Pt(10, v.Position).P(42, v.Bulge);
                    w.P(0, "SEQEND").P(8, e.Layer); break;
                case MText m:
                    Common(w, "MTEXT", e).Pt(10, m.Location).P(40, m.TextHeight).P(41, m.Width).P(71, (int)m.Attachment).Pt(11, m.Direction.GetAsPoint()).Pt(210, m.Normal.GetAsPoint())
                        .P(7, (m.TextStyleId.Target as TextStyleTableRecord)?.Name ?? "Standard");
                    var s = m.Contents.Replace("\r\n", "\\P").Replace("\n", "\\P");
                    for (; s.Length > 250; s = s.Substring(250)) w.P(3, s.Substring(0, 250));
                    w.P(1, s); break;
                case DBText t:
                    Common(w, t is AttributeReference ? "ATTRIB" : "TEXT", e).Pt(10, t.Position).P(40, t.Height).P(1, t.TextString).P(50, t.Rotation * Deg).P(41, t.WidthFactor)
                        .P(7, (t.TextStyleId.Target as TextStyleTableRecord)?.Name ?? "Standard");
                    if (t is AttributeReference ar) w.P(2, ar.Tag).P(70, ar.Invisible ? 1 : 0);
                    break;
                case BlockReference b:
                    Common(w, "INSERT", e);
                    if (b.AttributeCollection.Count > 0) w.P(66, 1);
                    w.P(2, b.Name).Pt(10, b.Position).P(41, b.ScaleFactors.X).P(42, b.ScaleFactors.Y).P(43, b.ScaleFactors.Z).P(50, b.Rotation * Deg).Pt(210, b.Normal.GetAsPoint());
                    if (b.AttributeCollection.Count > 0) { foreach (var a in b.AttributeCollection.Items) WriteEntity(w, a); w.P(0, "SEQEND").P(8, e.Layer); }
                    break;
                case RasterImage ri when ri.ImageDefId.Target is RasterImageDef def:
                    // U and V are per pixel; the definition is written in the OBJECTS section.
                    double px = def.Image?.Width ?? 1, py = def.Image?.Height ?? 1; var o = ri.Orientation;
                    Common(w, "IMAGE", e).Pt(10, o.Origin).Pt(11, (o.Xaxis / px).GetAsPoint()).Pt(12, (o.Yaxis / py).GetAsPoint()).P(13, px).P(23, py).P(340, def.Handle.ToString("X"));
                    break;
                case Light _: break;
                default:
                    // Solids, meshes, regions, 3-D polylines and image frames are written as their outlines.
                    foreach (var pl in e.Outline())
                    {
                        Common(w, "POLYLINE", e).P(66, 1).Pt(10, Point3d.Origin).P(70, 8);
                        foreach (var p in pl) w.P(0, "VERTEX").P(8, e.Layer).Pt(10, p).P(70, 32);
                        w.P(0, "SEQEND").P(8, e.Layer);
                    }
                    break;
            }
        }

        private static Point3d GetAsPoint(this Vector3d v) => new Point3d(v.X, v.Y, v.Z);
        #endregion

        #region Read
        private sealed class Rec
        {
            public string Type; public readonly List<KeyValuePair<int, string>> Items = new List<KeyValuePair<int, string>>();
            public readonly List<Rec> Children = new List<Rec>();
            public string S(int code, string def = null) { foreach (var i in Items) if (i.Key == code) return i.Value; return def; }
            public double D(int code, double def = 0) { var s = S(code); return s != null && double.TryParse(s, NumberStyles.Float, Inv, out var d) ? d : def; }
            public int I(int code, int def = 0) => (int)Math.Round(D(code, def));
            public Point3d P(int code) => new Point3d(D(code), D(code + 10), D(code + 20));
            public Vector3d V(int code, Vector3d def) => S(code) == null ? def : new Vector3d(D(code), D(code + 10), D(code + 20));
        }

        /// <summary>
        /// Only ASCII DXF is read, and the HEADER section is skipped, so the extents and $LWDISPLAY
        /// in the file are not taken over. The real DxfIn also reads binary DXF and the header
        /// variables.
        /// </summary>
        internal static void Read(Database db, TextReader tr)
        {
            var recs = new List<Rec>(); Rec cur = null;
            while (true)
            {
                var c = tr.ReadLine(); var v = tr.ReadLine(); if (c == null || v == null) break;
                if (!int.TryParse(c.Trim(), out int code)) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidDxfCode, c);
                if (code == 0) { cur = new Rec { Type = v.Trim() }; recs.Add(cur); if (cur.Type == "EOF") break; }
                else cur?.Items.Add(new KeyValuePair<int, string>(code, v.TrimEnd()));
            }
            // Vertices and attributes belong to the record before them, up to SEQEND.
            var list = new List<Rec>(); Rec owner = null;
            foreach (var r in recs)
            {
                if (owner != null && (r.Type == "VERTEX" || r.Type == "ATTRIB")) { owner.Children.Add(r); continue; }
                if (r.Type == "SEQEND") { owner = null; continue; }
                owner = (r.Type == "POLYLINE" || (r.Type == "INSERT" && r.I(66) == 1)) ? r : null;
                list.Add(r);
            }
            // Blocks and image definitions are made first, so inserts and images may come before them.
            var imageDefs = new Dictionary<string, RasterImageDef>();
            foreach (var r in list)
            {
                var name = r.S(2, "");
                if (r.Type == "BLOCK" && !name.StartsWith("*") && db.Blocks.Find(name) == null) AddBlock(db, name, r.P(10));
                if (r.Type == "IMAGEDEF")
                {
                    var dic = (DBDictionary)RasterImageDef.CreateImageDictionary(db).GetObject();
                    var def = new RasterImageDef { SourceFileName = r.S(1, "") };
                    dic.SetAt(System.IO.Path.GetFileNameWithoutExtension(def.SourceFileName) + "_" + r.S(5, ""), def); def.Load();
                    imageDefs[r.S(5, "")] = def;
                }
            }
            string section = null, table = null; BlockTableRecord block = null;
            // In the ENTITIES section, an entity marked with code 67 = 1 for paper space is
            // dropped, whereas the real reader puts it into paper space.
            foreach (var r in list)
            {
                switch (r.Type)
                {
                    case "SECTION": section = r.S(2); continue;
                    case "ENDSEC": section = null; continue;
                    case "TABLE": table = r.S(2); continue;
                    case "ENDTAB": table = null; continue;
                }
                if (section == "TABLES") ReadTableRecord(db, r);
                else if (section == "BLOCKS")
                {
                    if (r.Type == "BLOCK")
                    {
                        var name = r.S(2, "");
                        block = string.Equals(name, BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) ? db.Model
                              : name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase) ? db.Paper
                              : (db.Blocks.Find(name) as BlockTableRecord) ?? AddBlock(db, name, r.P(10));
                    }
                    else if (r.Type == "ENDBLK") block = null;
                    else if (block != null) Append(db, block, r, imageDefs);
                }
                else if (section == "ENTITIES" && r.I(67) == 0) Append(db, db.Model, r, imageDefs);
            }
        }

        private static BlockTableRecord AddBlock(Database db, string name, Point3d origin)
        {
            var b = new BlockTableRecord { Name = name, Origin = origin }; db.Blocks.Add(b); return b;
        }

        private static void ReadTableRecord(Database db, Rec r)
        {
            var name = r.S(2, "");
            switch (r.Type)
            {
                case "VPORT":
                    // Only the *Active viewport record is taken and other VPORT records are
                    // ignored, unlike the real reader, which keeps them as viewport table records.
                    if (!string.Equals(name, "*Active", StringComparison.OrdinalIgnoreCase)) return;
                    var vp = db.ActiveViewport; vp.CenterPoint = new Point2d(r.D(12), r.D(22)); vp.Height = r.D(40); vp.Width = r.D(40) * r.D(41, 1); vp.ViewDirection = r.V(16, Vector3d.ZAxis); vp.Target = r.P(17);
                    break;
                case "LTYPE":
                    var lt = db.Linetypes.Find(name) as LinetypeTableRecord;
                    if (lt == null) { lt = new LinetypeTableRecord { Name = name }; db.Linetypes.Add(lt); }
                    lt.AsciiDescription = r.S(3, ""); lt.Dashes.Clear();
                    foreach (var i in r.Items) if (i.Key == 49) lt.Dashes.Add(double.Parse(i.Value, Inv));
                    break;
                case "LAYER":
                    var l = db.Layers.Find(name) as LayerTableRecord;
                    if (l == null) { l = new LayerTableRecord { Name = name }; db.Layers.Add(l); }
                    int ci = r.I(62, 7), flags = r.I(70);
                    l.IsOff = ci < 0; l.IsFrozen = (flags & 1) != 0; l.IsLocked = (flags & 4) != 0;
                    l.Color = r.S(420) != null ? TColor.FromColor(System.Drawing.Color.FromArgb(r.I(420))) : TColor.FromColorIndex(Colors.ColorMethod.ByAci, (short)Math.Abs(ci));
                    l.LinetypeObjectId = (db.Linetypes.Find(r.S(6, "Continuous")) ?? db.Linetypes.Find("Continuous")).ObjectId;
                    l.LineWeight = (LineWeight)r.I(370, (int)LineWeight.ByLineWeightDefault);
                    break;
                case "STYLE":
                    if (name.Length == 0) return;
                    var s = db.Styles.Find(name) as TextStyleTableRecord;
                    if (s == null) { s = new TextStyleTableRecord { Name = name }; db.Styles.Add(s); }
                    s.TextSize = r.D(40); s.XScale = r.D(41, 1); s.ObliquingAngle = r.D(50) / Deg; s.PriorSize = r.D(42, 2.5); s.FileName = r.S(3, ""); s.BigFontFileName = r.S(4, "");
                    break;
            }
        }

        private static T Props<T>(Rec r, T e) where T : Entity
        {
            e.Layer = r.S(8, "0"); e.Linetype = r.S(6, "ByLayer");
            var ci = r.S(62);
            e.Color = r.S(420) != null ? TColor.FromColor(System.Drawing.Color.FromArgb(r.I(420))) : ci == null ? TColor.FromColorIndex(Colors.ColorMethod.ByLayer, 256) : TColor.FromColorIndex(Colors.ColorMethod.ByAci, (short)r.I(62));
            e.LineWeight = (LineWeight)r.I(370, (int)LineWeight.ByLayer);
            return e;
        }

        private static void Append(Database db, BlockTableRecord btr, Rec r, Dictionary<string, RasterImageDef> imageDefs)
        {
            Entity e = null;
            // Entity types missing from this switch, such as hatches, dimensions, splines and
            // solids, are dropped without an error, whereas the real reader creates them.
            switch (r.Type)
            {
                case "LINE": e = new Line(r.P(10), r.P(11)); break;
                case "CIRCLE": e = new Circle(r.P(10), r.V(210, Vector3d.ZAxis), r.D(40)); break;
                case "ARC": e = new Arc(r.P(10), r.V(210, Vector3d.ZAxis), r.D(40), r.D(50) / Deg, r.D(51) / Deg); break;
                case "ELLIPSE":
                    var el = new Ellipse(r.P(10), r.V(210, Vector3d.ZAxis), r.V(11, Vector3d.XAxis), r.D(40, 1), 0, 2 * Math.PI);
                    double p1 = r.D(41), p2 = r.D(42, 2 * Math.PI);
                    el.StartAngle = Math.Atan2(Math.Sin(p1) * el.RadiusRatio, Math.Cos(p1)); el.EndAngle = Math.Abs(p2 - p1 - 2 * Math.PI) < 1e-9 ? el.StartAngle + 2 * Math.PI : Math.Atan2(Math.Sin(p2) * el.RadiusRatio, Math.Cos(p2));
                    e = el; break;
                case "LWPOLYLINE":
                    var pl = new Polyline { Closed = (r.I(70) & 1) != 0, ConstantWidth = r.D(43), Elevation = r.D(38) };
                    for (int i = 0; i < r.Items.Count; i++)
                    {
                        if (r.Items[i].Key == 10) pl.AddVertexAt(pl.NumberOfVertices, new Point2d(double.Parse(r.Items[i].Value, Inv), double.Parse(r.Items[i + 1].Value, Inv)), 0, 0, 0);
                        else if (r.Items[i].Key == 42 && pl.NumberOfVertices > 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, double.Parse(r.Items[i].Value, Inv));
                    }
                    e = pl; break;
                case "POLYLINE":
                    // Polygon meshes (flag 16) and polyface meshes (flag 64) give no entity here,
                    // whereas the real reader makes mesh entities of them.
                    if ((r.I(70) & 8) != 0) { var p3 = new Polyline3d { Closed = (r.I(70) & 1) != 0 }; foreach (var v in r.Children) p3.Vertices.Add(new PolylineVertex3d(v.P(10))); e = p3; }
                    else if ((r.I(70) & (16 | 64)) == 0)
                    {
                        var p2d = new Polyline2d { Closed = (r.I(70) & 1) != 0, Elevation = r.D(30) };
                        foreach (var v in r.Children) p2d.Vertices.Add(new Vertex2d { Position = v.P(10), Bulge = v.D(42) });
                        e = p2d;
                    }
                    break;
                case "MTEXT":
                    var text = string.Concat(r.Items.Where(i => i.Key == 3).Select(i => i.Value)) + r.S(1, "");
                    var mt = new MText { Contents = text, Location = r.P(10), TextHeight = r.D(40, 2.5), Width = r.D(41), Attachment = (AttachmentPoint)r.I(71, 1), Direction = r.V(11, Vector3d.XAxis), Normal = r.V(210, Vector3d.ZAxis) };
                    mt.TextStyleId = db.Styles.Find(r.S(7, "Standard"))?.ObjectId ?? ObjectId.Null; e = mt; break;
                case "TEXT":
                    e = new DBText { Position = r.P(10), Height = r.D(40, 2.5), TextString = r.S(1, ""), Rotation = r.D(50) / Deg, WidthFactor = r.D(41, 1), TextStyleId = db.Styles.Find(r.S(7, "Standard"))?.ObjectId ?? ObjectId.Null };
                    break;
                case "IMAGE":
                    if (!imageDefs.TryGetValue(r.S(340, ""), out var imageDef)) return;
                    double nx = r.D(13, 1), ny = r.D(23, 1);
                    e = new RasterImage { ImageDefId = imageDef.ObjectId, Orientation = new CoordinateSystem3d(r.P(10), r.V(11, Vector3d.XAxis) * nx, r.V(12, Vector3d.YAxis) * ny) };
                    break;
                case "INSERT":
                    var b = db.Blocks.Find(r.S(2, "")) as BlockTableRecord; if (b == null) return;
                    var br = new BlockReference(r.P(10), b.ObjectId) { ScaleFactors = new Scale3d(r.D(41, 1), r.D(42, 1), r.D(43, 1)), Rotation = r.D(50) / Deg, Normal = r.V(210, Vector3d.ZAxis) };
                    btr.AppendEntity(Props(r, br));
                    foreach (var a in r.Children) br.AttributeCollection.AppendAttribute(Props(a, new AttributeReference(a.P(10), a.S(1, ""), a.S(2, ""), ObjectId.Null) { Height = a.D(40, 2.5), Rotation = a.D(50) / Deg }));
                    return;
            }
            if (e != null) btr.AppendEntity(Props(r, e));
        }
        #endregion
    }
}
