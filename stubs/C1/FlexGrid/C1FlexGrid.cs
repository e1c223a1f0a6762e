// Stand-in for ComponentOne C1FlexGrid, written from the project's callers: the grid control
// (cell store, styles, merging, layout, scrolling, selection, painting, mouse and keys).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using BaseBorder = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum;

namespace C1.Win.C1FlexGrid
{
    public partial class C1FlexGridBase : Control, ISupportInitialize
    {
        readonly VScrollBar _vs = new VScrollBar();
        readonly HScrollBar _hs = new HScrollBar();
        int _topRow = -1, _leftCol = -1;
        int _row = -1, _col = -1, _rowSel = -1, _colSel = -1;
        int[] _rowPos, _colPos;          // cumulative displayed sizes
        bool _layoutDirty = true;
        bool _redraw = true; int _updateLevel;
        AllowMergingEnum _allowMerging = AllowMergingEnum.None;
        AllowMergingEnum? _allowMergingFixed;
        BaseBorder _border = BaseBorder.Fixed3D;
        ScrollBars _scrollBars = ScrollBars.Both;
        int _mouseRow = -1, _mouseCol = -1;
        int _resizeCol = -1, _resizeStartX, _resizeStartW;
        int _downHeaderCol = -1;
        bool _selecting;

        public C1FlexGridBase()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint |
                     ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            Styles = new CellStyleCollection(this);
            MergedRanges = new CellRangeCollection(this);
            Rows = new RowCollection(this);
            Cols = new ColumnCollection(this);
            Tree = new GridTree(this);
            Rows.Count = 50; Rows.Fixed = 1;
            Cols.Count = 10; Cols.Fixed = 1;
            _vs.Visible = _hs.Visible = false;
            _vs.Dock = DockStyle.Right; _hs.Dock = DockStyle.Bottom;
            _vs.Scroll += (s, e) => ScrollTo(e.NewValue, _leftCol, true);
            _hs.Scroll += (s, e) => ScrollTo(_topRow, e.NewValue, true);
            Controls.Add(_vs); Controls.Add(_hs);
            _row = Rows.Fixed; _col = Cols.Fixed; _rowSel = _row; _colSel = _col;
            BackColor = SystemColors.Window;
        }

        // ---------------------------------------------------------------- structure
        public RowCollection Rows { get; }
        public ColumnCollection Cols { get; }
        public CellStyleCollection Styles { get; }
        public CellRangeCollection MergedRanges { get; }
        public GridTree Tree { get; }

        public object this[int row, int col] { get => GetData(row, col); set => SetData(row, col, value); }
        public object this[int row, string colName] { get => GetData(row, Cols.IndexOf(colName)); set => SetData(row, Cols.IndexOf(colName), value); }

        // ---------------------------------------------------------------- behaviour properties
        public bool AllowEditing { get; set; } = true;
        public AllowSortingEnum AllowSorting { get; set; } = AllowSortingEnum.SingleColumn;
        public AllowDraggingEnum AllowDragging { get; set; } = AllowDraggingEnum.Columns;
        public AllowResizingEnum AllowResizing { get; set; } = AllowResizingEnum.Columns;
        public bool AllowFiltering { get; set; }
        public bool AllowAddNew { get; set; }
        public bool AllowDelete { get; set; }
        public AllowMergingEnum AllowMerging { get => _allowMerging; set { _allowMerging = value; Invalidate(); } }
        public AllowMergingEnum AllowMergingFixed { get => _allowMergingFixed ?? _allowMerging; set { _allowMergingFixed = value; Invalidate(); } }
        public EditFlags EditOptions { get; set; } = EditFlags.All;
        public SelectionModeEnum SelectionMode { get; set; } = SelectionModeEnum.Default;
        public HighLightEnum HighLight { get; set; } = HighLightEnum.Always;
        public FocusRectEnum FocusRect { get; set; } = FocusRectEnum.Light;
        public bool ShowCursor { get; set; }
        public ShowButtonsEnum ShowButtons { get; set; } = ShowButtonsEnum.WithFocus;
        public KeyActionEnum KeyActionEnter { get; set; } = KeyActionEnum.MoveDown;
        public KeyActionEnum KeyActionTab { get; set; } = KeyActionEnum.None;
        public bool AutoClipboard { get; set; }
        public ClipboardCopyModeEnum ClipboardCopyMode { get; set; }
        public bool AutoResize { get; set; } = true;
        public bool AutoGenerateColumns { get; set; } = true;
        public bool AutoSearch { get; set; }
        public bool ExtendLastCol { get; set; }
        public bool ShowCellLabels { get; set; }
        public bool ShowErrors { get; set; }
        public ShowSortPositionEnum ShowSortPosition { get; set; } = ShowSortPositionEnum.Top;
        public ShowThemedHeadersEnum ShowThemedHeaders { get; set; } = ShowThemedHeadersEnum.Both;
        public ScrollFlags ScrollOptions { get; set; }
        public VisualStyle VisualStyle { get; set; } = VisualStyle.Custom;
        public bool UseCompatibleTextRendering { get; set; } = true;
        public SubtotalPositionEnum SubtotalPosition { get; set; } = SubtotalPositionEnum.AboveData;
        public DrawModeEnum DrawMode { get; set; }
        public string ClipSeparators { get; set; } = "\t\n";
        public object DataSource { get; set; }
        public string DataMember { get; set; }

        public BaseBorder BorderStyle { get => _border; set { _border = value; Invalidate(); } }
        public ScrollBars ScrollBars { get => _scrollBars; set { _scrollBars = value; LayoutChanged(); } }
        public ScrollBars ScrollBarsVisible => (_vs.Visible ? ScrollBars.Vertical : 0) | (_hs.Visible ? ScrollBars.Horizontal : 0);

        /// <summary>False suspends painting until set back to True.</summary>
        public bool Redraw { get => _redraw; set { _redraw = value; if (value) { LayoutChanged(); } } }
        public void BeginUpdate() { _updateLevel++; _redraw = false; }
        public void EndUpdate() { if (_updateLevel > 0) _updateLevel--; if (_updateLevel == 0) Redraw = true; }
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { LayoutChanged(); }

        /// <summary>The designer's layout string: "count,fixed,...,defaultWidth,Columns:i{Width:..;Caption:"..";...}\t...".</summary>
        public string ColumnInfo
        {
            get => BuildColumnInfo();
            set { if (!string.IsNullOrEmpty(value)) ParseColumnInfo(value); }
        }
        /// <summary>The designer's named styles string.</summary>
        public string StyleInfo
        {
            get => Styles.BuildString();
            set { if (!string.IsNullOrEmpty(value)) Styles.ParseString(value); }
        }

        // ---------------------------------------------------------------- cell data
        internal void CheckCell(int r, int c)
        {
            if (r < 0 || r >= Rows.Count) throw new ArgumentOutOfRangeException(nameof(r), "Invalid row index");
            if (c < 0 || c >= Cols.Count) throw new ArgumentOutOfRangeException(nameof(c), "Invalid column index");
        }
        internal Cell CellAt(int r, int c, bool create) { CheckCell(r, c); return Rows[r].GetCell(Cols[c], create); }

        public object GetData(int row, int col) => CellAt(row, col, false)?.Data;
        public bool SetData(int row, int col, object value) => SetData(row, col, value, true);
        public bool SetData(int row, int col, object value, bool coerce)
        {
            CheckCell(row, col);
            if (value is DBNull) value = null;
            if (coerce && value != null)
            {
                var t = GetDataType(row, col);
                if (t != null && !t.IsInstanceOfType(value))
                {
                    if (!TryConvert(value, t, out var conv)) return false;
                    value = conv;
                }
            }
            var cell = Rows[row].GetCell(Cols[col], true);
            if (Equals(cell.Data, value)) return true;
            cell.Data = value;
            OnCellChanged(new RowColEventArgs(row, col));
            InvalidateCell(row, col);
            return true;
        }
        public bool SetData(CellRange rg, object value) { rg.Data = value; return true; }
        /// <summary>
        /// The coerce argument is ignored in this stub and the call always returns true, whereas in
        /// C1FlexGrid a true coerce converts the value to the column's data type and false is
        /// returned when that fails.
        /// </summary>
        public bool SetData(CellRange rg, object value, bool coerce) { rg.Data = value; return true; }
        public object GetData(int row, string colName) => GetData(row, Cols.IndexOf(colName));
        public bool SetData(int row, string colName, object value) => SetData(row, Cols.IndexOf(colName), value);

