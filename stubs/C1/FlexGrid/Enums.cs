// Stand-in for ComponentOne C1FlexGrid, written from the project's callers: enums, event args and delegates.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    /// <summary>
    /// Enums for grid options, and event-argument classes carrying a row and column with settable
    /// Cancel or Handled flags, each paired with a delegate type.
    /// </summary>
    public enum AllowMergingEnum { None, Free, RestrictRows, RestrictCols, RestrictAll, Fixed, Spill, Nodes, FixedOnly, Custom }
    public enum AllowSortingEnum { None, SingleColumn, MoveSelection, MultiColumn, IgnoreCase }
    public enum AllowDraggingEnum { None, Columns, Rows, Both }
    public enum AllowResizingEnum { None, Columns, Rows, Both, ColumnsUniform, RowsUniform, BothUniform }
    public enum BorderStyleEnum { None, Flat, Double, Raised, Inset, Groove, Fillet, Dotted }
    public enum BorderDirEnum { Both, Horizontal, Vertical }
    public enum CheckEnum { None, Checked, Unchecked, Grayed, TSChecked, TSUnchecked, TSGrayed }
    [Flags] public enum ClearFlags { Content = 1, Style = 2, UserData = 4, All = 7 }
    public enum ClipboardCopyModeEnum { None, DataOnly, DataAndColumnHeaders, DataAndRowHeaders, DataAndAllHeaders }
    [Flags]
    public enum EditFlags
    {
        None = 0, AutoSearch = 1, CycleOnDoubleClick = 2, MultiCheck = 4, UseMnemonic = 8,
        ExitOnLeftRightKeys = 16, DelayedCommit = 32, UseNumericEditor = 64, EditOnRequest = 128, All = 255, AllEditMask = 255
    }
    [Flags]
    public enum FileFlags { None = 0, IncludeFixedCells = 1, VisibleOnly = 2, SelectedRowsOnly = 4, AsDisplayed = 8, SaveMergedRanges = 16, NoFreezing = 32, OpenXml = 64, IncludeMergedRanges = 16 }
    public enum FocusRectEnum { None, Light, Heavy, Solid, Raised, Inset }
    public enum HighLightEnum { Never, Always, WithFocus }
    public enum ImageAlignEnum { LeftTop, LeftCenter, LeftBottom, CenterTop, CenterCenter, CenterBottom, RightTop, RightCenter, RightBottom, Scale, Stretch, Tile, Hide, TileStretch }
    public enum TextAlignEnum { LeftTop, LeftCenter, LeftBottom, CenterTop, CenterCenter, CenterBottom, RightTop, RightCenter, RightBottom, GeneralTop, GeneralCenter, GeneralBottom }
    public enum KeyActionEnum { None, MoveDown, MoveAcross, MoveAcrossOut, Cycle, CycleOut, CycleEx }
    [Flags] public enum ScrollFlags { None = 0, DelayedScroll = 1, ShowScrollTips = 2, ScrollByRowColumn = 4, AlwaysVisible = 8, KeepMergedRangesInView = 16 }
    public enum SelectionModeEnum { Default, Cell, CellRange, Row, RowRange, Column, ColumnRange, ListBox, MultiRange }
    public enum ShowButtonsEnum { WithFocus, Always, WhenEditing, Never }
    public enum ShowSortPositionEnum { None, Top, Bottom }
    public enum ShowThemedHeadersEnum { None, Columns, Rows, Both }
    [Flags] public enum SortFlags { None = 0, Ascending = 1, Descending = 2, AsDisplayed = 4, IgnoreCase = 8, UseColSort = 16 }
    public enum AggregateEnum { None, Clear, Sum, Percent, Count, Average, Max, Min, Std, Var, StdPop, VarPop }
    [Flags] public enum TreeStyleFlags { None = 0, Lines = 1, Symbols = 2, ButtonBar = 4, Leaf = 8, Simple = Lines | Symbols, SimpleLeaf = Simple | Leaf, Complete = Lines | Symbols | ButtonBar, CompleteLeaf = Complete | Leaf }
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black }
    public enum HitTestTypeEnum { None, Cell, ColumnHeader, RowHeader, TopLeft, ColumnResize, RowResize, ColumnFreeze, RowFreeze, Checkbox, OutlineBar, OutlineTree, EditButton, FilterIcon }
    public enum CellStyleEnum
    {
        Normal, Alternate, Fixed, Highlight, Focus, Editor, Search, Frozen, NewRow, EmptyArea, SelectedColumnHeader, SelectedRowHeader,
        GrandTotal, Subtotal0, Subtotal1, Subtotal2, Subtotal3, Subtotal4, Subtotal5, FilterEditor, FirstCustomStyle
    }
    public enum DrawModeEnum { Normal, OwnerDraw }
    public enum SubtotalPositionEnum { AboveData, BelowData }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }
    public delegate void RowColEventHandler(object sender, RowColEventArgs e);

    public class RangeEventArgs : EventArgs
    {
        public RangeEventArgs(CellRange oldRange, CellRange newRange) { OldRange = oldRange; NewRange = newRange; }
        public CellRange OldRange { get; }
        public CellRange NewRange { get; }
        public bool Cancel { get; set; }
    }
    public delegate void RangeEventHandler(object sender, RangeEventArgs e);

    public class KeyEditEventArgs : KeyEventArgs
    {
        public KeyEditEventArgs(int row, int col, Keys keyData) : base(keyData) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
    }
    public delegate void KeyEditEventHandler(object sender, KeyEditEventArgs e);

    public class KeyPressEditEventArgs : KeyPressEventArgs
    {
        public KeyPressEditEventArgs(int row, int col, char keyChar) : base(keyChar) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
    }
    public delegate void KeyPressEditEventHandler(object sender, KeyPressEditEventArgs e);

    public class ValidateEditEventArgs : RowColEventArgs
    {
        public ValidateEditEventArgs(int row, int col, CheckEnum check) : base(row, col) { Checkbox = check; }
        public CheckEnum Checkbox { get; }
    }
    public delegate void ValidateEditEventHandler(object sender, ValidateEditEventArgs e);

    public class BeforeMouseDownEventArgs : MouseEventArgs
    {
        public BeforeMouseDownEventArgs(MouseButtons b, int clicks, int x, int y, int delta) : base(b, clicks, x, y, delta) { }
        public bool Cancel { get; set; }
    }
    public delegate void BeforeMouseDownEventHandler(object sender, BeforeMouseDownEventArgs e);

    public class SortColEventArgs : EventArgs
    {
        public SortColEventArgs(int col, SortFlags order) { Col = col; Order = order; }
        public int Col { get; }
        public SortFlags Order { get; set; }
        public bool Cancel { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void SortColEventHandler(object sender, SortColEventArgs e);

    public class GridErrorEventArgs : RowColEventArgs
    {
        public GridErrorEventArgs(int row, int col, Exception ex) : base(row, col) { Exception = ex; }
        public Exception Exception { get; }
        public bool Handled { get; set; }
    }
    public delegate void GridErrorEventHandler(object sender, GridErrorEventArgs e);
}

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    public enum BorderStyleEnum { None, FixedSingle, Fixed3D, Light3D, XpThemes }
}
