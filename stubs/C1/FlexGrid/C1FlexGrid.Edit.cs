// Stand-in for ComponentOne C1FlexGrid, written from the project's callers: cell editing
// (BeforeEdit, StartEdit, SetupEditor, KeyDownEdit/KeyPressEdit/ChangeEdit, ValidateEdit, AfterEdit) and check boxes.
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public partial class C1FlexGridBase
    {
        /// <summary>
        /// StartEditing checks the cell is editable and selected, raises BeforeEdit and StartEdit,
        /// flips a bool check-box cell instead of editing, picks an editor control (an override set
        /// through Editor, the style's editor, or a shared combo, numeric or text box), loads and
        /// places it over the cell, hooks its events and raises SetupEditor. Enter, Tab, Escape and
        /// some arrows go to HandleEditorKey, which raises KeyDownEdit first, cancels on Escape and
        /// otherwise commits before moving. FinishEditing raises ValidateEdit, writes the editor's
        /// value, reports a failed conversion through GridError, hides the editor and raises
        /// AfterEdit. ToggleCheck and CycleComboValue change cells directly.
        /// </summary>
        Control _editor, _editorOverride;
        int _editRow = -1, _editCol = -1;
        GridTextEditor _textEditor;
        GridComboEditor _comboEditor;
        GridNumericEditor _numericEditor;
        IDictionary _editMap;
        bool _finishing;

        internal bool IsEditing => _editor != null;

        /// <summary>The active cell editor (Nothing when not editing). Set it in BeforeEdit/StartEdit to use another control.</summary>
        public Control Editor
        {
            get => _editor;
            set { if (IsEditing && value == null) FinishEditing(); else _editorOverride = value; }
        }

        bool CanEdit(int row, int col) =>
            row >= 0 && col >= 0 && row < Rows.Count && col < Cols.Count && AllowEditing &&
            Rows[row].AllowEditing && Cols[col].AllowEditing && !IsCellFixed(row, col) && Enabled;

        public bool StartEditing() => StartEditing(_row, _col);
        public bool StartEditing(int row, int col) => StartEditing(row, col, '\0');
        public bool StartEditing(int row, int col, char key) => StartEditing(row, col, key, null);
        public bool StartEditing(int row, int col, char key, string text) => StartEditing(row, col, key, text, null);
        public bool StartEditing(int row, int col, char key, string text, object tag)
        {
            if (IsEditing)
            {
                if (row == _editRow && col == _editCol) return true;
                if (!FinishEditing()) return false;
            }
            if (!CanEdit(row, col)) return false;
            if (row != _row || col != _col) { Select(row, col, true); if (row != _row || col != _col) return false; }
            var be = new RowColEventArgs(row, col);
            OnBeforeEdit(be);
            if (be.Cancel) { _editorOverride = null; return false; }
            if (IsCellCheckBox(row, col) && GetData(row, col) is bool) { _editorOverride = null; ToggleCheck(row, col, false); return false; }
            var se = new RowColEventArgs(row, col);
            OnStartEdit(se);
            if (se.Cancel) { _editorOverride = null; return false; }
            ShowCell(row, col);

            var st = GetCellStyleDisplay(row, col);
            var data = GetData(row, col);
            Control ed = _editorOverride ?? st.Editor;
            _editorOverride = null;
            string list = st.ComboList;
            _editMap = st.DataMap;
            bool ellipsis = list == "..." || list == "|...";
            if (list == "...") { key = '\0'; text = null; }   // "..." is a button only: typing does not go into the cell ("|..." takes it)
            if (ed == null)
            {
                if (_editMap != null || (!string.IsNullOrEmpty(list) && !ellipsis))
                {
                    ed = _comboEditor ?? (_comboEditor = new GridComboEditor());
                    var cb = (ComboBox)ed;
                    cb.Items.Clear();
                    if (_editMap != null) foreach (DictionaryEntry kv in _editMap) cb.Items.Add(kv.Value?.ToString() ?? "");
                    else foreach (var s in list.TrimStart('|').Split('|')) cb.Items.Add(s);
                    cb.DropDownStyle = _editMap == null && list.StartsWith("|") ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
                }
                else if ((EditOptions & EditFlags.UseNumericEditor) != 0 && IsNumeric(GetDataType(row, col)))
                    ed = _numericEditor ?? (_numericEditor = new GridNumericEditor());
                else
                    ed = _textEditor ?? (_textEditor = new GridTextEditor());
            }
            if (ed == _textEditor) _textEditor.ReadOnly = list == "...";
            if (ed.Parent != this) { ed.Parent?.Controls.Remove(ed); Controls.Add(ed); }
            ed.Font = st.Font; ed.TabStop = false;   // an editor is no tab stop of its own: SelectNextControl from the grid moves past it, and the editor commits on leaving
            LoadEditor(ed, row, col, data, key, text);
            _editor = ed; _editRow = row; _editCol = col;
            PositionEditor();
            Hook(ed, true);
            ed.Visible = true; ed.BringToFront();
            ed.Focus();
            if (ed is TextBoxBase tb)
            {
                if (key != '\0' || text != null) tb.SelectionStart = tb.TextLength; else tb.SelectAll();
            }
            OnSetupEditor(new RowColEventArgs(row, col));
            if (ed is UpDownBase ud && (key != '\0' || text != null)) { var box = ud.Controls.OfType<TextBox>().First(); box.Text = text ?? key.ToString(); box.Select(box.TextLength, 0); }   // the typed key goes in after SetupEditor, into the text box (Mono's UpDownBase.Text formats it: 7 became 7.00), and typing goes on after it
            Invalidate();
            return true;
        }

        static bool IsNumeric(Type t) => t != null && (t == typeof(decimal) || t == typeof(double) || t == typeof(float) || t == typeof(int) || t == typeof(long) || t == typeof(short) || t == typeof(byte));

        void LoadEditor(Control ed, int row, int col, object data, char key, string text)
        {
            string display = _editMap != null && data != null && _editMap.Contains(data) ? _editMap[data]?.ToString() : Convert.ToString(data, CultureInfo.CurrentCulture) ?? "";
            if (key != '\0') display = key.ToString();
            if (text != null) display = text;
            switch (ed)
            {
                case NumericUpDown nud:
                    decimal v = 0;
                    if (data != null) { try { v = Convert.ToDecimal(data, CultureInfo.CurrentCulture); } catch (Exception) { } }
                    nud.Value = Math.Max(nud.Minimum, Math.Min(nud.Maximum, v));
                    nud.Text = display;   // an unchanged Value leaves the last cell's typed text, which ReadEditor would commit
                    break;
                case ComboBox cb:
                    int i = cb.FindStringExact(display);
                    if (i >= 0) cb.SelectedIndex = i;
                    else if (cb.DropDownStyle != ComboBoxStyle.DropDownList) cb.Text = display;
                    else cb.SelectedIndex = -1;
                    break;
                case DateTimePicker dtp:
                    if (data is DateTime dt) dtp.Value = dt;
                    break;
                case CheckBox chk:
                    chk.Checked = data is bool bb && bb;
                    break;
                default:
                    ed.Text = display;
                    break;
            }
        }

        object ReadEditor(Control ed)
        {
            switch (ed)
            {
                case NumericUpDown nud:
                    if (decimal.TryParse(nud.Text, NumberStyles.Any, CultureInfo.CurrentCulture, out var typed)) return Math.Max(nud.Minimum, Math.Min(nud.Maximum, typed));
                    return nud.Value;
                case ComboBox cb when _editMap != null:
                    foreach (DictionaryEntry kv in _editMap) if (Equals(kv.Value?.ToString(), cb.Text)) return kv.Key;
                    return GetData(_editRow, _editCol);
                case DateTimePicker dtp: return dtp.Value;
                case CheckBox chk: return chk.Checked;
                default: return ed.Text;
            }
        }

        internal void PositionEditor()
        {
            if (_editor == null) return;
            var rc = RangeRect(GetMergedRange(_editRow, _editCol));
            rc.Width = Math.Max(4, rc.Width - 1); rc.Height = Math.Max(4, rc.Height - 1);
            if (_editor is ComboBox) _editor.SetBounds(rc.X, rc.Y, rc.Width, rc.Height, BoundsSpecified.Location | BoundsSpecified.Width);
            else _editor.Bounds = rc;
        }

        void Hook(Control ed, bool on)
        {
            if (on)
            {
                ed.KeyDown += Editor_KeyDown; ed.KeyUp += Editor_KeyUp; ed.KeyPress += Editor_KeyPress; ed.TextChanged += Editor_Changed; ed.Leave += Editor_Leave;
                if (ed is NumericUpDown n) n.ValueChanged += Editor_Changed;
                if (ed is ComboBox c) c.SelectedIndexChanged += Editor_Changed;
            }
            else
            {
                ed.KeyDown -= Editor_KeyDown; ed.KeyUp -= Editor_KeyUp; ed.KeyPress -= Editor_KeyPress; ed.TextChanged -= Editor_Changed; ed.Leave -= Editor_Leave;
                if (ed is NumericUpDown n) n.ValueChanged -= Editor_Changed;
                if (ed is ComboBox c) c.SelectedIndexChanged -= Editor_Changed;
            }
        }

        void Editor_Changed(object sender, EventArgs e) { if (IsEditing) OnChangeEdit(EventArgs.Empty); }
        void Editor_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!IsEditing) return;
            var a = new KeyPressEditEventArgs(_editRow, _editCol, e.KeyChar);
            OnKeyPressEdit(a);
            if (a.Handled) e.Handled = true;
            if (e.KeyChar == '\r' || e.KeyChar == '\t' || e.KeyChar == (char)27) e.Handled = true;   // no beep
        }
        void Editor_KeyUp(object sender, KeyEventArgs e)
        {
            if (!IsEditing) return;
            var a = new KeyEditEventArgs(_editRow, _editCol, e.KeyData);
            OnKeyUpEdit(a);
            if (a.Handled) e.Handled = true;
        }
        void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            if (!IsEditing) return;
            if (IsNavigationKey(e.KeyData)) { if (HandleEditorKey(e.KeyData)) e.Handled = e.SuppressKeyPress = true; return; }
            var a = new KeyEditEventArgs(_editRow, _editCol, e.KeyData);
            OnKeyDownEdit(a);
            if (a.Handled) { e.Handled = true; e.SuppressKeyPress = a.SuppressKeyPress; }
        }
        void Editor_Leave(object sender, EventArgs e)
        {
            if (!IsEditing || _finishing) return;
            BeginInvokeSafe(() => { if (IsEditing && !(_editor?.ContainsFocus ?? false)) FinishEditing(); });
        }
        void BeginInvokeSafe(Action a) { if (IsHandleCreated) BeginInvoke(a); else a(); }

        bool IsNavigationKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Enter: case Keys.Tab: case Keys.Escape: return true;
                case Keys.Up: case Keys.Down: return _editor is TextBox tb && !tb.Multiline;
                case Keys.Left: case Keys.Right:
                    if ((EditOptions & EditFlags.ExitOnLeftRightKeys) == 0 || !(_editor is TextBox t)) return false;
                    return (keyData & Keys.KeyCode) == Keys.Left ? t.SelectionStart == 0 && t.SelectionLength == 0 : t.SelectionStart >= t.TextLength;
            }
            return false;
        }

        /// <summary>Enter, Tab, Esc and the arrows leave the editor; the caller sees them first in KeyDownEdit.</summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (IsEditing && _editor.ContainsFocus && IsNavigationKey(keyData) && HandleEditorKey(keyData)) return true;
            return base.ProcessCmdKey(ref msg, keyData);
        }

        bool HandleEditorKey(Keys keyData)
        {
            {
                if (_editor is ComboBox cb && cb.DroppedDown && (keyData & Keys.KeyCode) != Keys.Tab) return false;
                var a = new KeyEditEventArgs(_editRow, _editCol, keyData);
                OnKeyDownEdit(a);
                if (a.Handled) return true;
                var code = keyData & Keys.KeyCode;
                bool back = (keyData & Keys.Shift) != 0;
                if (code == Keys.Escape) { CancelEditing(); return true; }
                if (!FinishEditing()) return true;
                switch (code)
                {
                    case Keys.Enter:
                        if (!MoveByKeyAction(KeyActionEnter, back)) FindForm()?.AcceptButton?.PerformClick();
                        break;
                    case Keys.Tab:
                        if (!MoveByKeyAction(KeyActionTab, back)) FindForm()?.SelectNextControl(this, !back, true, true, true);
                        break;
                    case Keys.Up: Select(NextRow(_row, -1), _col, true); break;
                    case Keys.Down: Select(NextRow(_row, 1), _col, true); break;
                    case Keys.Left: Select(_row, NextCol(_col, -1), true); break;
                    case Keys.Right: Select(_row, NextCol(_col, 1), true); break;
                }
                return true;
            }
        }

        public bool FinishEditing() => FinishEditing(false);
        /// <summary>Commits (or with cancel, drops) the editor's value: ValidateEdit, the data, then AfterEdit.</summary>
        public bool FinishEditing(bool cancel)
        {
            if (!IsEditing || _finishing) return true;
            if (cancel) { CancelEditing(); return true; }
            _finishing = true;
            try
            {
                int row = _editRow, col = _editCol;
                var ve = new ValidateEditEventArgs(row, col, CheckEnum.None);
                OnValidateEdit(ve);
                if (ve.Cancel) { _editor?.Focus(); return false; }
                if (!IsEditing) return true;
                var value = ReadEditor(_editor);
                if (value is string s && s.Length == 0 && GetData(row, col) == null) value = null;
                if (!SetData(row, col, value, true))
                {
                    var ge = new GridErrorEventArgs(row, col, new FormatException("Cannot convert '" + value + "' to the cell's data type."));
                    OnGridError(ge);
                }
                HideEditor();
                OnAfterEdit(new RowColEventArgs(row, col));
                OnLeaveEdit(EventArgs.Empty);
                return true;
            }
            finally { _finishing = false; }
        }

        void CancelEditing()
        {
            if (!IsEditing) return;
            HideEditor();
            OnLeaveEdit(EventArgs.Empty);
        }

        void HideEditor()
        {
            var ed = _editor;
            if (ed == null) return;
            bool hadFocus = ed.ContainsFocus;
            Hook(ed, false);
            _editor = null; _editRow = _editCol = -1; _editMap = null;
            ed.Visible = false;
            if (hadFocus && CanFocus) Focus();
            Invalidate();
        }

        /// <summary>Opens the drop-down of a combo editor.</summary>
        void DropDownEditor() { if (_editor is ComboBox cb) cb.DroppedDown = true; }

        bool CycleComboValue(int row, int col)
        {
            var st = GetCellStyleDisplay(row, col);
            var items = st.DataMap != null ? st.DataMap.Keys.Cast<object>().ToList()
                : string.IsNullOrEmpty(st.ComboList) || st.ComboList.Contains("...") ? null : st.ComboList.TrimStart('|').Split('|').Cast<object>().ToList();
            if (items == null || items.Count == 0 || !CanEdit(row, col)) return false;
            var be = new RowColEventArgs(row, col); OnBeforeEdit(be); if (be.Cancel) return true;
            int i = items.FindIndex(x => Equals(x, GetData(row, col)) || Equals(x?.ToString(), GetData(row, col)?.ToString()));
            SetData(row, col, items[(i + 1) % items.Count]);
            OnAfterEdit(new RowColEventArgs(row, col));
            return true;
        }

        /// <summary>Flips a check box cell (and, with MultiCheck, the other selected rows of the column).</summary>
        internal void ToggleCheck(int row, int col, bool raiseBeforeEdit = true)
        {
            if (!CanEdit(row, col)) return;
            if (raiseBeforeEdit)
            {
                var be = new RowColEventArgs(row, col); OnBeforeEdit(be); if (be.Cancel) return;
            }
            var now = GetCellCheck(row, col);
            var next = now == CheckEnum.Checked ? CheckEnum.Unchecked : now == CheckEnum.TSChecked ? CheckEnum.TSUnchecked :
                       now == CheckEnum.TSUnchecked ? CheckEnum.TSChecked : CheckEnum.Checked;
            var ve = new ValidateEditEventArgs(row, col, next);
            OnValidateEdit(ve);
            if (ve.Cancel) return;
            SetCellCheck(row, col, next);
            if ((EditOptions & EditFlags.MultiCheck) != 0)
            {
                var s = Selection;
                for (int r = s.TopRow; r <= s.BottomRow; r++)
                    if (r != row && r >= Rows.Fixed && CanEdit(r, col) && IsCellCheckBox(r, col)) SetCellCheck(r, col, next);
            }
            OnCellChecked(new RowColEventArgs(row, col));
            OnAfterEdit(new RowColEventArgs(row, col));
        }
    }

    internal class GridTextEditor : TextBox
    {
        public GridTextEditor() { BorderStyle = BorderStyle.None; Visible = false; AutoSize = false; }
        protected override bool IsInputKey(Keys keyData)
        {
            var k = keyData & Keys.KeyCode;
            return k == Keys.Enter || k == Keys.Tab || k == Keys.Escape || base.IsInputKey(keyData);
        }
    }
    internal class GridComboEditor : ComboBox
    {
        public GridComboEditor() { Visible = false; FlatStyle = FlatStyle.Flat; }
    }
    internal class GridNumericEditor : NumericUpDown
    {
        public GridNumericEditor() { Visible = false; BorderStyle = BorderStyle.None; Minimum = decimal.MinValue; Maximum = decimal.MaxValue; DecimalPlaces = 4; }
    }
}