        internal static bool TryConvert(object value, Type t, out object result)
        {
            result = null;
            try
            {
                var u = Nullable.GetUnderlyingType(t) ?? t;
                if (value is string s)
                {
                    if (s.Length == 0 && u != typeof(string)) return true;
                    if (u == typeof(bool)) { result = s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s == "-1"; return true; }
                }
                if (u.IsEnum) { result = value is string es ? Enum.Parse(u, es) : Enum.ToObject(u, value); return true; }
                if (value is CheckEnum ce && u == typeof(bool)) { result = ce == CheckEnum.Checked; return true; }
                if (value is IConvertible) { result = Convert.ChangeType(value, u, CultureInfo.CurrentCulture); return true; }
                var conv = TypeDescriptor.GetConverter(u);
                if (conv.CanConvertFrom(value.GetType())) { result = conv.ConvertFrom(value); return true; }
            }
            catch (Exception) { }
            return false;
        }

        internal Type GetDataType(int row, int col)
        {
            var cs = CellAt(row, col, false)?.Style;
            if (cs != null && cs.Own.TryGetValue("DataType", out var v)) return v as Type;
            // Fixed cells hold captions: the row or column type applies to scrollable cells only.
            if (row < Rows.Fixed || col < Cols.Fixed) return null;
            return Rows[row].DataType ?? Cols[col].DataType;
        }

        public object GetUserData(int row, int col) => CellAt(row, col, false)?.UserData;
        public void SetUserData(int row, int col, object data) => CellAt(row, col, true).UserData = data;
        public void SetUserData(CellRange rg, object data) => rg.UserData = data;

        public Image GetCellImage(int row, int col) => CellAt(row, col, false)?.Image;
        public void SetCellImage(int row, int col, Image img) { CellAt(row, col, true).Image = img; InvalidateCell(row, col); }

        public CellStyle GetCellStyle(int row, int col) => CellAt(row, col, false)?.Style;
        public void SetCellStyle(int row, int col, CellStyle style) { CellAt(row, col, true).Style = style; InvalidateCell(row, col); }
        public void SetCellStyle(int row, int col, string styleName) => SetCellStyle(row, col, Styles[styleName]);
        public void SetCellStyle(CellRange rg, CellStyle style) => rg.Style = style;
        internal bool StyleUsedOutside(CellStyle s, CellRange rg)
        {
            foreach (Row r in Rows.Items)
                foreach (var kv in r.Cells)
                    if (kv.Value.Style == s && !rg.Contains(r.Index, kv.Key.Index)) return true;
            return false;
        }

        public CheckEnum GetCellCheck(int row, int col)
        {
            var cell = CellAt(row, col, false);
            if (cell != null && cell.Check != CheckEnum.None) return cell.Check;
            var t = GetDataType(row, col);
            if (t == typeof(bool) || cell?.Data is bool)
                return cell?.Data is bool b && b ? CheckEnum.Checked : CheckEnum.Unchecked;
            return CheckEnum.None;
        }
        public void SetCellCheck(int row, int col, CheckEnum check)
        {
            var t = GetDataType(row, col);
            var cell = CellAt(row, col, true);
            if ((t == typeof(bool) || cell.Data is bool) && (check == CheckEnum.Checked || check == CheckEnum.Unchecked))
                SetData(row, col, check == CheckEnum.Checked);
            else { cell.Check = check; InvalidateCell(row, col); }
        }
        public bool IsCellCheckBox(int row, int col) => GetCellCheck(row, col) != CheckEnum.None;
        public bool IsCellFixed(int row, int col) => row < Rows.Fixed || col < Cols.Fixed;
        public bool IsCellFrozen(int row, int col) => !IsCellFixed(row, col) && (row < Rows.Fixed + Rows.Frozen || col < Cols.Fixed + Cols.Frozen);
        public bool IsCellSelected(int row, int col) => IsSelectedCell(row, col);
        public bool IsCellCursor(int row, int col) => row == _row && col == _col;
        public bool IsCellHighlighted(int row, int col) => IsSelectedCell(row, col);

        public CellRange GetCellRange(int row, int col) => new CellRange(this, row, col, row, col);
        public CellRange GetCellRange(int row1, int col1, int row2, int col2) => new CellRange(this, row1, col1, row2, col2);
        public CellRange GetCellRange(int row, int col, bool expandMerged) => expandMerged ? GetMergedRange(row, col) : GetCellRange(row, col);

