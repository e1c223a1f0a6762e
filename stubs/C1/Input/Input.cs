// Stand-in for ComponentOne C1Input, written from the project's callers: a text box with a drop-down
// button that opens a DropDownForm created from its class name.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public enum DropDownStyle { Default, Modal, UseEditControl }
    [Flags] public enum DropDownControlButtonFlags { None = 0, UpDown = 1, DropDown = 2, Modal = 4, Custom = 8 }
    [Flags] public enum DropDownFormOptionsFlags { None = 0, Focusable = 1, AlwaysPostChanges = 2, NoPostOnEnter = 4, NoPostOnTab = 8, FixedWidth = 16, FixedHeight = 32, FixedSize = 48 }

    public class DropDownClosedEventArgs : EventArgs
    {
        public DropDownClosedEventArgs(bool selected) { Selected = selected; }
        public bool Selected { get; }
    }
    public delegate void DropDownClosedEventHandler(object sender, DropDownClosedEventArgs e);

    /// <summary>The form shown by a C1DropDownControl; derive from it and name the class in DropDownFormClassName.</summary>
    public class DropDownForm : Form
    {
        public DropDownForm()
        {
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            ShowInTaskbar = false; MinimizeBox = false; MaximizeBox = false;
            StartPosition = FormStartPosition.Manual;
            KeyPreview = true;
        }
        public DropDownFormOptionsFlags Options { get; set; }
        public C1DropDownControl OwnerControl { get; internal set; }
        public event EventHandler PostChanges, CancelChanges;
        /// <summary>Closes the drop-down; doPost tells whether the choice is kept.</summary>
        public void CloseDropDown(bool doPost = true)
        {
            DialogResult = doPost ? DialogResult.OK : DialogResult.Cancel;
            (doPost ? PostChanges : CancelChanges)?.Invoke(this, EventArgs.Empty);
            if (Modal) Close(); else Hide();
        }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Escape) { CloseDropDown(false); e.Handled = true; }
            else if (e.KeyCode == Keys.Enter && (Options & DropDownFormOptionsFlags.NoPostOnEnter) == 0) { CloseDropDown(true); e.Handled = true; }
        }
        protected override void OnDeactivate(EventArgs e)
        {
            base.OnDeactivate(e);
            if (!Modal && Visible) CloseDropDown(true);
        }
    }

    /// <summary>Text box plus drop-down button; the button opens DropDownForm under the control.</summary>
    public class C1DropDownControl : UserControl, ISupportInitialize
    {
        readonly TextBox _text = new TextBox { BorderStyle = BorderStyle.None };
        readonly Button _button = new Button { Dock = DockStyle.Right, Width = 18, FlatStyle = FlatStyle.Flat, Text = "▼", Font = new Font(Control.DefaultFont.FontFamily, 6f), TabStop = false };
        DropDownForm _form;
        string _formClass;
        bool _detached;
        DropDownControlButtonFlags _buttons = DropDownControlButtonFlags.DropDown;

        public C1DropDownControl()
        {
            BorderStyle = BorderStyle.FixedSingle;
            BackColor = SystemColors.Window;
            _text.Dock = DockStyle.Fill;
            Controls.Add(_text); Controls.Add(_button);
            _button.Click += (s, e) => OpenDropDown();
            _text.TextChanged += (s, e) => OnTextChanged(e);
            _text.KeyDown += (s, e) => { if (e.Alt && e.KeyCode == Keys.Down || e.KeyCode == Keys.F4) { OpenDropDown(); e.Handled = true; } };
            Height = 20;
        }

        public override string Text { get => _text.Text; set => _text.Text = value; }
        public bool ReadOnly { get => _text.ReadOnly; set => _text.ReadOnly = value; }
        public bool TextDetached { get => _detached; set => _detached = value; }
        /// <summary>
        /// DateTimeInput and ImagePadding only keep what is set and change nothing here. In C1Input
        /// the first turns field-by-field date and time editing on or off, and the second sets the
        /// space around the control's image.
        /// </summary>
        public bool DateTimeInput { get; set; } = true;
        public Padding ImagePadding { get; set; }
        /// <summary>
        /// Value here is the box's text. Setting it stores Convert.ToString of the value, and
        /// reading it always gives a string. C1Input parses and returns Value by the control's data
        /// type.
        /// </summary>
        public object Value { get => _text.Text; set => _text.Text = Convert.ToString(value); }
        public DropDownStyle DropDownStyle { get; set; }
        /// <summary>
        /// Only the DropDown and Modal flags show anything, and what they show is the single
        /// drop-down button. UpDown and Custom add no buttons in this stub, unlike C1Input, which
        /// shows spin and custom buttons for them.
        /// </summary>
        public DropDownControlButtonFlags VisibleButtons { get => _buttons; set { _buttons = value; _button.Visible = (value & (DropDownControlButtonFlags.DropDown | DropDownControlButtonFlags.Modal)) != 0; } }
        /// <summary>
        /// OpenDropDown ignores this. It always lines the form's left edge up with the control's,
        /// moving it only to keep it inside the screen's working area.
        /// </summary>
        public DropDownFormAlignmentEnum DropDownFormAlign { get; set; }
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }

        /// <summary>Simple or full name of a DropDownForm class in any loaded assembly.</summary>
        public string DropDownFormClassName
        {
            get => _formClass;
            set { if (_formClass == value) return; _formClass = value; _form?.Dispose(); _form = null; }
        }

        /// <summary>The drop-down form, created on first use from DropDownFormClassName.</summary>
        public DropDownForm DropDownForm
        {
            get
            {
                if (_form == null && !string.IsNullOrEmpty(_formClass))
                {
                    var t = FindType(_formClass);
                    if (t != null) { _form = (DropDownForm)Activator.CreateInstance(t); _form.OwnerControl = this; }
                }
                return _form;
            }
        }
        internal static Type FindType(string name)
        {
            var asms = new[] { Assembly.GetEntryAssembly() }.Concat(AppDomain.CurrentDomain.GetAssemblies()).Where(a => a != null).Distinct();
            foreach (var a in asms)
            {
                Type[] types;
                try { types = a.GetTypes(); } catch (ReflectionTypeLoadException ex) { types = ex.Types.Where(x => x != null).ToArray(); }
                var t = types.FirstOrDefault(x => (x.FullName == name || x.Name == name) && typeof(DropDownForm).IsAssignableFrom(x) && !x.IsAbstract);
                if (t != null) return t;
            }
            return null;
        }

        public bool DroppedDown => _form != null && _form.Visible;

        /// <summary>BeforeDropDownOpen (cancelable), show the form under the control, then DropDownClosed.</summary>
        public void OpenDropDown()
        {
            if (!Enabled || ReadOnly) return;
            var ce = new CancelEventArgs();
            OnBeforeDropDownOpen(ce);
            if (ce.Cancel) return;
            var f = DropDownForm;
            if (f == null) return;
            var screen = PointToScreen(new Point(0, Height));
            var wa = Screen.FromControl(this).WorkingArea;
            f.Location = new Point(Math.Max(wa.Left, Math.Min(screen.X, wa.Right - f.Width)), screen.Y + f.Height > wa.Bottom ? PointToScreen(Point.Empty).Y - f.Height : screen.Y);
            DropDownOpened?.Invoke(this, EventArgs.Empty);
            if (DropDownStyle == DropDownStyle.Modal || (VisibleButtons & DropDownControlButtonFlags.Modal) != 0)
            {
                var r = f.ShowDialog(FindForm());
                OnDropDownClosed(new DropDownClosedEventArgs(r == DialogResult.OK));
            }
            else
            {
                void closed(object s, EventArgs e) { f.VisibleChanged -= closed; if (!f.Visible) OnDropDownClosed(new DropDownClosedEventArgs(f.DialogResult != DialogResult.Cancel)); }
                f.VisibleChanged += closed;
                f.Show(FindForm());
                f.VisibleChanged -= closed; f.VisibleChanged += closed;
            }
        }
        public void CloseDropDown() => _form?.CloseDropDown(true);

        public event CancelEventHandler BeforeDropDownOpen;
        public event EventHandler DropDownOpened;
        public event DropDownClosedEventHandler DropDownClosed;
        protected virtual void OnBeforeDropDownOpen(CancelEventArgs e) => BeforeDropDownOpen?.Invoke(this, e);
        protected virtual void OnDropDownClosed(DropDownClosedEventArgs e) => DropDownClosed?.Invoke(this, e);
        protected override void Dispose(bool disposing) { if (disposing) _form?.Dispose(); base.Dispose(disposing); }
    }
    public enum DropDownFormAlignmentEnum { Default, Left, Center, Right }
}
