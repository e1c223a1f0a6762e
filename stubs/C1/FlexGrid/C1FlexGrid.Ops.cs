// Stand-in for ComponentOne C1FlexGrid, written from the project's callers: sorting, subtotals,
// auto-sizing, ColumnInfo text, WriteXml/ReadXml and SaveExcel (EPPlus).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;

namespace C1.Win.C1FlexGrid
{
    public partial class C1FlexGridBase
    {
        // ---------------------------------------------------------------- sorting
        public void Sort(SortFlags order, int col) => Sort(order, col, col);
        public void Sort(SortFlags order, int col1, int col2)
        {
            if (Rows.Count <= Rows.Fixed || col1 < 0) return;
            Sort(order, GetCellRange(Rows.Fixed, col1, Rows.Count - 1, col2));
        }
        public void Sort(SortFlags order, CellRange rg)
        {
            if (IsEditing) FinishEditing();
            var cols = Enumerable.Range(rg.LeftCol, rg.RightCol - rg.LeftCol + 1).ToList();
            var all = Rows.Items.Cast<RowCol>().ToList();
            int start = Math.Max(Rows.Fixed, rg.TopRow), end = Math.Min(Rows.Count - 1, rg.BottomRow);
            // rows are sorted inside each run between node rows, so outlines keep their shape
            int i = start;
            while (i <= end)
            {
                if (((Row)all[i])._isNode) { i++; continue; }
                int j = i;
                while (j + 1 <= end && !((Row)all[j + 1])._isNode) j++;
                var seg = all.GetRange(i, j - i + 1).Cast<Row>().ToList();
                var sorted = seg.Select((r, k) => (r, k)).OrderBy(x => x, Comparer<(Row r, int k)>.Create((a, b) =>
                {
                    foreach (int c in cols)
                    {
                        var flags = (order & SortFlags.UseColSort) != 0 ? Cols[c]._sort : order;
                        int cmp = CompareValues(a.r, b.r, c, flags);
                        if ((flags & SortFlags.Descending) != 0) cmp = -cmp;
                        if (cmp != 0) return cmp;
                    }
                    return a.k.CompareTo(b.k);
                })).Select(x => (RowCol)x.r).ToList();
                for (int k = 0; k < sorted.Count; k++) all[i + k] = sorted[k];
                i = j + 1;
            }
            Rows.Reorder(all);
            foreach (Column c in Cols.Items) c._sort = SortFlags.None;
            foreach (int c in cols) if (c < Cols.Count) Cols[c]._sort = order & (SortFlags.Ascending | SortFlags.Descending);
            Invalidate();
        }
        int CompareValues(Row a, Row b, int col, SortFlags flags)
        {
            var c = Cols[col];
            object x = a.GetCell(c, false)?.Data, y = b.GetCell(c, false)?.Data;
            if ((flags & SortFlags.AsDisplayed) != 0) { x = GetDataDisplay(a.Index, col); y = GetDataDisplay(b.Index, col); }
            if (x == null) return y == null ? 0 : -1;
            if (y == null) return 1;
            if (x.GetType() == y.GetType() && x is IComparable cx) return cx.CompareTo(y);
            if (IsNumber(x) && IsNumber(y)) return Convert.ToDecimal(x).CompareTo(Convert.ToDecimal(y));
            return string.Compare(x.ToString(), y.ToString(), (flags & SortFlags.IgnoreCase) != 0, CultureInfo.CurrentCulture);
        }
        static bool IsNumber(object v) => v is decimal || v is double || v is float || v is int || v is long || v is short || v is byte;

        /// <summary>Shows the sort glyph on a column without sorting.</summary>
        public void ShowSortAt(SortFlags order, int col)
        {
            foreach (Column c in Cols.Items) c._sort = SortFlags.None;
            if (col >= 0 && col < Cols.Count) Cols[col]._sort = order;
            Invalidate();
        }