        /// <summary>Text shown for a cell: data map, format string, or the value's text.</summary>
        public string GetDataDisplay(int row, int col)
        {
            var v = GetData(row, col);
            if (v == null) return "";
            var st = GetCellStyleDisplay(row, col);
            var map = st.DataMap;
            if (map != null && map.Contains(v)) return map[v]?.ToString() ?? "";
            var fmt = st.Format;
            if (!string.IsNullOrEmpty(fmt) && v is IFormattable f)
            {
                try { return f.ToString(fmt, CultureInfo.CurrentCulture); } catch (FormatException) { }
            }
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        public void Clear() => Clear(ClearFlags.All);
        public void Clear(ClearFlags flags) => Clear(flags, GetCellRange(0, 0, Rows.Count - 1, Cols.Count - 1));
        public void Clear(ClearFlags flags, int r1, int c1, int r2, int c2) => Clear(flags, GetCellRange(r1, c1, r2, c2));
        public void Clear(ClearFlags flags, CellRange rg)
        {
            if (Rows.Count == 0 || Cols.Count == 0) return;
            for (int r = Math.Max(0, rg.TopRow); r <= Math.Min(rg.BottomRow, Rows.Count - 1); r++)
                for (int c = Math.Max(0, rg.LeftCol); c <= Math.Min(rg.RightCol, Cols.Count - 1); c++)
                {
                    var cell = Rows[r].GetCell(Cols[c], false);
                    if (cell == null) continue;
                    if ((flags & ClearFlags.Content) != 0) { cell.Data = null; cell.Image = null; cell.Check = CheckEnum.None; }
                    if ((flags & ClearFlags.Style) != 0) cell.Style = null;
                    if ((flags & ClearFlags.UserData) != 0) cell.UserData = null;
                }
            Invalidate();
        }

        /// <summary>Adds a row whose cells come from the text split at tabs.</summary>
        public Row AddItem(string item) => AddItem(item, Rows.Count);
        public Row AddItem(string item, int index)
        {
            var row = Rows.Insert(index);
            var parts = (item ?? "").Split('\t');
            for (int c = 0; c < parts.Length && c + Cols.Fixed < Cols.Count; c++) SetData(row.Index, c + Cols.Fixed, parts[c]);
            return row;
        }
        public Row AddItem(object[] items)
        {
            var row = Rows.Add();
            for (int c = 0; c < items.Length && c + Cols.Fixed < Cols.Count; c++) SetData(row.Index, c + Cols.Fixed, items[c]);
            return row;
        }
        public void RemoveItem() => Rows.Remove(Rows.Count - 1);
        public void RemoveItem(int index) => Rows.Remove(index);

        // ---------------------------------------------------------------- merging
        public CellRange GetMergedRange(int row, int col) => GetMergedRange(row, col, true);
        public CellRange GetMergedRange(int row, int col, bool clip)
        {
            var single = GetCellRange(row, col);
            if (row < 0 || col < 0 || row >= Rows.Count || col >= Cols.Count) return single;
            bool isFixed = IsCellFixed(row, col);
            var mode = isFixed ? AllowMergingFixed : AllowMerging;
            switch (mode)
            {
                case AllowMergingEnum.None: return single;
                case AllowMergingEnum.Custom:
                    foreach (var rg in MergedRanges.List)
                        if (rg.Contains(row, col))
                        {
                            var m = rg; m._grid = this;
                            m.r2 = Math.Min(m.r2, Rows.Count - 1); m.c2 = Math.Min(m.c2, Cols.Count - 1);
                            return m;
                        }
                    return single;
                case AllowMergingEnum.Fixed:
                case AllowMergingEnum.FixedOnly:
                    return isFixed ? ContentMerge(row, col) : single;
                case AllowMergingEnum.Nodes:
                    if (!Rows[row]._isNode) return single;
                    int c1 = col, c2 = col;
                    while (c1 > 0 && GetData(row, c1) == null) c1--;   // an empty cell belongs to the caption on its left
                    if (GetData(row, c1) == null) return single;
                    while (c2 + 1 < Cols.Count && GetData(row, c2 + 1) == null) c2++;
                    return GetCellRange(row, c1, row, c2);
                default:
                    return ContentMerge(row, col);
            }
        }
        CellRange ContentMerge(int row, int col)
        {
            string t = GetDataDisplay(row, col);
            int r1 = row, r2 = row, c1 = col, c2 = col;
            if (t.Length > 0)
            {
                if (Rows[row].AllowMerging)
                {
                    while (c1 - 1 >= 0 && IsCellFixed(row, c1 - 1) == IsCellFixed(row, col) && GetDataDisplay(row, c1 - 1) == t) c1--;
                    while (c2 + 1 < Cols.Count && IsCellFixed(row, c2 + 1) == IsCellFixed(row, col) && GetDataDisplay(row, c2 + 1) == t) c2++;
                }
                if (Cols[col].AllowMerging && c1 == c2)
                {
                    while (r1 - 1 >= 0 && IsCellFixed(r1 - 1, col) == IsCellFixed(row, col) && GetDataDisplay(r1 - 1, col) == t) r1--;
                    while (r2 + 1 < Rows.Count && IsCellFixed(r2 + 1, col) == IsCellFixed(row, col) && GetDataDisplay(r2 + 1, col) == t) r2++;
                }
            }
            return GetCellRange(r1, c1, r2, c2);
        }

        // ---------------------------------------------------------------- styles for display
        public CellStyle GetCellStyleDisplay(int row, int col) => GetCellStyleDisplay(row, col, false);
        internal CellStyle GetCellStyleDisplay(int row, int col, bool withSelection)
        {
            var r = Rows[row]; var c = Cols[col];
            bool isFixed = IsCellFixed(row, col);
            CellStyle baseStyle = isFixed ? Styles.Fixed : IsCellFrozen(row, col) ? Styles.Frozen :
                ((row - Rows.Fixed) % 2 == 1 && Styles.Alternate.Own.Count > 0 ? Styles.Alternate : Styles.Normal);
            CellStyle hl = null;
            if (withSelection && !isFixed && IsHighlighted(row, col)) hl = Styles.Highlight;
            var cellStyle = r.GetCell(c, false)?.Style;
            if (isFixed)
                return CellStyle.Compose(baseStyle, hl, cellStyle, r.StyleFixed, c.StyleFixed);
            return CellStyle.Compose(baseStyle, hl, cellStyle, r.Style, c.Style);
        }

        // ---------------------------------------------------------------- layout
        internal void LayoutChanged() { _layoutDirty = true; if (_redraw && IsHandleCreated) { UpdateScrollBars(); Invalidate(); } }
        internal void RowsColsChanged(bool rows)
        {
            if (rows) { if (_row >= Rows.Count) _row = Rows.Count > Rows.Fixed ? Rows.Count - 1 : -1; if (_rowSel >= Rows.Count) _rowSel = _row; }
            else { if (_col >= Cols.Count) _col = Cols.Count - 1; if (_colSel >= Cols.Count) _colSel = _col; }
            if (_row < 0 && Rows.Count > Rows.Fixed && Cols.Count > Cols.Fixed && rows) _row = _rowSel = Rows.Fixed;   // the cursor never stands on a fixed row: with scrollable rows it goes to the first
            if (IsEditing && (_editRow >= Rows.Count || _editCol >= Cols.Count)) CancelEditing();
            LayoutChanged();
        }

        void EnsureLayout()
        {
            if (!_layoutDirty && _rowPos != null && _rowPos.Length == Rows.Count + 1 && _colPos.Length == Cols.Count + 1) return;
            _layoutDirty = false;
            // rows hidden under collapsed nodes
            int collapsedLevel = int.MaxValue;
            foreach (Row r in Rows.Items)
            {
                if (r._isNode)
                {
                    if (r._level <= collapsedLevel) collapsedLevel = int.MaxValue;
                    r._hiddenByNode = collapsedLevel != int.MaxValue;
                    if (r._collapsed && !r._hiddenByNode) collapsedLevel = r._level;
                }
                else r._hiddenByNode = collapsedLevel != int.MaxValue;
            }
            _rowPos = new int[Rows.Count + 1];
            for (int i = 0; i < Rows.Count; i++) _rowPos[i + 1] = _rowPos[i] + (Rows[i].IsVisible ? Rows[i].HeightDisplay : 0);
            _colPos = new int[Cols.Count + 1];
            for (int i = 0; i < Cols.Count; i++) _colPos[i + 1] = _colPos[i] + (Cols[i].IsVisible ? Cols[i].WidthDisplay : 0);
            int fr = FirstScrollRow, fc = FirstScrollCol;
            if (_topRow < fr) _topRow = fr;
            if (_leftCol < fc) _leftCol = fc;
            if (_topRow > Math.Max(fr, Rows.Count - 1)) _topRow = Math.Max(fr, Rows.Count - 1);
            if (_leftCol > Math.Max(fc, Cols.Count - 1)) _leftCol = Math.Max(fc, Cols.Count - 1);
        }
        int FirstScrollRow => Math.Min(Rows.Count, Rows.Fixed + Rows.Frozen);
        int FirstScrollCol => Math.Min(Cols.Count, Cols.Fixed + Cols.Frozen);
        int HeaderHeight { get { EnsureLayout(); return _rowPos[FirstScrollRow]; } }
        int HeaderWidth { get { EnsureLayout(); return _colPos[FirstScrollCol]; } }
        int BorderWidth => _border == BaseBorder.None ? 0 : _border == BaseBorder.FixedSingle ? 1 : 2;
        Rectangle DataArea
        {
            get
            {
                int b = BorderWidth;
                return new Rectangle(b, b, Math.Max(0, ClientSize.Width - 2 * b - (_vs.Visible ? _vs.Width : 0)),
                                     Math.Max(0, ClientSize.Height - 2 * b - (_hs.Visible ? _hs.Height : 0)));
            }
        }

        /// <summary>Grid coordinates (before scrolling) of a row/column start.</summary>
        internal int RowTop(int r) { EnsureLayout(); return _rowPos[Math.Max(0, Math.Min(r, Rows.Count))]; }
        internal int ColLeft(int c) { EnsureLayout(); return _colPos[Math.Max(0, Math.Min(c, Cols.Count))]; }
        int RowY(int r)
        {
            EnsureLayout();
            int y = _rowPos[r];
            if (r >= FirstScrollRow) y = HeaderHeight + y - _rowPos[Math.Min(_topRow, Rows.Count)];
            return DataArea.Top + y;
        }
        int ColX(int c)
        {
            EnsureLayout();
            int x = _colPos[c];
            if (c >= FirstScrollCol) x = HeaderWidth + x - _colPos[Math.Min(_leftCol, Cols.Count)];
            return DataArea.Left + x;
        }
        int ColWidthShown(int c)
        {
            int w = Cols[c].IsVisible ? Cols[c].WidthDisplay : 0;
            if (ExtendLastCol && c == LastVisibleCol())
            {
                int right = ColX(c) + w;
                if (right < DataArea.Right) w += DataArea.Right - right;
            }
            return w;
        }
        int LastVisibleCol() { for (int c = Cols.Count - 1; c >= 0; c--) if (Cols[c].IsVisible) return c; return -1; }

        public Rectangle GetCellRect(int row, int col) => GetCellRect(row, col, true);
        public Rectangle GetCellRect(int row, int col, bool show)
        {
            if (show) ShowCell(row, col);
            return new Rectangle(ColX(col), RowY(row), ColWidthShown(col), Rows[row].IsVisible ? Rows[row].HeightDisplay : 0);
        }
        Rectangle RangeRect(CellRange rg)
        {
            int x = ColX(rg.LeftCol), y = RowY(rg.TopRow);
            int w = 0, h = 0;
            for (int c = rg.LeftCol; c <= rg.RightCol; c++) w += ColWidthShown(c);
            for (int r = rg.TopRow; r <= rg.BottomRow; r++) h += Rows[r].IsVisible ? Rows[r].HeightDisplay : 0;
            return new Rectangle(x, y, w, h);
        }

        void UpdateScrollBars()
        {
            if (!_redraw) return;
            EnsureLayout();
            int b = BorderWidth;
            int totalH = _rowPos[Rows.Count] - _rowPos[FirstScrollRow], totalW = _colPos[Cols.Count] - _colPos[FirstScrollCol];
            int availH = ClientSize.Height - 2 * b - HeaderHeight, availW = ClientSize.Width - 2 * b - HeaderWidth;
            bool always = (ScrollOptions & ScrollFlags.AlwaysVisible) != 0;
            bool needV = always || totalH > availH, needH = always || totalW > availW;
            if (needV && !needH) needH = totalW > availW - _vs.Width;
            if (needH && !needV) needV = totalH > availH - _hs.Height;
            needV &= (_scrollBars & ScrollBars.Vertical) != 0;
            needH &= (_scrollBars & ScrollBars.Horizontal) != 0;
            _vs.Visible = needV; _hs.Visible = needH;
            int fr = FirstScrollRow, fc = FirstScrollCol;
            _vs.Minimum = fr; _vs.Maximum = Math.Max(fr, Rows.Count - 1);
            _vs.LargeChange = Math.Max(1, CountFitting(true)); _vs.SmallChange = 1;
            _hs.Minimum = fc; _hs.Maximum = Math.Max(fc, Cols.Count - 1);
            _hs.LargeChange = Math.Max(1, CountFitting(false)); _hs.SmallChange = 1;
            if (!needV) _topRow = fr;
            if (!needH) _leftCol = fc;
            _vs.Value = Math.Max(_vs.Minimum, Math.Min(_topRow, _vs.Maximum));
            _hs.Value = Math.Max(_hs.Minimum, Math.Min(_leftCol, _hs.Maximum));
        }
        int CountFitting(bool rows)
        {
            int avail = rows ? DataArea.Height - HeaderHeight : DataArea.Width - HeaderWidth, n = 0;
            for (int i = rows ? _topRow : _leftCol; i < (rows ? Rows.Count : Cols.Count) && avail > 0; i++)
            {
                int s = rows ? (Rows[i].IsVisible ? Rows[i].HeightDisplay : 0) : (Cols[i].IsVisible ? Cols[i].WidthDisplay : 0);
                avail -= s; if (avail >= 0) n++;
            }
            return n;
        }

        protected override void OnResize(EventArgs e) { base.OnResize(e); LayoutChanged(); }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); Styles.Normal.Own["Font"] = Font; LayoutChanged(); }
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); LayoutChanged(); }

        // ---------------------------------------------------------------- scrolling
        public int TopRow
        {
            get { EnsureLayout(); return _topRow; }
            set { ScrollTo(value, LeftCol, false); }
        }
        public int LeftCol
        {
            get { EnsureLayout(); return _leftCol; }
            set { ScrollTo(TopRow, value, false); }
        }
        public int BottomRow
        {
            get
            {
                EnsureLayout();
                int bottom = DataArea.Bottom, last = _topRow;
                for (int r = _topRow; r < Rows.Count; r++) { if (RowY(r) >= bottom) break; last = r; }
                return last;
            }
        }
        public int RightCol
        {
            get
            {
                EnsureLayout();
                int right = DataArea.Right, last = _leftCol;
                for (int c = _leftCol; c < Cols.Count; c++) { if (ColX(c) >= right) break; last = c; }
                return last;
            }
        }
        public Point ScrollPosition
        {
            get => new Point(-(ColLeft(LeftCol) - ColLeft(FirstScrollCol)), -(RowTop(TopRow) - RowTop(FirstScrollRow)));
            set
            {
                int r = FirstScrollRow, c = FirstScrollCol;
                while (r < Rows.Count - 1 && RowTop(r) - RowTop(FirstScrollRow) < -value.Y) r++;
                while (c < Cols.Count - 1 && ColLeft(c) - ColLeft(FirstScrollCol) < -value.X) c++;
                ScrollTo(r, c, false);
            }
        }

        void ScrollTo(int top, int left, bool user)
        {
            EnsureLayout();
            top = Math.Max(FirstScrollRow, Math.Min(top, Math.Max(FirstScrollRow, Rows.Count - 1)));
            left = Math.Max(FirstScrollCol, Math.Min(left, Math.Max(FirstScrollCol, Cols.Count - 1)));
            if (top == _topRow && left == _leftCol) return;
            var e = new RangeEventArgs(GetCellRange(_topRow, _leftCol), GetCellRange(top, left));
            OnBeforeScroll(e);
            if (e.Cancel) { UpdateScrollBars(); return; }
            _topRow = top; _leftCol = left;
            if (IsEditing) PositionEditor();
            UpdateScrollBars();
            Invalidate();
            OnAfterScroll(e);
        }

        public void ShowCell(int row, int col)
        {
            if (row < 0 || row >= Rows.Count) return;
            EnsureLayout();
            int top = _topRow, left = _leftCol;
            var area = DataArea;
            if (row >= FirstScrollRow)
            {
                if (row < top) top = row;
                else
                {
                    while (top < row && RowY(row) - _rowPos[top] + _rowPos[_topRow] + Rows[row].HeightDisplay > area.Bottom) top++;
                }
            }
            if (col >= FirstScrollCol && col < Cols.Count)
            {
                if (col < left) left = col;
                else
                {
                    while (left < col && ColX(col) - _colPos[left] + _colPos[_leftCol] + Cols[col].WidthDisplay > area.Right) left++;
                }
            }
            ScrollTo(top, left, false);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (_vs.Visible) ScrollTo(_topRow - Math.Sign(e.Delta) * 3, _leftCol, true);
        }

        // ---------------------------------------------------------------- selection
        public int Row { get => _row; set => Select(value, _col < 0 && value >= 0 ? Math.Min(Cols.Fixed, Cols.Count - 1) : _col, true); }
        public int Col { get => _col; set => Select(_row < 0 && value >= 0 ? Math.Min(Rows.Fixed, Rows.Count - 1) : _row, value, true); }
        public int RowSel { get => _rowSel; set => Select(_row, _col, value, _colSel, true); }
        public int ColSel { get => _colSel; set => Select(_row, _col, _rowSel, value, true); }
        public CellRange Selection
        {
            get
            {
                var rg = GetCellRange(_row, _col, _rowSel, _colSel);
                switch (SelectionMode)
                {
                    case SelectionModeEnum.Row: case SelectionModeEnum.RowRange: case SelectionModeEnum.ListBox:
                        rg.c1 = Cols.Fixed; rg.c2 = Cols.Count - 1; break;
                    case SelectionModeEnum.Column: case SelectionModeEnum.ColumnRange:
                        rg.r1 = Rows.Fixed; rg.r2 = Rows.Count - 1; break;
                }
                if (SelectionMode == SelectionModeEnum.Row || SelectionMode == SelectionModeEnum.Cell) { rg.r2 = rg.r1 = _row; if (SelectionMode == SelectionModeEnum.Cell) rg.c2 = rg.c1 = _col; }
                return rg;
            }
        }
        public void Select(int row, int col) => Select(row, col, row, col, true);
        public void Select(int row, int col, bool show) => Select(row, col, row, col, show);
        public void Select(int row, int col, int rowSel, int colSel) => Select(row, col, rowSel, colSel, true);
        public void Select(CellRange rg) => Select(rg.r1, rg.c1, rg.r2, rg.c2, true);
        public void Select(CellRange rg, bool show) => Select(rg.r1, rg.c1, rg.r2, rg.c2, show);
        public void Select(int row, int col, int rowSel, int colSel, bool show)
        {
            row = Math.Min(row, Rows.Count - 1); rowSel = Math.Min(rowSel, Rows.Count - 1);
            col = Math.Min(col, Cols.Count - 1); colSel = Math.Min(colSel, Cols.Count - 1);
            if (SelectionMode == SelectionModeEnum.Cell || SelectionMode == SelectionModeEnum.Row) { rowSel = row; if (SelectionMode == SelectionModeEnum.Cell) colSel = col; }
            if (row == _row && col == _col && rowSel == _rowSel && colSel == _colSel) { if (show) ShowCell(row, col); return; }
            bool cursorMoves = row != _row || col != _col;
            var oldRange = GetCellRange(_row, _col, _rowSel, _colSel);
            var newRange = GetCellRange(row, col, rowSel, colSel);
            var e = new RangeEventArgs(oldRange, newRange);
            if (cursorMoves) { OnBeforeRowColChange(e); if (e.Cancel) return; }
            var e2 = new RangeEventArgs(oldRange, newRange);
            OnBeforeSelChange(e2); if (e2.Cancel) return;
            if (IsEditing && !FinishEditing()) return;
            _row = row; _col = col; _rowSel = rowSel; _colSel = colSel;
            if (show && row >= 0 && col >= 0) ShowCell(row, col);
            Invalidate();
            if (cursorMoves) OnRowColChange(EventArgs.Empty);
            OnSelChange(EventArgs.Empty);
            if (cursorMoves) OnAfterRowColChange(new RangeEventArgs(oldRange, newRange));
            OnAfterSelChange(new RangeEventArgs(oldRange, newRange));
        }
        internal bool IsSelected(RowCol rc)
        {
            var s = Selection;
            return rc is Row ? s.ContainsRow(rc.Index) : s.ContainsCol(rc.Index);
        }
        bool IsSelectedCell(int row, int col) => _row >= 0 && _col >= 0 && Selection.Contains(row, col);
        bool IsHighlighted(int row, int col)
        {
            if (HighLight == HighLightEnum.Never) return false;
            if (HighLight == HighLightEnum.WithFocus && !ContainsFocus) return false;
            if (!IsSelectedCell(row, col)) return false;
            // the cursor cell itself keeps its colours in cell modes, like the original
            bool cellMode = SelectionMode == SelectionModeEnum.Default || SelectionMode == SelectionModeEnum.Cell || SelectionMode == SelectionModeEnum.CellRange;
            return !(cellMode && row == _row && col == _col);
        }

        public int MouseRow => _mouseRow;
        public int MouseCol => _mouseCol;
        public Column SortColumn { get { foreach (Column c in Cols.Items) if (c._sort != SortFlags.None) return c; return null; } }

        // ---------------------------------------------------------------- hit testing
        public HitTestInfo HitTest() { var p = PointToClient(Cursor.Position); return HitTest(p.X, p.Y); }
        public HitTestInfo HitTest(Point pt) => HitTest(pt.X, pt.Y);
        public HitTestInfo HitTest(int x, int y)
        {
            EnsureLayout();
            var pt = new Point(x, y);
            int row = RowAtY(y), col = ColAtX(x);
            if (row < 0 || col < 0) return new HitTestInfo(HitTestTypeEnum.None, row, col, pt);
            var type = HitTestTypeEnum.Cell;
            if (row < Rows.Fixed && col < Cols.Fixed) type = HitTestTypeEnum.TopLeft;
            else if (row < Rows.Fixed) type = HitTestTypeEnum.ColumnHeader;
            else if (col < Cols.Fixed) type = HitTestTypeEnum.RowHeader;
            if (row < Rows.Fixed && Math.Abs(x - (ColX(col) + ColWidthShown(col))) <= 3) type = HitTestTypeEnum.ColumnResize;
            else if (row < Rows.Fixed && col > 0 && Math.Abs(x - ColX(col)) <= 3) { col = PrevVisibleCol(col); type = HitTestTypeEnum.ColumnResize; }
            else if (type == HitTestTypeEnum.Cell)
            {
                var mr = GetMergedRange(row, col);
                var rc = RangeRect(mr);
                if (IsCellCheckBox(mr.TopRow, mr.LeftCol) && CheckRect(rc, mr.TopRow, mr.LeftCol).Contains(pt)) type = HitTestTypeEnum.Checkbox;
                else if (Rows[row]._isNode && col == Tree.Column && GlyphRect(rc, Rows[row]).Contains(pt)) type = HitTestTypeEnum.OutlineTree;
                else if (ButtonShown(row, col) && ButtonRect(rc).Contains(pt)) type = HitTestTypeEnum.EditButton;
            }
            return new HitTestInfo(type, row, col, pt);
        }
        int PrevVisibleCol(int c) { for (int i = c - 1; i >= 0; i--) if (Cols[i].IsVisible) return i; return c; }
        int RowAtY(int y)
        {
            for (int r = 0; r < FirstScrollRow; r++) if (Rows[r].IsVisible && y >= RowY(r) && y < RowY(r) + Rows[r].HeightDisplay) return r;
            if (y < DataArea.Top + HeaderHeight) return -1;
            for (int r = _topRow; r < Rows.Count; r++)
            {
                if (!Rows[r].IsVisible) continue;
                int ry = RowY(r); if (ry > DataArea.Bottom) break;
                if (y >= ry && y < ry + Rows[r].HeightDisplay) return r;
            }
            return -1;
        }
        int ColAtX(int x)
        {
            for (int c = 0; c < FirstScrollCol; c++) if (Cols[c].IsVisible && x >= ColX(c) && x < ColX(c) + ColWidthShown(c)) return c;
            if (x < DataArea.Left + HeaderWidth) return -1;
            for (int c = _leftCol; c < Cols.Count; c++)
            {
                if (!Cols[c].IsVisible) continue;
                int cx = ColX(c); if (cx > DataArea.Right) break;
                if (x >= cx && x < cx + ColWidthShown(c)) return c;
            }
            return -1;
        }

        // ---------------------------------------------------------------- painting
        public void Invalidate(CellRange rg) => Invalidate();
        public void Invalidate(int row, int col) => InvalidateCell(row, col);
        /// <summary>
        /// The single cell is not invalidated on its own in this stub: the whole control is
        /// repainted, and only when Redraw is on and the window handle exists.
        /// </summary>
        internal void InvalidateCell(int row, int col) { if (_redraw && IsHandleCreated) Invalidate(); }
        public override void Refresh() { LayoutChanged(); base.Refresh(); }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (!_redraw) return;
            EnsureLayout();
            var g = e.Graphics;
            var area = DataArea;
            using (var b = new SolidBrush(Styles.EmptyArea.BackColor)) g.FillRectangle(b, area);
            int fr = FirstScrollRow, fc = FirstScrollCol;
            var drawn = new HashSet<CellRange>();
            int hh = HeaderHeight, hw = HeaderWidth;
            // scrollable cells first, then frozen/fixed bands on top of them
            PaintBlock(g, drawn, Rectangle.Intersect(area, new Rectangle(area.Left + hw, area.Top + hh, area.Width, area.Height)), _topRow, Rows.Count, _leftCol, Cols.Count);
            PaintBlock(g, drawn, Rectangle.Intersect(area, new Rectangle(area.Left, area.Top + hh, hw, area.Height)), _topRow, Rows.Count, 0, fc);
            PaintBlock(g, drawn, Rectangle.Intersect(area, new Rectangle(area.Left + hw, area.Top, area.Width, hh)), 0, fr, _leftCol, Cols.Count);
            PaintBlock(g, drawn, Rectangle.Intersect(area, new Rectangle(area.Left, area.Top, hw, hh)), 0, fr, 0, fc);
            if (_vs.Visible && _hs.Visible)
                g.FillRectangle(SystemBrushes.Control, _vs.Left, _hs.Top, _vs.Width, _hs.Height);
            if (_border != BaseBorder.None)
                ControlPaint.DrawBorder3D(g, ClientRectangle, _border == BaseBorder.FixedSingle ? Border3DStyle.Flat : Border3DStyle.Sunken);
            base.OnPaint(e);
        }

        void PaintBlock(Graphics g, HashSet<CellRange> drawn, Rectangle clip, int r0, int r1, int c0, int c1)
        {
            if (clip.Width <= 0 || clip.Height <= 0) return;
            var saved = g.Clip;
            g.SetClip(clip);
            for (int r = r0; r < r1; r++)
            {
                if (!Rows[r].IsVisible) continue;
                int y = RowY(r);
                if (y > clip.Bottom) break;
                if (y + Rows[r].HeightDisplay < clip.Top) continue;
                for (int c = c0; c < c1; c++)
                {
                    if (!Cols[c].IsVisible) continue;
                    int x = ColX(c);
                    if (x > clip.Right) break;
                    var mr = GetMergedRange(r, c);
                    Rectangle rc;
                    if (!mr.IsSingleCell)
                    {
                        var key = mr; key._grid = null;
                        if (!drawn.Add(key)) continue;
                        rc = RangeRect(mr);
                        DrawCell(g, mr.TopRow, mr.LeftCol, rc);
                    }
                    else
                    {
                        rc = new Rectangle(x, y, ColWidthShown(c), Rows[r].HeightDisplay);
                        if (rc.Right < clip.Left) continue;
                        DrawCell(g, r, c, rc);
                    }
                }
            }
            g.Clip = saved;
        }

        protected virtual void DrawCell(Graphics g, int row, int col, Rectangle rc)
        {
            var st = GetCellStyleDisplay(row, col, true);
            using (var b = new SolidBrush(st.BackColor)) g.FillRectangle(b, rc);
            var bg = st.BackgroundImage;
            if (bg != null) g.DrawImage(bg, rc);
            // borders on the right and bottom edges
            var border = st.Border;
            if (border.Style != BorderStyleEnum.None && border.Width > 0)
            {
                using (var p = new Pen(border.Color, border.Width))
                {
                    if (border.Style == BorderStyleEnum.Dotted) p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot;
                    if (border.Direction != BorderDirEnum.Horizontal) g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1);
                    if (border.Direction != BorderDirEnum.Vertical) g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1);
                }
            }
            var m = st.Margins;
            var content = new Rectangle(rc.Left + m.Left, rc.Top + m.Top, rc.Width - m.Horizontal - 1, rc.Height - m.Vertical - 1);
            var rowObj = Rows[row];
            if (col == Tree.Column && Tree.Column >= 0)
            {
                int indent = NodeLevelOf(rowObj) * Tree.Indent;
                if (rowObj._isNode && (Tree.Style & TreeStyleFlags.Symbols) != 0)
                {
                    var gr = GlyphRect(rc, rowObj);
                    g.FillRectangle(Brushes.White, gr);
                    g.DrawRectangle(Pens.Gray, gr);
                    int cy = gr.Top + gr.Height / 2, cx = gr.Left + gr.Width / 2;
                    g.DrawLine(Pens.Black, gr.Left + 2, cy, gr.Right - 2, cy);
                    if (rowObj._collapsed) g.DrawLine(Pens.Black, cx, gr.Top + 2, cx, gr.Bottom - 2);
                }
                int shift = indent + Tree.Indent;
                content = new Rectangle(content.Left + shift, content.Top, content.Width - shift, content.Height);
            }
            if (ButtonShown(row, col))
            {
                var br = ButtonRect(rc);
                bool ellipsis = (st.ComboList ?? "").StartsWith("...");
                ControlPaint.DrawButton(g, br, ButtonState.Normal);
                if (ellipsis) TextRenderer.DrawText(g, "...", Font, br, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                else ControlPaint.DrawComboButton(g, br, ButtonState.Flat);
                content.Width -= br.Width;
            }
            var check = GetCellCheck(row, col);
            if (check != CheckEnum.None)
            {
                var cr = CheckRect(rc, row, col);
                var state = check == CheckEnum.Checked || check == CheckEnum.TSChecked ? ButtonState.Checked :
                            check == CheckEnum.Grayed || check == CheckEnum.TSGrayed ? ButtonState.Checked | ButtonState.Inactive : ButtonState.Normal;
                ControlPaint.DrawCheckBox(g, cr, state | ButtonState.Flat);
                if (GetData(row, col) is bool) return;
                content = new Rectangle(cr.Right + 2, content.Top, Math.Max(0, content.Right - cr.Right - 2), content.Height);
            }
            var img = GetCellImage(row, col);
            if (img == null && Cols[col].ImageMap != null) { var d = GetData(row, col); if (d != null && Cols[col].ImageMap.Contains(d)) img = Cols[col].ImageMap[d] as Image; }
            if (img == null) img = GetData(row, col) as Image;
            if (img != null)
            {
                var ir = ImageRect(content, img.Size, st.ImageAlign);
                g.DrawImage(img, ir);
                if (GetData(row, col) is Image || st.ImageAlign == ImageAlignEnum.Scale || st.ImageAlign == ImageAlignEnum.Stretch) return;
            }
            string text = GetDataDisplay(row, col);
            if (row < Rows.Fixed && Cols[col]._sort != SortFlags.None && ShowSortPosition != ShowSortPositionEnum.None && (Rows.GlyphRow < 0 ? row == Rows.Fixed - 1 : row == Rows.GlyphRow))
            {
                var sr = new Rectangle(rc.Right - 12, rc.Top + rc.Height / 2 - 3, 8, 6);
                var pts = (Cols[col]._sort & SortFlags.Descending) != 0
                    ? new[] { new Point(sr.Left, sr.Top), new Point(sr.Right, sr.Top), new Point(sr.Left + 4, sr.Bottom) }
                    : new[] { new Point(sr.Left, sr.Bottom), new Point(sr.Right, sr.Bottom), new Point(sr.Left + 4, sr.Top) };
                g.FillPolygon(Brushes.Gray, pts);
                content.Width -= 12;
            }
            if (text.Length == 0 || content.Width <= 0) return;
            DrawText(g, text, st, content, GetData(row, col));
            if (row == _row && col == _col && FocusRect != FocusRectEnum.None && Focused && !IsEditing && !IsCellFixed(row, col))
                ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(rc, -1, -1));
        }

        internal static void DrawText(Graphics g, string text, CellStyle st, Rectangle rc, object value)
        {
            var align = st.TextAlign;
            if (align >= TextAlignEnum.GeneralTop)
            {
                bool num = value != null && (value is decimal || value is double || value is float || value is int || value is long || value is short || value is DateTime);
                int v = align - TextAlignEnum.GeneralTop;
                align = (TextAlignEnum)((num ? 6 : 0) + v);
            }
            using (var sf = new StringFormat())
            {
                int h = (int)align / 3, v = (int)align % 3;
                sf.Alignment = h == 0 ? StringAlignment.Near : h == 1 ? StringAlignment.Center : StringAlignment.Far;
                sf.LineAlignment = v == 0 ? StringAlignment.Near : v == 1 ? StringAlignment.Center : StringAlignment.Far;
                sf.Trimming = st.Trimming;
                if (!st.WordWrap) sf.FormatFlags |= StringFormatFlags.NoWrap;
                using (var b = new SolidBrush(st.ForeColor)) g.DrawString(text, st.Font, b, rc, sf);
            }
        }

        static Rectangle ImageRect(Rectangle rc, Size sz, ImageAlignEnum a)
        {
            if (a == ImageAlignEnum.Stretch || a == ImageAlignEnum.TileStretch || a == ImageAlignEnum.Tile) return rc;
            if (a == ImageAlignEnum.Scale)
            {
                double k = Math.Min(rc.Width / (double)Math.Max(1, sz.Width), rc.Height / (double)Math.Max(1, sz.Height));
                var s2 = new Size((int)(sz.Width * k), (int)(sz.Height * k));
                return new Rectangle(rc.Left + (rc.Width - s2.Width) / 2, rc.Top + (rc.Height - s2.Height) / 2, s2.Width, s2.Height);
            }
            int h = (int)a / 3, v = (int)a % 3;
            int x = h == 0 ? rc.Left : h == 1 ? rc.Left + (rc.Width - sz.Width) / 2 : rc.Right - sz.Width;
            int y = v == 0 ? rc.Top : v == 1 ? rc.Top + (rc.Height - sz.Height) / 2 : rc.Bottom - sz.Height;
            return new Rectangle(x, y, sz.Width, sz.Height);
        }

        Rectangle CheckRect(Rectangle rc, int row, int col)
        {
            const int s = 13;
            bool alone = GetData(row, col) is bool || (GetData(row, col) == null && GetDataType(row, col) == typeof(bool));
            int x = alone ? rc.Left + (rc.Width - s) / 2 : rc.Left + 3;
            if (col == Tree.Column && Tree.Column >= 0 && !alone) x += (NodeLevelOf(Rows[row]) + (Rows[row]._isNode ? 1 : 0)) * Tree.Indent;   // a data row has no glyph of its own: its box lines up with its node's caption
            return new Rectangle(x, rc.Top + (rc.Height - s) / 2, s, s);
        }
        Rectangle GlyphRect(Rectangle rc, Row r)
        {
            int x = rc.Left + 2 + NodeLevelOf(r) * Tree.Indent;
            return new Rectangle(x, rc.Top + (rc.Height - 9) / 2, 9, 9);
        }
        static Rectangle ButtonRect(Rectangle rc) => new Rectangle(rc.Right - 17, rc.Top + 1, 16, Math.Max(0, rc.Height - 3));
        internal int NodeLevelOf(Row r)
        {
            if (r._isNode) return Math.Max(0, r._level);
            for (int i = r.Index - 1; i >= Rows.Fixed; i--) if (Rows[i]._isNode) return Math.Max(0, Rows[i]._level) + 1;
            return 0;
        }
        bool ButtonShown(int row, int col)
        {
            if (IsCellFixed(row, col) || ShowButtons == ShowButtonsEnum.Never || Cols[col].ShowButtons == ShowButtonsEnum.Never) return false;
            var st = CellAt(row, col, false)?.Style;
            string list = st?.ComboList ?? Rows[row].ComboList ?? Cols[col].ComboList;
            var map = st?.DataMap ?? Rows[row].DataMap ?? Cols[col].DataMap;
            if (string.IsNullOrEmpty(list) && map == null) return false;
            switch (ShowButtons)
            {
                case ShowButtonsEnum.Always: return true;
                case ShowButtonsEnum.WithFocus: return row == _row && col == _col && ContainsFocus && !IsEditing;
                default: return false;
            }
        }

        // ---------------------------------------------------------------- mouse
        protected override void OnMouseDown(MouseEventArgs e)
        {
            var bm = new BeforeMouseDownEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta);
            OnBeforeMouseDown(bm);
            if (bm.Cancel) return;
            if (!ContainsFocus) Focus();
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left) return;
            var ht = HitTest(e.X, e.Y);
            if (ht.Row < 0 || ht.Column < 0) return;
            if (ht.Type == HitTestTypeEnum.ColumnResize && (AllowResizing == AllowResizingEnum.Columns || AllowResizing == AllowResizingEnum.Both || AllowResizing == AllowResizingEnum.ColumnsUniform || AllowResizing == AllowResizingEnum.BothUniform) && Cols[ht.Column].AllowResizing)
            {
                var args = new RowColEventArgs(-1, ht.Column);
                OnBeforeResizeColumn(args);
                if (!args.Cancel) { _resizeCol = ht.Column; _resizeStartX = e.X; _resizeStartW = Cols[ht.Column].WidthDisplay; Capture = true; }
                return;
            }
            if (ht.Type == HitTestTypeEnum.ColumnHeader || ht.Type == HitTestTypeEnum.TopLeft) { _downHeaderCol = ht.Column; return; }
            if (ht.Type == HitTestTypeEnum.RowHeader)
            {
                Select(ht.Row, Math.Min(Cols.Fixed, Cols.Count - 1) < Cols.Count ? Math.Max(_col, Cols.Fixed) : _col, true);
                return;
            }
            if (ht.Type == HitTestTypeEnum.OutlineTree) { var n = Rows[ht.Row].Node; n.Collapsed = !n.Collapsed; return; }
            bool extend = (ModifierKeys & Keys.Shift) != 0 && SelectionMode != SelectionModeEnum.Cell && SelectionMode != SelectionModeEnum.Row;
            var mr = GetMergedRange(ht.Row, ht.Column);
            if (extend) Select(_row, _col, ht.Row, ht.Column, true);
            else Select(mr.TopRow, mr.LeftCol, true);
            if (_row != mr.TopRow || _col != mr.LeftCol) return;   // cancelled by the caller
            _selecting = true;
            if (ht.Type == HitTestTypeEnum.Checkbox) ToggleCheck(_row, _col);
            else if (ht.Type == HitTestTypeEnum.EditButton)
            {
                var st = GetCellStyleDisplay(_row, _col);
                if ((st.ComboList ?? "").StartsWith("...")) OnCellButtonClick(new RowColEventArgs(_row, _col));
                else if (StartEditing(_row, _col)) DropDownEditor();
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (_resizeCol >= 0)
            {
                Cols[_resizeCol].Width = Math.Max(1, _resizeStartW + e.X - _resizeStartX);
                Update();
                return;
            }
            var ht = HitTest(e.X, e.Y);
            Cursor = ht.Type == HitTestTypeEnum.ColumnResize && AllowResizing != AllowResizingEnum.None ? Cursors.VSplit : Cursors.Default;
            if (ht.Row != _mouseRow || ht.Column != _mouseCol)
            {
                if (_mouseRow >= 0 && _mouseCol >= 0 && _mouseRow < Rows.Count && _mouseCol < Cols.Count) OnMouseLeaveCell(new RowColEventArgs(_mouseRow, _mouseCol));
                _mouseRow = ht.Row; _mouseCol = ht.Column;
                if (_mouseRow >= 0 && _mouseCol >= 0) OnMouseEnterCell(new RowColEventArgs(_mouseRow, _mouseCol));
            }
            if (_selecting && e.Button == MouseButtons.Left && ht.Row >= Rows.Fixed && ht.Column >= Cols.Fixed &&
                SelectionMode != SelectionModeEnum.Cell && SelectionMode != SelectionModeEnum.Row)
                Select(_row, _col, ht.Row, ht.Column, false);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (_mouseRow >= 0 && _mouseCol >= 0 && _mouseRow < Rows.Count && _mouseCol < Cols.Count) OnMouseLeaveCell(new RowColEventArgs(_mouseRow, _mouseCol));
            _mouseRow = _mouseCol = -1;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            _selecting = false;
            if (_resizeCol >= 0)
            {
                int c = _resizeCol; _resizeCol = -1; Capture = false;
                OnAfterResizeColumn(new RowColEventArgs(-1, c));
                return;
            }
            if (_downHeaderCol >= 0)
            {
                var ht = HitTest(e.X, e.Y);
                int c = _downHeaderCol; _downHeaderCol = -1;
                if (ht.Column == c && AllowSorting != AllowSortingEnum.None && c >= Cols.Fixed && Cols[c].AllowSorting)
                {
                    var order = (Cols[c]._sort & SortFlags.Ascending) != 0 ? SortFlags.Descending : SortFlags.Ascending;
                    var se = new SortColEventArgs(c, order);
                    OnBeforeSort(se);
                    if (!se.Cancel && !se.Handled) Sort(se.Order, c);
                    OnAfterSort(se);
                }
            }
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            var bm = new BeforeMouseDownEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta);
            OnBeforeDoubleClick(bm);
            if (bm.Cancel) return;
            base.OnMouseDoubleClick(e);
            var ht = HitTest(e.X, e.Y);
            if (ht.Type == HitTestTypeEnum.ColumnResize) { AutoSizeCol(ht.Column); return; }
            if (ht.Type == HitTestTypeEnum.Cell && ht.Row == _row && !IsCellCheckBox(_row, _col))
            {
                if ((EditOptions & EditFlags.CycleOnDoubleClick) != 0 && CycleComboValue(_row, _col)) return;
                StartEditing(_row, _col);
            }
        }
        protected override void OnDoubleClick(EventArgs e) { base.OnDoubleClick(e); }

        // ---------------------------------------------------------------- keys
        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Home: case Keys.End: case Keys.PageUp: case Keys.PageDown: return true;
                case Keys.Enter: return KeyActionEnter != KeyActionEnum.None;
                case Keys.Tab: return KeyActionTab != KeyActionEnum.None;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || Rows.Count == 0 || Cols.Count == 0) return;
            bool shift = e.Shift && SelectionMode != SelectionModeEnum.Cell && SelectionMode != SelectionModeEnum.Row;
            int r = shift ? _rowSel : _row, c = shift ? _colSel : _col;
            switch (e.KeyCode)
            {
                case Keys.Up: r = NextRow(r, -1); break;
                case Keys.Down: r = NextRow(r, 1); break;
                case Keys.Left: c = NextCol(c, -1); break;
                case Keys.Right: c = NextCol(c, 1); break;
                case Keys.Home: c = NextCol(Cols.Fixed - 1, 1); if (e.Control) r = NextRow(Rows.Fixed - 1, 1); break;
                case Keys.End: c = NextCol(Cols.Count, -1); if (e.Control) r = NextRow(Rows.Count, -1); break;
                case Keys.PageDown: r = Math.Min(Rows.Count - 1, r + Math.Max(1, CountFitting(true))); break;
                case Keys.PageUp: r = Math.Max(Rows.Fixed, r - Math.Max(1, CountFitting(true))); break;
                case Keys.F2: if (_row >= 0 && _col >= 0) StartEditing(_row, _col); e.Handled = true; return;
                case Keys.Space:
                    if (_row >= 0 && _col >= 0 && IsCellCheckBox(_row, _col)) { ToggleCheck(_row, _col); e.Handled = true; }
                    return;
                case Keys.Enter: e.Handled = MoveByKeyAction(KeyActionEnter, e.Shift); return;
                case Keys.Tab: e.Handled = MoveByKeyAction(KeyActionTab, e.Shift); return;
                case Keys.C:
                    if (e.Control && AutoClipboard) { CopySelection(); e.Handled = true; }
                    return;
                default: return;
            }
            e.Handled = true;
            if (r < 0 || c < 0) return;
            if (shift) Select(_row, _col, r, c, true); else Select(r, c, true);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar) || e.KeyChar == ' ' && IsCellCheckBox(_row, _col)) return;
            if (_row < 0 || _col < 0) return;
            if (StartEditing(_row, _col, e.KeyChar)) e.Handled = true;
        }

        int NextRow(int r, int dir)
        {
            for (int i = r + dir; i >= Rows.Fixed && i < Rows.Count; i += dir) if (Rows[i].IsVisible) return i;
            return r;
        }
        int NextCol(int c, int dir)
        {
            for (int i = c + dir; i >= Cols.Fixed && i < Cols.Count; i += dir) if (Cols[i].IsVisible) return i;
            return c;
        }
        /// <summary>Moves the cursor for Enter/Tab; false when the key is left to the form.</summary>
        internal bool MoveByKeyAction(KeyActionEnum action, bool back)
        {
            int dir = back ? -1 : 1;
            switch (action)
            {
                case KeyActionEnum.None: return false;
                case KeyActionEnum.MoveDown: Select(NextRow(_row, dir), _col, true); return true;
                default:
                    int c = NextCol(_col, dir);
                    if (c != _col) { Select(_row, c, true); return true; }
                    int r = NextRow(_row, dir);
                    if (r != _row) { Select(r, back ? NextCol(Cols.Count, -1) : NextCol(Cols.Fixed - 1, 1), true); return true; }
                    if (action == KeyActionEnum.MoveAcrossOut || action == KeyActionEnum.CycleOut)
                    {
                        var f = FindForm(); f?.SelectNextControl(this, !back, true, true, true); return true;
                    }
                    if (action == KeyActionEnum.Cycle || action == KeyActionEnum.CycleEx)
                        Select(back ? NextRow(Rows.Count, -1) : NextRow(Rows.Fixed - 1, 1), back ? NextCol(Cols.Count, -1) : NextCol(Cols.Fixed - 1, 1), true);
                    return true;
            }
        }

        void CopySelection()
        {
            var s = Selection; var sb = new System.Text.StringBuilder();
            for (int r = s.TopRow; r <= s.BottomRow; r++)
            {
                for (int c = s.LeftCol; c <= s.RightCol; c++) { if (c > s.LeftCol) sb.Append('\t'); sb.Append(GetDataDisplay(r, c)); }
                sb.Append("\r\n");
            }
            try { Clipboard.SetText(sb.ToString()); } catch (Exception) { }
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
        protected override void OnLeave(EventArgs e) { if (IsEditing) FinishEditing(); base.OnLeave(e); }

        // ---------------------------------------------------------------- events
        public event RowColEventHandler CellChanged, AfterEdit, BeforeEdit, StartEdit, SetupEditor, CellChecked, CellButtonClick,
            MouseEnterCell, MouseLeaveCell, BeforeResizeColumn, AfterResizeColumn, AfterResizeRow, BeforeResizeRow, ComboDropDown, ComboCloseUp;
        public event ValidateEditEventHandler ValidateEdit;
        public event KeyEditEventHandler KeyDownEdit, KeyUpEdit;
        public event KeyPressEditEventHandler KeyPressEdit;
        public event EventHandler ChangeEdit, RowColChange, SelChange, LeaveEdit;
        public event RangeEventHandler BeforeRowColChange, AfterRowColChange, BeforeSelChange, AfterSelChange, BeforeScroll, AfterScroll;
        public event BeforeMouseDownEventHandler BeforeMouseDown, BeforeDoubleClick;
        public event SortColEventHandler BeforeSort, AfterSort;
        public event GridErrorEventHandler GridError;

        protected virtual void OnCellChanged(RowColEventArgs e) => CellChanged?.Invoke(this, e);
        protected virtual void OnAfterEdit(RowColEventArgs e) => AfterEdit?.Invoke(this, e);
        protected virtual void OnBeforeEdit(RowColEventArgs e) => BeforeEdit?.Invoke(this, e);
        protected virtual void OnStartEdit(RowColEventArgs e) => StartEdit?.Invoke(this, e);
        protected virtual void OnSetupEditor(RowColEventArgs e) => SetupEditor?.Invoke(this, e);
        protected virtual void OnCellChecked(RowColEventArgs e) => CellChecked?.Invoke(this, e);
        protected virtual void OnCellButtonClick(RowColEventArgs e) => CellButtonClick?.Invoke(this, e);
        protected virtual void OnMouseEnterCell(RowColEventArgs e) => MouseEnterCell?.Invoke(this, e);
        protected virtual void OnMouseLeaveCell(RowColEventArgs e) => MouseLeaveCell?.Invoke(this, e);
        protected virtual void OnBeforeResizeColumn(RowColEventArgs e) => BeforeResizeColumn?.Invoke(this, e);
        protected virtual void OnAfterResizeColumn(RowColEventArgs e) => AfterResizeColumn?.Invoke(this, e);
        protected virtual void OnValidateEdit(ValidateEditEventArgs e) => ValidateEdit?.Invoke(this, e);
        protected virtual void OnKeyDownEdit(KeyEditEventArgs e) => KeyDownEdit?.Invoke(this, e);
        protected virtual void OnKeyUpEdit(KeyEditEventArgs e) => KeyUpEdit?.Invoke(this, e);
        protected virtual void OnKeyPressEdit(KeyPressEditEventArgs e) => KeyPressEdit?.Invoke(this, e);
        protected virtual void OnChangeEdit(EventArgs e) => ChangeEdit?.Invoke(this, e);
        protected virtual void OnLeaveEdit(EventArgs e) => LeaveEdit?.Invoke(this, e);
        protected virtual void OnRowColChange(EventArgs e) => RowColChange?.Invoke(this, e);
        protected virtual void OnSelChange(EventArgs e) => SelChange?.Invoke(this, e);
        protected virtual void OnBeforeRowColChange(RangeEventArgs e) => BeforeRowColChange?.Invoke(this, e);
        protected virtual void OnAfterRowColChange(RangeEventArgs e) => AfterRowColChange?.Invoke(this, e);
        protected virtual void OnBeforeSelChange(RangeEventArgs e) => BeforeSelChange?.Invoke(this, e);
        protected virtual void OnAfterSelChange(RangeEventArgs e) => AfterSelChange?.Invoke(this, e);
        protected virtual void OnBeforeScroll(RangeEventArgs e) => BeforeScroll?.Invoke(this, e);
        protected virtual void OnAfterScroll(RangeEventArgs e) => AfterScroll?.Invoke(this, e);
        protected virtual void OnBeforeMouseDown(BeforeMouseDownEventArgs e) => BeforeMouseDown?.Invoke(this, e);
        protected virtual void OnBeforeDoubleClick(BeforeMouseDownEventArgs e) => BeforeDoubleClick?.Invoke(this, e);
        protected virtual void OnBeforeSort(SortColEventArgs e) => BeforeSort?.Invoke(this, e);
        protected virtual void OnAfterSort(SortColEventArgs e) => AfterSort?.Invoke(this, e);
        protected virtual void OnGridError(GridErrorEventArgs e) => GridError?.Invoke(this, e);
    }

    /// <summary>The grid control the designers create.</summary>
    public class C1FlexGrid : C1FlexGridBase
    {
    }
}
