// Stand-in for ComponentOne C1List, written from the project's callers: a multi-column combo box
// (rows added as "a;b;c", columns drawn side by side in the list) on top of ComboBox.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1List
{
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black }
    public enum ComboStyleEnum { DropdownCombo, SimpleCombo, DropdownList }
    public enum CellTipEnum { NoCellTips, Anchored, Floating }
    public enum DataModeEnum { Normal, AddItem }
    public enum DropdownPositionEnum { Default, LeftDown, RightDown, LeftUp, RightUp, Compact }
    public enum MatchColEnum { DisplayMember, CurrentMousePos, CurrentSelectedCol, Any }
    public enum LineStyleEnum { None, Single, Raised, Inset }
    public enum MatchEntryEnum { None, Standard, Extended }

    public class Style
    {
        public Font Font { get; set; }
        public Color ForeColor { get; set; } = Color.Empty;
        public Color BackColor { get; set; } = Color.Empty;
        public StringTrimming Trimming { get; set; } = StringTrimming.None;
        public AlignHorzEnum HorizontalAlignment { get; set; }
        public string Name { get; set; }
    }
    public enum AlignHorzEnum { General, Near, Center, Far, Justify }

    public class GridLines
    {
        public LineStyleEnum Style { get; set; } = LineStyleEnum.Single;
        public Color Color { get; set; } = SystemColors.ControlDark;
    }

    public class C1DataColumn
    {
        public string Caption { get; set; } = "";
        public string DataField { get; set; } = "";
        public object Value { get; set; }
        public string NumberFormat { get; set; }
    }

    public class C1DisplayColumn
    {
        internal C1DisplayColumn(C1DataColumn dc) { DataColumn = dc; }
        public C1DataColumn DataColumn { get; }
        public int Width { get; set; } = 80;
        public bool Visible { get; set; } = true;
        public Style Style { get; } = new Style();
        public Style HeadingStyle { get; } = new Style();
    }

    /// <summary>Grows on demand, so Splits(0).DisplayColumns(i) works for any column the rows use.</summary>
    public class C1DisplayColumnCollection : IEnumerable<C1DisplayColumn>
    {
        readonly List<C1DisplayColumn> _list = new List<C1DisplayColumn>();
        /// <summary>
        /// Reading an index past the end adds blank columns up to it rather than failing. So Count
        /// grows with every higher index read, including reads made while drawing or opening the
        /// list.
        /// </summary>
        public C1DisplayColumn this[int index] { get { while (_list.Count <= index) _list.Add(new C1DisplayColumn(new C1DataColumn())); return _list[index]; } }
        public C1DisplayColumn this[string caption] => _list.FirstOrDefault(c => c.DataColumn.Caption == caption);
        public int Count => _list.Count;
        public IEnumerator<C1DisplayColumn> GetEnumerator() => _list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => _list.GetEnumerator();
    }

    public class Split
    {
        public C1DisplayColumnCollection DisplayColumns { get; } = new C1DisplayColumnCollection();
    }
    public class SplitCollection
    {
        readonly List<Split> _list = new List<Split> { new Split() };
        public Split this[int index] => _list[index];
        public int Count => _list.Count;
    }

    public class GridStyleCollection : IEnumerable<Style>
    {
        readonly List<Style> _list = new List<Style>();
        internal GridStyleCollection(params string[] names) { foreach (var n in names) _list.Add(new Style { Name = n }); }
        public Style this[int i] => _list[i];
        public Style this[string name] => _list.FirstOrDefault(s => s.Name == name);
        public int Count => _list.Count;
        public IEnumerator<Style> GetEnumerator() => _list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => _list.GetEnumerator();
    }

    /// <summary>A row of a C1Combo: its cells; the first cell is the text.</summary>
    internal sealed class ComboRow
    {
        public readonly string[] Cells;
        public ComboRow(string[] cells) { Cells = cells; }
        public override string ToString() => Cells.Length > 0 ? Cells[0] : "";
    }

    public class C1Combo : ComboBox, ISupportInitialize
    {
        readonly SplitCollection _splits = new SplitCollection();
        public C1Combo()
        {
            DrawMode = DrawMode.OwnerDrawFixed;
            DropDownStyle = ComboBoxStyle.DropDownList;
        }
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }

        public SplitCollection Splits => _splits;
        /// <summary>
        /// OnDrawItem reads only each display column's Style.Font. These named styles, and the
        /// colors, trimming and alignment of any Style, draw nothing in this stub, where C1Combo
        /// applies them to the list.
        /// </summary>
        public GridStyleCollection Styles { get; } = new GridStyleCollection("Normal", "Heading", "Selected", "Caption", "HighlightRow", "EvenRow", "OddRow", "Footer", "Inactive", "Editor", "RecordSelector", "Group", "Style1");
        public ComboStyleEnum ComboStyle
        {
            get => DropDownStyle == ComboBoxStyle.DropDownList ? ComboStyleEnum.DropdownList : DropDownStyle == ComboBoxStyle.Simple ? ComboStyleEnum.SimpleCombo : ComboStyleEnum.DropdownCombo;
            set => DropDownStyle = value == ComboStyleEnum.DropdownList ? ComboBoxStyle.DropDownList : value == ComboStyleEnum.SimpleCombo ? ComboBoxStyle.Simple : ComboBoxStyle.DropDown;
        }
        /// <summary>
        /// This property and those after it up to Images, except the Editor ones, only keep the
        /// value set. The stub draws, sizes and matches rows the same way whatever they hold, where
        /// C1Combo uses them for look, captions, headers, sorting and auto-completion.
        /// </summary>
        public VisualStyle VisualStyle { get; set; }
        public CellTipEnum CellTips { get; set; }
        /// <summary>
        /// DataMode is not read. Rows only come from AddItem and InsertItem, with no data binding
        /// as in C1Combo's Normal mode.
        /// </summary>
        public DataModeEnum DataMode { get; set; } = DataModeEnum.AddItem;
        public DropdownPositionEnum DropdownPosition { get; set; }
        public MatchColEnum MatchCol { get; set; }
        public MatchEntryEnum MatchEntry { get; set; }
        public int MatchEntryTimeout { get; set; }
        public char AddItemSeparator { get; set; } = ';';
        public bool AllowColMove { get; set; }
        public bool AllowColSelect { get; set; }
        public bool AllowSort { get; set; }
        public string Caption { get; set; }
        public int CaptionHeight { get; set; }
        public int ColumnCaptionHeight { get; set; }
        public int ColumnFooterHeight { get; set; }
        public bool ColumnHeaders { get; set; }
        public CharacterCasing CharacterCasing { get; set; }
        public int ContentHeight { get; set; }
        public Color DeadAreaBackColor { get; set; }
        public Color EditorBackColor { get => BackColor; set => BackColor = value; }
        public Color EditorForeColor { get => ForeColor; set => ForeColor = value; }
        public Font EditorFont { get => Font; set => Font = value; }
        public int EmptyRows { get; set; }
        public Cursor MouseCursor { get; set; }
        public string PropBag { get; set; }
        public GridLines RowDivider { get; } = new GridLines();
        public Color RowSubDividerColor { get; set; }
        public List<Image> Images { get; } = new List<Image>();
        public int ListCount => Items.Count;
        public new int DropDownWidth { get => base.DropDownWidth; set => base.DropDownWidth = Math.Max(1, value); }
        public new int MaxDropDownItems { get => base.MaxDropDownItems; set => base.MaxDropDownItems = Math.Max(1, Math.Min(100, value)); }

        /// <summary>Adds a row; cells are split at AddItemSeparator.</summary>
        public void AddItem(string item) => Items.Add(new ComboRow((item ?? "").Split(AddItemSeparator)));
        public void InsertItem(string item, int index) => Items.Insert(Math.Max(0, Math.Min(index, Items.Count)), new ComboRow((item ?? "").Split(AddItemSeparator)));
        public void RemoveItem(int index) => Items.RemoveAt(index);
        public void ClearItems() => Items.Clear();
        /// <summary>
        /// Does nothing here, since columns are never rebuilt from a data source. In C1Combo it
        /// keeps the designed column layout when the data source changes.
        /// </summary>
        public void HoldFields() { }
        public object GetItemText(int row, int col) => row >= 0 && row < Items.Count && Items[row] is ComboRow r && col < r.Cells.Length ? r.Cells[col] : null;
        public int Row { get => SelectedIndex; set => SelectedIndex = value; }

        protected override void OnDropDown(EventArgs e)
        {
            int n = Items.OfType<ComboRow>().Select(r => r.Cells.Length).DefaultIfEmpty(1).Max();
            if (n > 1)
            {
                int w = Enumerable.Range(0, n).Select(i => _splits[0].DisplayColumns[i]).Where(c => c.Visible).Sum(c => c.Width) + SystemInformation.VerticalScrollBarWidth;
                if (w > base.DropDownWidth) base.DropDownWidth = w;
            }
            base.OnDropDown(e);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= Items.Count) return;
            bool inEdit = (e.State & DrawItemState.ComboBoxEdit) != 0;
            var row = Items[e.Index] as ComboRow;
            var fore = (e.State & DrawItemState.Selected) != 0 ? SystemColors.HighlightText : ForeColor;
            if (row == null || inEdit || row.Cells.Length == 1)
            {
                TextRenderer.DrawText(e.Graphics, Items[e.Index].ToString(), Font, e.Bounds, fore, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                return;
            }
            int x = e.Bounds.Left;
            var cols = _splits[0].DisplayColumns;
            for (int c = 0; c < row.Cells.Length; c++)
            {
                var dc = cols[c];
                if (!dc.Visible) continue;
                var r = new Rectangle(x, e.Bounds.Top, dc.Width, e.Bounds.Height);
                TextRenderer.DrawText(e.Graphics, row.Cells[c], dc.Style.Font ?? Font, r, fore, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                x += dc.Width;
                if (c < row.Cells.Length - 1) e.Graphics.DrawLine(SystemPens.ControlLight, x - 1, e.Bounds.Top, x - 1, e.Bounds.Bottom);
            }
        }
    }
}