        // ---------------------------------------------------------------- subtotals
        public void Subtotal(AggregateEnum function) => Subtotal(function, 0, -1, -1, -1, null);
        public void Subtotal(AggregateEnum function, int groupOn, int totalOn) => Subtotal(function, 0, groupOn, groupOn, totalOn, null);
        public void Subtotal(AggregateEnum function, int level, int groupOn, int totalOn) => Subtotal(function, level, groupOn, groupOn, totalOn, null);
        public void Subtotal(AggregateEnum function, int level, int groupOn, int totalOn, string caption) => Subtotal(function, level, groupOn, groupOn, totalOn, caption);
        /// <summary>
        /// Inserts node rows holding aggregates of column totalOn: one grand total (level -1, groupOn -1)
        /// or one per run of equal values in groupTo. Rows already holding the same subtotal are reused,
        /// so several calls fill several total columns of one row. Clear removes every node row.
        /// </summary>
        public void Subtotal(AggregateEnum function, int level, int groupFrom, int groupTo, int totalOn, string caption)
        {
            if (function == AggregateEnum.Clear)
            {
                for (int r = Rows.Count - 1; r >= Rows.Fixed; r--) if (Rows[r]._isNode) Rows.Remove(r);
                return;
            }
            if (function == AggregateEnum.None || totalOn < 0 || totalOn >= Cols.Count) return;
            int nodeLevel = level;
            int capCol = Tree.Column >= 0 ? Tree.Column : groupTo >= 0 ? groupTo : Cols.Fixed;
            var style = level < 0 ? Styles[CellStyleEnum.GrandTotal] : Styles["Subtotal" + Math.Min(level, 5)];
            // groups: [start, end] runs of data rows
            var groups = new List<(int start, int end, object key)>();
            int rr = Rows.Fixed;
            while (rr < Rows.Count)
            {
                var row = Rows[rr];
                if (row._isNode && row._level <= nodeLevel) { rr++; continue; }
                int s = rr;
                object key = groupTo >= 0 ? GetData(rr, groupTo) : null;
                while (rr + 1 < Rows.Count)
                {
                    var nx = Rows[rr + 1];
                    if (nx._isNode && nx._level <= nodeLevel) break;
                    if (groupTo >= 0 && !nx._isNode && !Equals(GetData(rr + 1, groupTo), key)) break;
                    rr++;
                }
                groups.Add((s, rr, key));
                rr++;
            }
            if (level < 0 && groups.Count > 1) groups = new List<(int, int, object)> { (groups[0].start, groups[groups.Count - 1].end, null) };
            for (int gi = groups.Count - 1; gi >= 0; gi--)
            {
                var (s, e, key) = groups[gi];
                var values = new List<decimal>();
                for (int r = s; r <= e; r++)
                {
                    if (Rows[r]._isNode) continue;
                    var v = GetData(r, totalOn);
                    // Empty cells are skipped, and text that cannot be converted to a number is
                    // dropped in the next line, so Count counts only numeric values here.
                    // C1FlexGrid's Count counts all non-empty values.
                    if (v == null || v is string str && str.Length == 0) { if (function == AggregateEnum.Count) { } continue; }
                    try { values.Add(Convert.ToDecimal(v, CultureInfo.CurrentCulture)); } catch (Exception) { }
                }
                object agg = Aggregate(function, values);
                bool below = SubtotalPosition == SubtotalPositionEnum.BelowData;
                int at = below ? e + 1 : s;
                Row node;
                int existing = below ? e + 1 : s - 1;
                if (!below && existing >= Rows.Fixed && Rows[existing]._isNode && Rows[existing]._level == nodeLevel) node = Rows[existing];
                else if (below && existing < Rows.Count && Rows[existing]._isNode && Rows[existing]._level == nodeLevel) node = Rows[existing];
                else
                {
                    node = Rows.InsertNode(at, nodeLevel);
                    node.Style = style;
                    if (caption != null && capCol < Cols.Count)
                        SetData(node.Index, capCol, caption.Contains("{0}") ? string.Format(caption, key) : caption, false);
                }
                SetData(node.Index, totalOn, agg, false);
            }
            LayoutChanged();
        }
        static object Aggregate(AggregateEnum f, List<decimal> v)
        {
            if (f == AggregateEnum.Count) return v.Count;
            if (v.Count == 0) return f == AggregateEnum.Sum ? 0m : (object)null;
            switch (f)
            {
                // Percent returns the plain sum of the group here. In C1FlexGrid, it gives the
                // group's share of the grand total.
                case AggregateEnum.Sum: case AggregateEnum.Percent: return v.Sum();
                case AggregateEnum.Average: return v.Average();
                case AggregateEnum.Max: return v.Max();
                case AggregateEnum.Min: return v.Min();
                default:
                    double mean = (double)v.Average();
                    double ss = v.Sum(x => ((double)x - mean) * ((double)x - mean));
                    bool pop = f == AggregateEnum.StdPop || f == AggregateEnum.VarPop;
                    double var = v.Count > (pop ? 0 : 1) ? ss / (v.Count - (pop ? 0 : 1)) : 0;
                    return f == AggregateEnum.Std || f == AggregateEnum.StdPop ? Math.Sqrt(var) : var;
            }
        }
        public object Aggregate(AggregateEnum function, int r1, int c1, int r2, int c2)
        {
            var vals = new List<decimal>();
            for (int r = Math.Min(r1, r2); r <= Math.Max(r1, r2); r++)
                for (int c = Math.Min(c1, c2); c <= Math.Max(c1, c2); c++)
                { var v = GetData(r, c); if (v != null) try { vals.Add(Convert.ToDecimal(v)); } catch (Exception) { } }
            return Aggregate(function, vals);
        }

