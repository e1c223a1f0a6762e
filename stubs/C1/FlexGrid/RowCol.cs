// Stand-in for ComponentOne C1FlexGrid, written from the project's callers: rows, columns, ranges, nodes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    /// <summary>What rows and columns share: visibility, edit flags, style, user data.</summary>
    public abstract class RowCol
    {
        internal C1FlexGridBase Grid;
        internal int _index = -1;
        bool _visible = true;
        CellStyle _style, _styleFixed;
        internal int _size = -1;

        public int Index => _index;
        public object UserData { get; set; }
        public object Tag { get; set; }
        string _name;
        /// <summary>"" when no name was given, as the grid reports it.</summary>
        public string Name { get => _name ?? ""; set => _name = value; }
        public bool AllowEditing { get; set; } = true;
        public bool AllowResizing { get; set; } = true;
        public bool AllowMerging { get; set; }
        public bool AllowDragging { get; set; } = true;
        public bool AllowSorting { get; set; } = true;
        public bool Visible { get => _visible; set { _visible = value; Grid?.LayoutChanged(); } }
        public abstract bool IsVisible { get; }
        public bool Selected => Grid != null && Grid.IsSelected(this);

        public CellStyle Style { get => _style; set { _style = value; Grid?.Invalidate(); } }
        public CellStyle StyleNew => _style = Own(_style);
        public CellStyle StyleFixed { get => _styleFixed; set { _styleFixed = value; Grid?.Invalidate(); } }
        public CellStyle StyleFixedNew => _styleFixed = Own(_styleFixed);
        public CellStyle StyleDisplay => Grid == null ? _style : CellStyle.Compose(Grid.Styles.Normal, _style);
        CellStyle Own(CellStyle s) => s != null && s.IsCustom ? s : Grid.Styles.AddCustom(s);

        object StyleValue(string key) => _style != null && _style.Own.TryGetValue(key, out var v) ? v : null;
        void SetStyleValue(string key, object v) { if (v == null && _style == null) return; StyleNew.Set(key, v); }
        public Type DataType { get => StyleValue("DataType") as Type; set => SetStyleValue("DataType", value); }
        public string Format { get => StyleValue("Format") as string ?? ""; set => SetStyleValue("Format", value); }
        public string ComboList { get => StyleValue("ComboList") as string; set => SetStyleValue("ComboList", value); }
        public string EditMask { get => StyleValue("EditMask") as string; set => SetStyleValue("EditMask", value); }
        public IDictionary DataMap { get => StyleValue("DataMap") as IDictionary; set => SetStyleValue("DataMap", value); }
        public Control Editor { get => StyleValue("Editor") as Control; set => SetStyleValue("Editor", value); }
        public TextAlignEnum TextAlign { get => StyleValue("TextAlign") is TextAlignEnum t ? t : TextAlignEnum.GeneralCenter; set => SetStyleValue("TextAlign", value); }
        public TextAlignEnum TextAlignFixed { get => _styleFixed != null && _styleFixed.Own.TryGetValue("TextAlign", out var v) ? (TextAlignEnum)v : TextAlignEnum.GeneralCenter; set => StyleFixedNew.TextAlign = value; }
        public ImageAlignEnum ImageAlign { get => StyleValue("ImageAlign") is ImageAlignEnum t ? t : ImageAlignEnum.LeftCenter; set => SetStyleValue("ImageAlign", value); }
        public bool WordWrap { get => StyleValue("WordWrap") is bool b && b; set => SetStyleValue("WordWrap", value); }
        public IDictionary ImageMap { get; set; }
        public bool ImageAndText { get; set; } = true;

        /// <summary>
        /// ClearFlags.Style and ClearFlags.UserData clear only this row's or column's own styles
        /// and user data. ClearFlags.Content has no effect in this stub and leaves the cells' data
        /// in place, unlike the real grid, which also clears the contents of the row's or column's
        /// cells.
        /// </summary>
        public void Clear(ClearFlags flags)
        {
            if ((flags & ClearFlags.Style) != 0) { _style = null; _styleFixed = null; }
            if ((flags & ClearFlags.UserData) != 0) UserData = null;
            Grid?.Invalidate();
        }
        internal void CopyFrom(RowCol o)
        {
            _visible = o._visible; _size = o._size; AllowEditing = o.AllowEditing; AllowResizing = o.AllowResizing;
            AllowMerging = o.AllowMerging; AllowDragging = o.AllowDragging; AllowSorting = o.AllowSorting; Name = o.Name;
            _style = o._style; _styleFixed = o._styleFixed;
        }
    }

    public class Row : RowCol
    {
        internal readonly Dictionary<Column, Cell> Cells = new Dictionary<Column, Cell>();
        internal bool _isNode; internal int _level; internal bool _collapsed;
        internal bool _hiddenByNode;

        internal Cell GetCell(Column c, bool create)
        {
            if (Cells.TryGetValue(c, out var cell) || !create) return cell;
            return Cells[c] = new Cell();
        }

        public int Height { get => _size; set { _size = value; Grid?.LayoutChanged(); } }
        public int HeightDisplay
        {
            get => _size >= 0 ? _size : Grid?.Rows.DefaultSize ?? 18;
            set => Height = value;
        }
        public int Top => Grid == null ? 0 : Grid.RowTop(_index);
        public int Bottom => Top + (IsVisible ? HeightDisplay : 0);
        public int DataIndex => Grid == null ? _index : _index - Grid.Rows.Fixed;
        /// <summary>
        /// In this stub this is always null, even for a bound row, whereas the real grid returns
        /// the data-source item behind a bound row.
        /// </summary>
        public object DataSource => null;
        public string Caption { get => Grid?.Cols.Fixed > 0 ? Grid.GetDataDisplay(_index, 0) : null; set { if (Grid?.Cols.Fixed > 0) Grid.SetData(_index, 0, value); } }

        public override bool IsVisible => Visible && !_hiddenByNode;
        public bool IsNode { get => _isNode; set { _isNode = value; Grid?.LayoutChanged(); } }
        /// <summary>This row's node, or for a data row the node row it belongs to (the nearest node row above).</summary>
        public Node Node
        {
            get
            {
                if (_isNode) return new Node(this);
                for (int r = _index - 1; Grid != null && r >= Grid.Rows.Fixed; r--)
                    if (Grid.Rows[r]._isNode) return new Node(Grid.Rows[r]);
                return null;
            }
        }

        public object this[int col] { get => Grid.GetData(_index, col); set => Grid.SetData(_index, col, value); }
        public object this[string colName] { get => Grid.GetData(_index, Grid.Cols.IndexOf(colName)); set => Grid.SetData(_index, Grid.Cols.IndexOf(colName), value); }
        public object this[Column col] { get => Grid.GetData(_index, col.Index); set => Grid.SetData(_index, col.Index, value); }

        public void Move(int index) => Grid.Rows.Move(_index, index);
    }

    public class Column : RowCol
    {
        string _caption;
        internal SortFlags _sort;

        public int Width { get => _size; set { _size = value; Grid?.LayoutChanged(); } }
        public int WidthDisplay
        {
            get => _size >= 0 ? _size : Grid?.Cols.DefaultSize ?? 75;
            set => Width = value;
        }
        public int Left => Grid == null ? 0 : Grid.ColLeft(_index);
        public int Right => Left + (IsVisible ? WidthDisplay : 0);
        public override bool IsVisible => Visible;
        public SortFlags Sort { get => _sort; set { _sort = value; } }
        public ShowButtonsEnum ShowButtons { get; set; } = ShowButtonsEnum.WithFocus;
        public bool AllowFiltering { get; set; }

        /// <summary>The text of this column's first fixed row.</summary>
        public string Caption
        {
            get
            {
                if (Grid != null && Grid.Rows.Fixed > 0 && Grid.Rows.Count > 0 && _index >= 0) return Grid.GetData(0, _index)?.ToString() ?? "";
                return _caption ?? "";
            }
            set
            {
                _caption = value;
                if (Grid != null && Grid.Rows.Fixed > 0 && Grid.Rows.Count > 0 && _index >= 0) Grid.SetData(0, _index, value);
            }
        }
        internal string StoredCaption { get => _caption; set => _caption = value; }

        public object this[int row] { get => Grid.GetData(row, _index); set => Grid.SetData(row, _index, value); }
        public void Move(int index) => Grid.Cols.Move(_index, index);
    }

    /// <summary>The contents of one cell (data, user data, style, image, check box).</summary>
    internal class Cell
    {
        public object Data, UserData; public CellStyle Style; public Image Image; public CheckEnum Check;
        public bool IsEmpty => Data == null && UserData == null && Style == null && Image == null && Check == CheckEnum.None;
    }

    public class Node
    {
        readonly Row _row;
        internal Node(Row row) { _row = row; }
        public Row Row => _row;
        public int Level { get => _row._level; set { _row._level = value; _row.Grid?.LayoutChanged(); } }
        public bool Collapsed { get => _row._collapsed; set { _row._collapsed = value; _row.Grid?.LayoutChanged(); } }
        public bool Expanded { get => !Collapsed; set => Collapsed = !value; }
        public object Data { get => _row.Grid.GetData(_row.Index, Math.Max(0, _row.Grid.Tree.Column)); set => _row.Grid.SetData(_row.Index, Math.Max(0, _row.Grid.Tree.Column), value); }
        public object Key { get => _row.UserData; set => _row.UserData = value; }
        /// <summary>The nearest node row above with a lower level.</summary>
        public Node Parent
        {
            get
            {
                var g = _row.Grid;
                for (int r = _row.Index - 1; r >= g.Rows.Fixed; r--)
                    if (g.Rows[r]._isNode && g.Rows[r]._level < Level) return g.Rows[r].Node;
                return null;
            }
        }
        public int Children
        {
            get
            {
                var g = _row.Grid; int n = 0;
                for (int r = _row.Index + 1; r < g.Rows.Count; r++)
                {
                    var row = g.Rows[r];
                    if (row._isNode && row._level <= Level) break;
                    if (!row._isNode || row._level == Level + 1) n++;
                }
                return n;
            }
        }
        public override bool Equals(object obj) => obj is Node n && n._row == _row;
        public override int GetHashCode() => _row.GetHashCode();
    }

    public class GridTree
    {
        readonly C1FlexGridBase _g;
        int _column = -1; TreeStyleFlags _style = TreeStyleFlags.Complete;
        internal GridTree(C1FlexGridBase g) { _g = g; }
        public int Column { get => _column; set { _column = value; _g.Invalidate(); } }
        public TreeStyleFlags Style { get => _style; set { _style = value; _g.Invalidate(); } }
        public int Indent { get; set; } = 15;
        public Color LineColor { get; set; } = Color.DarkGray;
        public BorderStyleEnum LineStyle { get; set; } = BorderStyleEnum.Dotted;
        public Image NodeImageCollapsed { get; set; }
        public Image NodeImageExpanded { get; set; }
        /// <summary>Shows nodes up to that level and collapses the deeper ones.</summary>
        public void Show(int level)
        {
            foreach (Row r in _g.Rows) if (r._isNode) r._collapsed = r._level >= level;
            _g.LayoutChanged();
        }
    }

    /// <summary>A block of cells; reads come from the top-left cell, writes go to every cell.</summary>
    public struct CellRange
    {
        public int r1, c1, r2, c2;
        internal C1FlexGridBase _grid;

        internal CellRange(C1FlexGridBase g, int row1, int col1, int row2, int col2) { _grid = g; r1 = row1; c1 = col1; r2 = row2; c2 = col2; }

        public int TopRow => Math.Min(r1, r2);
        public int BottomRow => Math.Max(r1, r2);
        public int LeftCol => Math.Min(c1, c2);
        public int RightCol => Math.Max(c1, c2);
        public bool IsSingleCell => r1 == r2 && c1 == c2;
        public bool IsValid => _grid != null && r1 >= 0 && c1 >= 0 && r2 >= 0 && c2 >= 0 &&
                               Math.Max(r1, r2) < _grid.Rows.Count && Math.Max(c1, c2) < _grid.Cols.Count;
        public void Normalize() { int t = TopRow, b = BottomRow, l = LeftCol, r = RightCol; r1 = t; r2 = b; c1 = l; c2 = r; }
        public bool Contains(int row, int col) => row >= TopRow && row <= BottomRow && col >= LeftCol && col <= RightCol;
        public bool ContainsRow(int row) => row >= TopRow && row <= BottomRow;
        public bool ContainsCol(int col) => col >= LeftCol && col <= RightCol;
        public bool Contains(CellRange rg) => Contains(rg.r1, rg.c1) && Contains(rg.r2, rg.c2);
        public bool Intersects(CellRange rg) => !(rg.BottomRow < TopRow || rg.TopRow > BottomRow || rg.RightCol < LeftCol || rg.LeftCol > RightCol);

        IEnumerable<(int r, int c)> CellsIn()
        {
            if (!IsValid) yield break;
            for (int r = TopRow; r <= BottomRow; r++) for (int c = LeftCol; c <= RightCol; c++) yield return (r, c);
        }

        public object Data
        {
            get => IsValid ? _grid.GetData(TopRow, LeftCol) : null;
            set { var g = _grid; foreach (var (r, c) in CellsIn()) g.SetData(r, c, value); }
        }
        public string DataDisplay => IsValid ? _grid.GetDataDisplay(TopRow, LeftCol) : "";
        public object UserData
        {
            get => IsValid ? _grid.GetUserData(TopRow, LeftCol) : null;
            set { var g = _grid; foreach (var (r, c) in CellsIn()) g.SetUserData(r, c, value); }
        }
        public CellStyle Style
        {
            get => IsValid ? _grid.GetCellStyle(TopRow, LeftCol) : null;
            set { var g = _grid; foreach (var (r, c) in CellsIn()) g.SetCellStyle(r, c, value); }
        }
        /// <summary>A style private to this range, made from the top-left cell's style when needed.</summary>
        public CellStyle StyleNew
        {
            get
            {
                if (!IsValid) return null;
                var g = _grid;
                var s = g.GetCellStyle(TopRow, LeftCol);
                bool shared = s != null && s.IsCustom && CellsIn().All(rc => g.GetCellStyle(rc.r, rc.c) == s) && !g.StyleUsedOutside(s, this);
                if (!shared) { s = g.Styles.AddCustom(s); Style = s; }
                return s;
            }
        }
        public CellStyle StyleDisplay => IsValid ? _grid.GetCellStyleDisplay(TopRow, LeftCol) : null;
        public Image Image
        {
            get => IsValid ? _grid.GetCellImage(TopRow, LeftCol) : null;
            set { var g = _grid; foreach (var (r, c) in CellsIn()) g.SetCellImage(r, c, value); }
        }
        public CheckEnum Checkbox
        {
            get => IsValid ? _grid.GetCellCheck(TopRow, LeftCol) : CheckEnum.None;
            set { var g = _grid; foreach (var (r, c) in CellsIn()) g.SetCellCheck(r, c, value); }
        }
        public void Clear(ClearFlags flags) { if (IsValid) _grid.Clear(flags, this); }

        public override bool Equals(object obj) => obj is CellRange o && o.TopRow == TopRow && o.BottomRow == BottomRow && o.LeftCol == LeftCol && o.RightCol == RightCol;
        public override int GetHashCode() => (TopRow * 397) ^ (LeftCol * 31) ^ (BottomRow * 7) ^ RightCol;
        public static bool operator ==(CellRange a, CellRange b) => a.Equals(b);
        public static bool operator !=(CellRange a, CellRange b) => !a.Equals(b);
        public override string ToString() => $"({r1},{c1})-({r2},{c2})";
    }

    /// <summary>The custom merged ranges (used when AllowMerging is Custom).</summary>
    public class CellRangeCollection : IEnumerable<CellRange>
    {
        readonly C1FlexGridBase _g;
        internal readonly List<CellRange> List = new List<CellRange>();
        internal CellRangeCollection(C1FlexGridBase g) { _g = g; }

        public int Count => List.Count;
        public CellRange this[int index] => List[index];
        public int Add(CellRange rg) { rg.Normalize(); rg._grid = _g; List.Add(rg); _g.Invalidate(); return List.Count - 1; }
        public int Add(int r1, int c1, int r2, int c2) => Add(new CellRange(_g, r1, c1, r2, c2));
        public int Add(int row, int col) => Add(new CellRange(_g, row, col, row, col));
        public void Clear() { List.Clear(); _g.Invalidate(); }
        public bool Contains(CellRange rg) => List.Any(x => x.Equals(rg));
        public bool Contains(int row, int col) => List.Any(x => x.Contains(row, col));
        public int IndexOf(int row, int col) => List.FindIndex(x => x.Contains(row, col));
        public int IndexOf(CellRange rg) => List.FindIndex(x => x.Equals(rg));
        public void Remove(CellRange rg) { int i = IndexOf(rg); if (i >= 0) RemoveAt(i); }
        public void RemoveAt(int index) { List.RemoveAt(index); _g.Invalidate(); }
        public IEnumerator<CellRange> GetEnumerator() => List.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => List.GetEnumerator();

        /// <summary>Keeps ranges on the same cells when rows or columns are inserted (count &gt; 0) or removed (count &lt; 0).</summary>
        internal void Shift(bool rows, int at, int count)
        {
            for (int i = List.Count - 1; i >= 0; i--)
            {
                var rg = List[i];
                int a = rows ? rg.r1 : rg.c1, b = rows ? rg.r2 : rg.c2;
                if (count > 0) { if (a >= at) a += count; if (b >= at) b += count; }
                else
                {
                    int n = -count, end = at + n - 1;
                    int na = a > end ? a - n : a >= at ? at : a;
                    int nb = b > end ? b - n : b >= at ? at - 1 : b;
                    if (nb < na) { List.RemoveAt(i); continue; }
                    a = na; b = nb;
                }
                if (rows) { rg.r1 = a; rg.r2 = b; } else { rg.c1 = a; rg.c2 = b; }
                List[i] = rg;
            }
        }
    }

    public class HitTestInfo
    {
        internal HitTestInfo(HitTestTypeEnum type, int row, int col, Point pt) { Type = type; Row = row; Column = col; Point = pt; }
        public HitTestTypeEnum Type { get; }
        public int Row { get; }
        public int Column { get; }
        public Point Point { get; }
        public int X => Point.X;
        public int Y => Point.Y;
    }

    /// <summary>Rows or columns of a grid: count, fixed and frozen parts, default size.</summary>
    public abstract class RowColCollection : IEnumerable
    {
        internal readonly C1FlexGridBase Grid;
        internal readonly List<RowCol> Items = new List<RowCol>();
        int _fixed, _frozen, _defaultSize;
        internal readonly bool IsRows;

        internal RowColCollection(C1FlexGridBase g, bool rows, int defaultSize) { Grid = g; IsRows = rows; _defaultSize = defaultSize; }
        internal abstract RowCol Create();

        public int Count
        {
            get => Items.Count;
            set
            {
                if (value < 0) value = 0;
                if (value > Items.Count) InsertRange(Items.Count, value - Items.Count);
                else if (value < Items.Count) RemoveRange(value, Items.Count - value);
            }
        }
        public int Fixed { get => _fixed; set { _fixed = Math.Max(0, value); if (Items.Count < _fixed) Count = _fixed; Grid.LayoutChanged(); } }
        public int Frozen { get => _frozen; set { _frozen = Math.Max(0, value); Grid.LayoutChanged(); } }
        public int DefaultSize { get => _defaultSize; set { _defaultSize = value; Grid.LayoutChanged(); } }
        public int MinSize { get; set; }
        public int MaxSize { get; set; }

        internal void InsertRange(int index, int count)
        {
            if (count <= 0) return;
            index = Math.Max(0, Math.Min(index, Items.Count));
            for (int i = 0; i < count; i++) { var rc = Create(); rc.Grid = Grid; Items.Insert(index + i, rc); }
            Renumber();
            Grid.MergedRanges.Shift(IsRows, index, count);
            Grid.RowsColsChanged(IsRows);
        }
        public void RemoveRange(int index, int count)
        {
            if (index < 0 || count <= 0 || index >= Items.Count) return;
            count = Math.Min(count, Items.Count - index);
            if (!IsRows) for (int i = index; i < index + count; i++) foreach (Row r in Grid.Rows.Items) r.Cells.Remove((Column)Items[i]);
            foreach (var rc in Items.GetRange(index, count)) { rc.Grid = null; rc._index = -1; }
            Items.RemoveRange(index, count);
            Renumber();
            Grid.MergedRanges.Shift(IsRows, index, -count);
            Grid.RowsColsChanged(IsRows);
        }
        public void Remove(int index) => RemoveRange(index, 1);
        public void Move(int from, int to) => MoveRange(from, 1, to);
        public void MoveRange(int from, int count, int to)
        {
            var block = Items.GetRange(from, count);
            Items.RemoveRange(from, count);
            to = Math.Max(0, Math.Min(to, Items.Count));
            Items.InsertRange(to, block);
            Renumber();
            Grid.RowsColsChanged(IsRows);
        }
        internal void Renumber() { for (int i = 0; i < Items.Count; i++) Items[i]._index = i; }
        internal void Reorder(List<RowCol> order) { Items.Clear(); Items.AddRange(order); Renumber(); Grid.RowsColsChanged(IsRows); }

        public int IndexOf(string name) => Items.FindIndex(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Contains(string name) => IndexOf(name) >= 0;
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public class RowCollection : RowColCollection, IEnumerable<Row>
    {
        internal RowCollection(C1FlexGridBase g) : base(g, true, 17) { }
        internal override RowCol Create() => new Row();

        public Row this[int index] => (Row)Items[index];
        public Row Add() { InsertRange(Count, 1); return this[Count - 1]; }
        public Row Add(int count) { InsertRange(Count, count); return this[Count - 1]; }
        public Row Insert(int index) { InsertRange(index, 1); return this[index]; }
        public new void InsertRange(int index, int count) => base.InsertRange(index, count);
        public Row InsertNode(int index, int level)
        {
            var r = Insert(index);
            r._isNode = true; r._level = level;
            Grid.LayoutChanged();
            return r;
        }
        public int GlyphRow { get; set; } = -1;
        /// <summary>
        /// In this stub this gives only the number of selected rows, as an int, whereas the real
        /// grid's Rows.Selected gives a collection of the selected Row objects.
        /// </summary>
        public int Selected => Items.Count(x => x.Selected);
        public new IEnumerator<Row> GetEnumerator() => Items.Cast<Row>().ToList().GetEnumerator();
        IEnumerator<Row> IEnumerable<Row>.GetEnumerator() => GetEnumerator();
    }

    public class ColumnCollection : RowColCollection, IEnumerable<Column>
    {
        internal ColumnCollection(C1FlexGridBase g) : base(g, false, 75) { }
        internal override RowCol Create() => new Column();

        public Column this[int index] => (Column)Items[index];
        public Column this[string name] => IndexOf(name) is int i && i >= 0 ? this[i] : null;
        public Column Add() { InsertRange(Count, 1); return this[Count - 1]; }
        public Column Insert(int index) { InsertRange(index, 1); return this[index]; }
        public new void InsertRange(int index, int count) => base.InsertRange(index, count);
        public new IEnumerator<Column> GetEnumerator() => Items.Cast<Column>().ToList().GetEnumerator();
        IEnumerator<Column> IEnumerable<Column>.GetEnumerator() => GetEnumerator();
    }
}