        // ---------------------------------------------------------------- auto sizing
        static readonly Bitmap _measureBmp = new Bitmap(1, 1);
        Size MeasureCell(Graphics g, int r, int c, int maxWidth)
        {
            var st = GetCellStyleDisplay(r, c);
            string text = GetDataDisplay(r, c);
            var m = st.Margins;
            var sz = Size.Empty;
            if (text.Length > 0)
            {
                var f = g.MeasureString(text, st.Font, st.WordWrap && maxWidth > 0 ? maxWidth - m.Horizontal : int.MaxValue);
                sz = new Size((int)Math.Ceiling(f.Width), (int)Math.Ceiling(f.Height));
            }
            var img = GetCellImage(r, c);
            if (img != null) sz = new Size(sz.Width + img.Width, Math.Max(sz.Height, img.Height));
            if (IsCellCheckBox(r, c)) sz = new Size(sz.Width + 16, Math.Max(sz.Height, 14));
            if (c == Tree.Column && Tree.Column >= 0) sz.Width += (NodeLevelOf(Rows[r]) + 1) * Tree.Indent;
            return new Size(sz.Width + m.Horizontal + 4, sz.Height + m.Vertical + 2);
        }
        public void AutoSizeCol(int col) => AutoSizeCols(0, col, Rows.Count - 1, col, 0, AutoSizeFlags.None);
        public void AutoSizeCol(int col, int extraSpace) => AutoSizeCols(0, col, Rows.Count - 1, col, extraSpace, AutoSizeFlags.None);
        public void AutoSizeCols() => AutoSizeCols(0, 0, Rows.Count - 1, Cols.Count - 1, 0, AutoSizeFlags.None);
        public void AutoSizeCols(int extraSpace) => AutoSizeCols(0, 0, Rows.Count - 1, Cols.Count - 1, extraSpace, AutoSizeFlags.None);
        public void AutoSizeCols(int col1, int col2, int extraSpace) => AutoSizeCols(0, col1, Rows.Count - 1, col2, extraSpace, AutoSizeFlags.None);
        /// <summary>
        /// The flags argument is only checked for SkipHidden here, so SameSize and IgnoreMerged
        /// have no effect: cells merged across columns are always skipped and each column gets its
        /// own width. In C1FlexGrid, SameSize gives every column in the range one common width.
        /// </summary>
        public void AutoSizeCols(int row1, int col1, int row2, int col2, int extraSpace, AutoSizeFlags flags)
        {
            using (var g = Graphics.FromImage(_measureBmp))
                for (int c = Math.Max(0, col1); c <= Math.Min(col2, Cols.Count - 1); c++)
                {
                    if (!Cols[c].Visible && (flags & AutoSizeFlags.SkipHidden) != 0) continue;
                    int w = 0;
                    for (int r = Math.Max(0, row1); r <= Math.Min(row2, Rows.Count - 1); r++)
                    {
                        if (!Rows[r].IsVisible) continue;
                        var mr = GetMergedRange(r, c);
                        if (mr.LeftCol != mr.RightCol) continue;
                        w = Math.Max(w, MeasureCell(g, r, c, 0).Width);
                    }
                    if (w > 0) Cols[c].Width = w + extraSpace;
                }
        }
        public void AutoSizeRow(int row) => AutoSizeRows(row, 0, row, Cols.Count - 1, 0, AutoSizeFlags.None);
        public void AutoSizeRows() => AutoSizeRows(0, 0, Rows.Count - 1, Cols.Count - 1, 0, AutoSizeFlags.None);
        /// <summary>
        /// The flags argument is ignored here and hidden columns are always skipped. In C1FlexGrid,
        /// SameSize gives every row in the range one common height.
        /// </summary>
        public void AutoSizeRows(int row1, int col1, int row2, int col2, int extraSpace, AutoSizeFlags flags)
        {
            using (var g = Graphics.FromImage(_measureBmp))
                for (int r = Math.Max(0, row1); r <= Math.Min(row2, Rows.Count - 1); r++)
                {
                    int h = 0;
                    for (int c = Math.Max(0, col1); c <= Math.Min(col2, Cols.Count - 1); c++)
                    {
                        if (!Cols[c].IsVisible) continue;
                        var mr = GetMergedRange(r, c);
                        if (mr.TopRow != mr.BottomRow) continue;
                        h = Math.Max(h, MeasureCell(g, r, c, RangeRect(mr).Width).Height);
                    }
                    if (h > 0) Rows[r].Height = Math.Max(h, Rows.DefaultSize) + extraSpace;
                }
        }

        // ---------------------------------------------------------------- ColumnInfo
        string BuildColumnInfo()
        {
            var sb = new StringBuilder();
            sb.Append(Cols.Count).Append(',').Append(Cols.Fixed).Append(',').Append(Cols.Frozen).Append(",0,0,").Append(Cols.DefaultSize).Append(",Columns:");
            foreach (Column c in Cols.Items)
            {
                var p = new StringBuilder();
                if (c.Width >= 0) p.Append("Width:").Append(c.Width).Append(';');
                if (!string.IsNullOrEmpty(c.Name)) p.Append("Name:\"").Append(c.Name).Append("\";");
                var cap = c.StoredCaption; if (!string.IsNullOrEmpty(cap)) p.Append("Caption:\"").Append(cap).Append("\";");
                if (!c.Visible) p.Append("Visible:False;");
                if (!c.AllowEditing) p.Append("AllowEditing:False;");
                if (!c.AllowSorting) p.Append("AllowSorting:False;");
                if (!c.AllowResizing) p.Append("AllowResizing:False;");
                if (!c.AllowDragging) p.Append("AllowDragging:False;");
                if (c.AllowMerging) p.Append("AllowMerging:True;");
                if (c.Style != null && c.Style.Own.Count > 0) p.Append("Style:\"").Append(c.Style.BuildString()).Append("\";");
                if (c.StyleFixed != null && c.StyleFixed.Own.Count > 0) p.Append("StyleFixed:\"").Append(c.StyleFixed.BuildString()).Append("\";");
                if (p.Length > 0) sb.Append(c.Index).Append('{').Append(p).Append("}\t");
            }
            return sb.ToString();
        }
        void ParseColumnInfo(string info)
        {
            int k = info.IndexOf("Columns:", StringComparison.Ordinal);
            var head = (k >= 0 ? info.Substring(0, k) : info).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            int Num(int i, int def) => i < head.Length && int.TryParse(head[i].Split('|')[0].Trim(), out var v) ? v : def;
            Cols.Count = Num(0, Cols.Count);
            Cols.Fixed = Num(1, Cols.Fixed);
            if (head.Length > 5) Cols.DefaultSize = Num(5, Cols.DefaultSize);
            if (k < 0) return;
            foreach (var block in StyleText.SplitBlocks(info.Substring(k + 8)))
            {
                if (!int.TryParse(block.Key, out int ci) || ci < 0 || ci >= Cols.Count) continue;
                var col = Cols[ci];
                foreach (var kv in StyleText.SplitPairs(block.Value))
                {
                    string v = kv.Value;
                    bool b = !v.Equals("False", StringComparison.OrdinalIgnoreCase);
                    switch (kv.Key)
                    {
                        case "Width": if (int.TryParse(v, out int w)) col.Width = w; break;
                        case "Caption": col.Caption = v; break;
                        case "Name": col.Name = v; break;
                        case "Visible": col.Visible = b; break;
                        case "AllowEditing": col.AllowEditing = b; break;
                        case "AllowSorting": col.AllowSorting = b; break;
                        case "AllowResizing": col.AllowResizing = b; break;
                        case "AllowDragging": col.AllowDragging = b; break;
                        case "AllowMerging": col.AllowMerging = b; break;
                        case "DataType": col.DataType = Type.GetType(v, false); break;
                        case "Format": col.Format = v; break;
                        case "ComboList": col.ComboList = v; break;
                        case "Style": col.StyleNew.ParseString(v); break;
                        case "StyleFixed": col.StyleFixedNew.ParseString(v); break;
                        case "TextAlign": col.TextAlign = (TextAlignEnum)Enum.Parse(typeof(TextAlignEnum), v, true); break;
                    }
                }
            }
        }

        // ---------------------------------------------------------------- XML (layout, styles, merges, data)
        static readonly string[] XmlGridProps =
        {
            "AllowEditing", "AllowSorting", "AllowDragging", "AllowResizing", "AllowMerging", "EditOptions", "SelectionMode", "HighLight",
            "FocusRect", "ShowButtons", "KeyActionEnter", "KeyActionTab", "ExtendLastCol", "ScrollBars", "ShowSortPosition", "AutoClipboard"
        };

        public void WriteXml(string fileName) { using (var fs = File.Create(fileName)) WriteXml(fs); }
        public void WriteXml(Stream stream)
        {
            var root = new XElement("C1FlexGrid");
            var props = new XElement("Props");
            foreach (var name in XmlGridProps)
            {
                var pd = TypeDescriptor.GetProperties(this)[name];
                if (pd != null) props.Add(new XAttribute(name, pd.Converter.ConvertToInvariantString(pd.GetValue(this))));
            }
            if (_allowMergingFixed.HasValue) props.Add(new XAttribute("AllowMergingFixed", _allowMergingFixed.Value.ToString()));
            root.Add(props);
            var styles = new XElement("Styles");
            foreach (var s in Styles)
                styles.Add(new XElement("Style", new XAttribute("Name", s.Name), new XAttribute("Custom", s.IsCustom), s.BuildString()));
            root.Add(styles);
            root.Add(WriteRowCols(Rows, "Rows", "Row"), WriteRowCols(Cols, "Cols", "Col"));
            var cells = new XElement("Cells");
            foreach (Row r in Rows.Items)
                foreach (var kv in r.Cells)
                {
                    var cell = kv.Value;
                    var x = new XElement("Cell", new XAttribute("Row", r.Index), new XAttribute("Col", kv.Key.Index));
                    if (cell.Style != null) x.Add(new XAttribute("Style", cell.Style.Name));
                    if (cell.Check != CheckEnum.None) x.Add(new XAttribute("Check", cell.Check));
                    if (cell.Data != null && (cell.Data is IConvertible || cell.Data is Enum))
                    {
                        x.Add(new XAttribute("Type", cell.Data.GetType().FullName));
                        x.Add(new XText(Convert.ToString(cell.Data, CultureInfo.InvariantCulture)));
                    }
                    if (x.HasAttributes && (x.Attributes().Count() > 2 || !x.IsEmpty)) cells.Add(x);
                }
            root.Add(cells);
            var merged = new XElement("MergedRanges");
            foreach (var rg in MergedRanges.List)
                merged.Add(new XElement("Range", new XAttribute("r1", rg.r1), new XAttribute("c1", rg.c1), new XAttribute("r2", rg.r2), new XAttribute("c2", rg.c2)));
            root.Add(merged);
            root.Add(new XElement("Tree", new XAttribute("Column", Tree.Column), new XAttribute("Style", Tree.Style), new XAttribute("Indent", Tree.Indent)));
            using (var w = System.Xml.XmlWriter.Create(stream, new System.Xml.XmlWriterSettings { CloseOutput = false, Indent = true }))
                new XDocument(root).Save(w);
        }
        XElement WriteRowCols(RowColCollection coll, string name, string item)
        {
            var x = new XElement(name, new XAttribute("Count", coll.Count), new XAttribute("Fixed", coll.Fixed),
                                 new XAttribute("Frozen", coll.Frozen), new XAttribute("DefaultSize", coll.DefaultSize));
            foreach (RowCol rc in coll.Items)
            {
                var e = new XElement(item, new XAttribute("Index", rc.Index));
                if (rc._size >= 0) e.Add(new XAttribute("Size", rc._size));
                if (!rc.Visible) e.Add(new XAttribute("Visible", false));
                if (!rc.AllowEditing) e.Add(new XAttribute("AllowEditing", false));
                if (!rc.AllowResizing) e.Add(new XAttribute("AllowResizing", false));
                if (!rc.AllowSorting) e.Add(new XAttribute("AllowSorting", false));
                if (!rc.AllowDragging) e.Add(new XAttribute("AllowDragging", false));
                if (rc.AllowMerging) e.Add(new XAttribute("AllowMerging", true));
                if (rc.Name != null) e.Add(new XAttribute("Name", rc.Name));
                if (rc.Style != null) e.Add(new XAttribute("Style", rc.Style.Name));
                if (rc.StyleFixed != null) e.Add(new XAttribute("StyleFixed", rc.StyleFixed.Name));
                if (rc is Row r && r._isNode) { e.Add(new XAttribute("Level", r._level)); if (r._collapsed) e.Add(new XAttribute("Collapsed", true)); }
                if (rc is Column c && c.StoredCaption != null) e.Add(new XAttribute("Caption", c.StoredCaption));
                if (e.Attributes().Count() > 1) x.Add(e);
            }
            return x;
        }

        public void ReadXml(string fileName) { using (var fs = File.OpenRead(fileName)) ReadXml(fs); }
        public void ReadXml(Stream stream)
        {
            var root = XDocument.Load(stream).Root;
            if (root == null) return;
            bool oldRedraw = _redraw; _redraw = false;
            try
            {
                if (IsEditing) CancelEditing();
                var props = root.Element("Props");
                if (props != null)
                    foreach (var a in props.Attributes())
                    {
                        if (a.Name.LocalName == "AllowMergingFixed") { _allowMergingFixed = (AllowMergingEnum)Enum.Parse(typeof(AllowMergingEnum), a.Value); continue; }
                        var pd = TypeDescriptor.GetProperties(this)[a.Name.LocalName];
                        if (pd != null) try { pd.SetValue(this, pd.Converter.ConvertFromInvariantString(a.Value)); } catch (Exception) { }
                    }
                Styles.Reset();
                foreach (var s in root.Element("Styles")?.Elements("Style") ?? Enumerable.Empty<XElement>())
                {
                    string name = (string)s.Attribute("Name");
                    var st = Styles[name];
                    if (st == null)
                    {
                        st = new CellStyle(Styles, name, Styles.Normal) { IsCustom = (bool?)s.Attribute("Custom") ?? false };
                        Styles.AddParsed(st);
                    }
                    st.Own.Clear();
                    st.ParseString(s.Value);
                }
                Rows.Count = 0; Cols.Count = 0; MergedRanges.List.Clear();
                ReadRowCols(Cols, root.Element("Cols"), "Col");
                ReadRowCols(Rows, root.Element("Rows"), "Row");
                foreach (var x in root.Element("Cells")?.Elements("Cell") ?? Enumerable.Empty<XElement>())
                {
                    int r = (int)x.Attribute("Row"), c = (int)x.Attribute("Col");
                    if (r >= Rows.Count || c >= Cols.Count) continue;
                    var cell = Rows[r].GetCell(Cols[c], true);
                    var sn = (string)x.Attribute("Style"); if (sn != null) cell.Style = Styles[sn];
                    var ck = (string)x.Attribute("Check"); if (ck != null) cell.Check = (CheckEnum)Enum.Parse(typeof(CheckEnum), ck);
                    var tn = (string)x.Attribute("Type");
                    if (tn != null)
                    {
                        var t = Type.GetType(tn, false) ?? typeof(string);
                        try { cell.Data = t.IsEnum ? Enum.Parse(t, x.Value) : Convert.ChangeType(x.Value, t, CultureInfo.InvariantCulture); }
                        catch (Exception) { cell.Data = x.Value; }
                    }
                }
                foreach (var x in root.Element("MergedRanges")?.Elements("Range") ?? Enumerable.Empty<XElement>())
                    MergedRanges.List.Add(new CellRange(this, (int)x.Attribute("r1"), (int)x.Attribute("c1"), (int)x.Attribute("r2"), (int)x.Attribute("c2")));
                var tree = root.Element("Tree");
                if (tree != null)
                {
                    Tree.Column = (int)tree.Attribute("Column");
                    Tree.Style = (TreeStyleFlags)Enum.Parse(typeof(TreeStyleFlags), (string)tree.Attribute("Style"));
                    Tree.Indent = (int)tree.Attribute("Indent");
                }
                _row = _rowSel = Rows.Count > Rows.Fixed ? Rows.Fixed : -1;
                _col = _colSel = Cols.Count > Cols.Fixed ? Cols.Fixed : -1;
            }
            finally { _redraw = oldRedraw; LayoutChanged(); }
        }
        void ReadRowCols(RowColCollection coll, XElement x, string item)
        {
            if (x == null) return;
            coll.Count = (int)x.Attribute("Count");
            coll.Fixed = (int)x.Attribute("Fixed");
            coll.Frozen = (int)x.Attribute("Frozen");
            coll.DefaultSize = (int)x.Attribute("DefaultSize");
            foreach (var e in x.Elements(item))
            {
                int i = (int)e.Attribute("Index");
                if (i >= coll.Count) continue;
                var rc = coll.Items[i];
                rc._size = (int?)e.Attribute("Size") ?? -1;
                rc.Visible = (bool?)e.Attribute("Visible") ?? true;
                rc.AllowEditing = (bool?)e.Attribute("AllowEditing") ?? true;
                rc.AllowResizing = (bool?)e.Attribute("AllowResizing") ?? true;
                rc.AllowSorting = (bool?)e.Attribute("AllowSorting") ?? true;
                rc.AllowDragging = (bool?)e.Attribute("AllowDragging") ?? true;
                rc.AllowMerging = (bool?)e.Attribute("AllowMerging") ?? false;
                rc.Name = (string)e.Attribute("Name");
                var s = (string)e.Attribute("Style"); if (s != null) rc.Style = Styles[s];
                var sf = (string)e.Attribute("StyleFixed"); if (sf != null) rc.StyleFixed = Styles[sf];
                if (rc is Row r && e.Attribute("Level") != null) { r._isNode = true; r._level = (int)e.Attribute("Level"); r._collapsed = (bool?)e.Attribute("Collapsed") ?? false; }
                if (rc is Column c && e.Attribute("Caption") != null) c.StoredCaption = (string)e.Attribute("Caption");
            }
        }

        // ---------------------------------------------------------------- Excel
        public void SaveExcel(string fileName) => SaveExcel(fileName, "Sheet1", FileFlags.None);
        public void SaveExcel(string fileName, FileFlags flags) => SaveExcel(fileName, "Sheet1", flags);
        public void SaveExcel(string fileName, string sheetName) => SaveExcel(fileName, sheetName, FileFlags.None);
        /// <summary>Writes the grid to an .xlsx workbook (cells, widths, merged ranges, colours).</summary>
        public void SaveExcel(string fileName, string sheetName, FileFlags flags)
        {
            var file = new FileInfo(fileName);
            if (file.Exists) file.Delete();
            using (var pkg = new OfficeOpenXml.ExcelPackage(file))
            {
                var ws = pkg.Workbook.Worksheets.Add(string.IsNullOrEmpty(sheetName) ? "Sheet1" : sheetName);
                bool fixedToo = (flags & FileFlags.IncludeFixedCells) != 0;
                bool visibleOnly = (flags & FileFlags.VisibleOnly) != 0;
                var rowMap = new Dictionary<int, int>(); var colMap = new Dictionary<int, int>();
                int xr = 0, xc = 0;
                for (int r = fixedToo ? 0 : Rows.Fixed; r < Rows.Count; r++)
                {
                    if (visibleOnly && !Rows[r].IsVisible) continue;
                    if ((flags & FileFlags.SelectedRowsOnly) != 0 && !Selection.ContainsRow(r)) continue;
                    rowMap[r] = ++xr;
                }
                for (int c = fixedToo ? 0 : Cols.Fixed; c < Cols.Count; c++)
                {
                    if (visibleOnly && !Cols[c].IsVisible) continue;
                    colMap[c] = ++xc;
                    ws.Column(xc).Width = Math.Max(1, Cols[c].WidthDisplay / 7.0);
                    if (!Cols[c].Visible) ws.Column(xc).Hidden = true;
                }
                foreach (var rm in rowMap)
                {
                    if (Rows[rm.Key]._size >= 0) ws.Row(rm.Value).Height = Rows[rm.Key]._size * 0.75;
                    foreach (var cm in colMap)
                    {
                        var cell = ws.Cells[rm.Value, cm.Value];
                        object v = GetData(rm.Key, cm.Key);
                        if ((flags & FileFlags.AsDisplayed) != 0 && v != null && !(v is bool)) v = GetDataDisplay(rm.Key, cm.Key);
                        if (v is Image) v = null;
                        cell.Value = v;
                        var st = GetCellStyleDisplay(rm.Key, cm.Key);
                        if (st.Own.ContainsKey("BackColor") && st.BackColor != SystemColors.Window && st.BackColor.A > 0)
                        {
                            cell.Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;
                            cell.Style.Fill.BackgroundColor.SetColor(Color.FromArgb(st.BackColor.ToArgb()));
                        }
                        if (st.Font.Bold) cell.Style.Font.Bold = true;
                        int h = (int)st.TextAlign / 3;
                        if (st.TextAlign < TextAlignEnum.GeneralTop)
                            cell.Style.HorizontalAlignment = h == 0 ? OfficeOpenXml.Style.ExcelHorizontalAlignment.Left : h == 1 ? OfficeOpenXml.Style.ExcelHorizontalAlignment.Center : OfficeOpenXml.Style.ExcelHorizontalAlignment.Right;
                        if (st.WordWrap) cell.Style.WrapText = true;
                    }
                }
                if (_allowMerging == AllowMergingEnum.Custom)
                    foreach (var rg in MergedRanges.List)
                        if (rowMap.TryGetValue(rg.TopRow, out int a1) && colMap.TryGetValue(rg.LeftCol, out int b1) &&
                            rowMap.TryGetValue(rg.BottomRow, out int a2) && colMap.TryGetValue(rg.RightCol, out int b2) && (a1 != a2 || b1 != b2))
                            ws.Cells[a1, b1, a2, b2].Merge = true;
                if ((flags & FileFlags.NoFreezing) == 0 && fixedToo && (Rows.Fixed > 0 || Cols.Fixed > 0))
                    ws.View.FreezePanes(Rows.Fixed + 1, Cols.Fixed + 1);
                pkg.Save();
            }
        }
        public void LoadExcel(string fileName) => LoadExcel(fileName, null, FileFlags.None);
        /// <summary>
        /// Only cell values are read, and the grid grows to the sheet's used range. Column widths,
        /// styles and merged ranges in the workbook are dropped, unlike C1FlexGrid's LoadExcel,
        /// which also loads cell formatting.
        /// </summary>
        public void LoadExcel(string fileName, string sheetName, FileFlags flags)
        {
            using (var pkg = new OfficeOpenXml.ExcelPackage(new FileInfo(fileName)))
            {
                var ws = sheetName == null ? pkg.Workbook.Worksheets.FirstOrDefault() : pkg.Workbook.Worksheets[sheetName];
                if (ws?.Dimension == null) return;
                int r0 = (flags & FileFlags.IncludeFixedCells) != 0 ? 0 : Rows.Fixed, c0 = (flags & FileFlags.IncludeFixedCells) != 0 ? 0 : Cols.Fixed;
                Rows.Count = r0 + ws.Dimension.End.Row; Cols.Count = c0 + ws.Dimension.End.Column;
                for (int r = 1; r <= ws.Dimension.End.Row; r++)
                    for (int c = 1; c <= ws.Dimension.End.Column; c++) SetData(r0 + r - 1, c0 + c - 1, ws.Cells[r, c].Value, false);
            }
        }
    }

    [Flags] public enum AutoSizeFlags { None = 0, SameSize = 1, IgnoreHidden = 2, IgnoreMerged = 4, SkipHidden = 2 }
}
