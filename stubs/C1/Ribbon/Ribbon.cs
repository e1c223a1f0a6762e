// Stand-in for ComponentOne C1Ribbon, written from the project's callers: a ribbon built on ToolStrip
// (tab headers, one strip of groups per tab, application menu, quick access toolbar) and a status bar.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.Framework
{
    public enum AutoSizeElement { None, Width, Height, Both }
}

namespace C1.Win.C1Ribbon
{
    public enum VisualStyle { Custom, Office2007Blue, Office2007Black, Office2007Silver, Office2010Blue, Office2010Black, Office2010Silver, Windows7, System }
    public enum SupportedGroupSizing { None = 0, LargeImageOnly = 1, TextAndLargeImage = 2, SmallImageOnly = 4, TextAndSmallImage = 8 }
    public enum QatItemAction { Add, Remove }

    public class QatItemsChangedEventArgs : EventArgs
    {
        public QatItemsChangedEventArgs(QatItemAction action, RibbonItem item) { Action = action; Item = item; }
        public QatItemAction Action { get; }
        public RibbonItem Item { get; }
    }
    public delegate void QatItemsChangedEventHandler(object sender, QatItemsChangedEventArgs e);

    /// <summary>The form a ribbon sits on; it also fires ribbon buttons' ShortcutKeys, hidden buttons' too (the Delete key is a hidden button's).</summary>
    public class C1RibbonForm : Form
    {
        public VisualStyle VisualStyleHolder { get; set; } = VisualStyle.Office2010Blue;
        public VisualStyle VisualStyle { get => VisualStyleHolder; set => VisualStyleHolder = value; }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            foreach (var rb in Controls.OfType<C1Ribbon>())
            {
                var hit = rb.AllItems().OfType<RibbonButton>().FirstOrDefault(b => b.ShortcutKeys == keyData && keyData != Keys.None && b.Enabled);
                if (hit != null) { hit.PerformClick(); return true; }
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }
    }

    // ------------------------------------------------------------------ items
    /// <summary>Base of every ribbon element: a component that shows through one ToolStripItem.</summary>
    [ToolboxItem(false)]
    public abstract class RibbonItem : Component
    {
        internal readonly ToolStripItem Host;
        bool _visible = true;
        Image _large, _small;
        protected RibbonItem(ToolStripItem host)
        {
            Host = host;
            Host.Tag = this;
            Host.Click += (s, e) => OnClick(e);
            // The host goes with this item's Dispose; left to its finalizer it would dispose its
            // control on the finalizer thread, after the display may be gone.
            if (host is ToolStripControlHost) GC.SuppressFinalize(host);
        }

        public string Name { get => Host.Name; set => Host.Name = value; }
        public object Tag { get; set; }
        public virtual string Text { get => _text ?? Host.Text; set { _text = value; ShowText(); } }
        public virtual bool Enabled { get => Host.Enabled; set => Host.Enabled = value; }
        /// <summary>The value set, not whether the parent is on screen.</summary>
        public virtual bool Visible { get => _visible; set { _visible = value; Host.Visible = value; } }
        public string ToolTip { get => Host.ToolTipText; set => Host.ToolTipText = value; }
        public string Description { get => _description; set { _description = value; ShowText(); } }
        string _text, _description;
        /// <summary>A menu lists an item without a text by its description (the program's menus set only that).</summary>
        void ShowText()
        {
            if (string.IsNullOrEmpty(_text) && (Owner is RibbonMenu || Owner is RibbonApplicationMenu)) Host.Text = _description;
            else if (_text != null) Host.Text = _text;
        }
        public bool CanBeAddedToQat { get; set; } = true;
        public SupportedGroupSizing SupportedGroupSizing { get; set; }
        public bool AllowImageScaling { get; set; }
        public Font Font { get => Host.Font; set => Host.Font = value; }
        public Color ForeColor { get => Host.ForeColor; set => Host.ForeColor = value; }
        public Image LargeImage { get => _large; set { _large = value; UpdateImage(); } }
        public Image SmallImage { get => _small; set { _small = value; UpdateImage(); } }
        void UpdateImage()
        {
            bool large = Owner is RibbonGroup && _large != null;
            Host.Image = large ? _large : _small ?? _large;
            Host.ImageScaling = ToolStripItemImageScaling.None;
            if (Host.Image != null && Owner is RibbonGroup && large) Host.TextImageRelation = TextImageRelation.ImageAboveText;
        }
        /// <summary>The group, menu or toolbar that holds this item.</summary>
        internal object Owner;
        internal void SetOwner(object owner) { Owner = owner; UpdateImage(); ShowText(); }
        public RibbonGroup Group => Owner as RibbonGroup ?? (Owner as RibbonItem)?.Group;
        public C1Ribbon Ribbon => Group?.Tab?.Ribbon;

        public event EventHandler Click;
        protected virtual void OnClick(EventArgs e) { Click?.Invoke(this, e); Ribbon?.ItemClicked(this); }
        internal virtual IEnumerable<RibbonItem> Children => Enumerable.Empty<RibbonItem>();
        protected override void Dispose(bool disposing) { if (disposing) Host.Dispose(); base.Dispose(disposing); }
    }

    public class RibbonButton : RibbonItem
    {
        public RibbonButton() : base(new ToolStripMenuItem()) { }
        public RibbonButton(string text) : this() { Text = text; }
        public RibbonButton(string text, Image image) : this() { Text = text; SmallImage = image; }
        public Keys ShortcutKeys { get; set; }
        public bool Pressed { get; set; }
        public void PerformClick() { if (Enabled) Host.PerformClick(); }
    }

    public class RibbonToggleButton : RibbonItem
    {
        public RibbonToggleButton() : base(new ToolStripMenuItem()) { }
        ToolStripMenuItem Item => (ToolStripMenuItem)Host;
        /// <summary>Pressed state; buttons sharing a ToggleGroupName release each other.</summary>
        public bool Pressed
        {
            get => Item.Checked;
            set
            {
                if (Item.Checked == value) return;
                Item.Checked = value;
                if (value && !string.IsNullOrEmpty(ToggleGroupName))
                    foreach (var other in SiblingsOfGroup()) other.Pressed = false;
                PressedChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public string ToggleGroupName { get; set; }
        public bool CanDepress { get; set; } = true;
        public Keys ShortcutKeys { get; set; }
        public event EventHandler PressedChanged;
        IEnumerable<RibbonToggleButton> SiblingsOfGroup()
        {
            var rb = Ribbon;
            IEnumerable<RibbonItem> pool = rb != null ? rb.AllItems() : (Owner as RibbonGroup)?.Items ?? Enumerable.Empty<RibbonItem>();
            return pool.OfType<RibbonToggleButton>().Where(t => t != this && t.ToggleGroupName == ToggleGroupName).ToList();
        }
        protected override void OnClick(EventArgs e)
        {
            if (!Pressed) Pressed = true;
            else if (CanDepress && string.IsNullOrEmpty(ToggleGroupName)) Pressed = false;
            base.OnClick(e);
        }
        public void PerformClick() { if (Enabled) Host.PerformClick(); }
    }

    public class RibbonCheckBox : RibbonItem
    {
        public RibbonCheckBox() : base(new ToolStripControlHost(new CheckBox { AutoSize = true }))
        {
            Box.CheckedChanged += (s, e) => CheckedChanged?.Invoke(this, e);
        }
        CheckBox Box => (CheckBox)((ToolStripControlHost)Host).Control;
        public bool Checked { get => Box.Checked; set => Box.Checked = value; }
        public override string Text { get => Box.Text; set { Box.Text = value; Host.AutoSize = false; Host.Size = Box.PreferredSize; } }
        public event EventHandler CheckedChanged;
    }

    public class RibbonLabel : RibbonItem
    {
        public RibbonLabel() : base(new ToolStripLabel()) { }
        public RibbonLabel(string text) : this() { Text = text; }
    }

    public class RibbonSeparator : RibbonItem
    {
        public RibbonSeparator() : base(new ToolStripSeparator()) { }
    }

    public class RibbonProgressBar : RibbonItem
    {
        public RibbonProgressBar() : base(new ToolStripProgressBar()) { }
        ToolStripProgressBar Bar => (ToolStripProgressBar)Host;
        public int Value { get => Bar.Value; set => Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, value)); }
        public int Minimum { get => Bar.Minimum; set => Bar.Minimum = value; }
        public int Maximum { get => Bar.Maximum; set => Bar.Maximum = value; }
        public int Width { get => Bar.Width; set => Bar.Width = value; }
    }

    public class RibbonTrackBar : RibbonItem
    {
        public RibbonTrackBar() : base(new ToolStripControlHost(new TrackBar { AutoSize = false, Height = 22, TickStyle = TickStyle.None, Width = 120, Maximum = 100 }))
        {
            Bar.ValueChanged += (s, e) => ValueChanged?.Invoke(this, e);
        }
        TrackBar Bar => (TrackBar)((ToolStripControlHost)Host).Control;
        public int Value { get => Bar.Value; set => Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, value)); }
        public int Minimum { get => Bar.Minimum; set => Bar.Minimum = value; }
        public int Maximum { get => Bar.Maximum; set => Bar.Maximum = value; }
        public int StepFrequency { get => Bar.SmallChange; set => Bar.SmallChange = Math.Max(1, value); }
        public int TickFrequency { get => Bar.TickFrequency; set => Bar.TickFrequency = value; }
        public int Width { get => Host.Width; set { Bar.Width = value; Host.Width = value; } }
        public event EventHandler ValueChanged;
    }

    /// <summary>A drop-down button whose Items open as a menu.</summary>
    public class RibbonMenu : RibbonItem
    {
        public RibbonMenu() : base(new ToolStripMenuItem())
        {
            Items = new RibbonItemCollection(this, ((ToolStripMenuItem)Host).DropDownItems);
            ((ToolStripMenuItem)Host).DropDownOpening += (s, e) => DropDown?.Invoke(this, e);
            ((ToolStripMenuItem)Host).DropDownClosed += (s, e) => DropDownClosed?.Invoke(this, e);
        }
        public RibbonItemCollection Items { get; }
        public int MaxDropDownItems { get; set; }
        public bool GripHandleVisible { get; set; }
        public int DropDownWidth { get; set; }
        public event EventHandler DropDown, DropDownClosed;
        internal override IEnumerable<RibbonItem> Children => Items;
    }

    /// <summary>The "File" menu left of the tabs.</summary>
    public class RibbonApplicationMenu : RibbonItem
    {
        public RibbonApplicationMenu() : base(new ToolStripDropDownButton { ShowDropDownArrow = false, Font = new Font(Control.DefaultFont, FontStyle.Bold) })
        {
            var dd = (ToolStripDropDownButton)Host;
            LeftPaneItems = new RibbonItemCollection(this, dd.DropDownItems);
            RightPaneItems = new RibbonItemCollection(this, dd.DropDownItems);
            BottomPaneItems = new RibbonItemCollection(this, dd.DropDownItems);
            dd.DropDownOpening += (s, e) => DropDown?.Invoke(this, e);
            dd.DropDownClosed += (s, e) => DropDownClosed?.Invoke(this, e);
            Text = "File";
        }
        public RibbonItemCollection LeftPaneItems { get; }
        public RibbonItemCollection RightPaneItems { get; }
        public RibbonItemCollection BottomPaneItems { get; }
        public int DropDownWidth { get; set; }
        public bool Win7Look { get; set; }
        public event EventHandler DropDown, DropDownClosed;
        internal override IEnumerable<RibbonItem> Children => LeftPaneItems.Concat(RightPaneItems).Concat(BottomPaneItems);
    }

    /// <summary>Items of a group, menu or toolbar; adding an item puts its ToolStripItem into the owner's strip.</summary>
    public class RibbonItemCollection : Collection<RibbonItem>
    {
        readonly object _owner;
        readonly ToolStripItemCollection _strip;
        internal RibbonItemCollection(object owner, ToolStripItemCollection strip) { _owner = owner; _strip = strip; }
        protected override void InsertItem(int index, RibbonItem item)
        {
            base.InsertItem(index, item);
            item.SetOwner(_owner);
            if (_strip != null) { int at = Math.Min(_strip.Count, StripIndex(index)); _strip.Insert(at, item.Host); }
            (_owner as RibbonToolBar)?.Ribbon?.SyncHeader();
        }
        int StripIndex(int index)
        {
            // several panes may share one strip: place after the items of earlier panes
            if (index > 0) { var prev = this[index - 1].Host; int i = _strip.IndexOf(prev); if (i >= 0) return i + 1; }
            return index < Count - 1 ? Math.Max(0, _strip.IndexOf(this[index + 1].Host)) : _strip.Count;
        }
        protected override void RemoveItem(int index)
        {
            var item = this[index];
            base.RemoveItem(index);
            _strip?.Remove(item.Host);
            item.SetOwner(null);
            (_owner as RibbonToolBar)?.Ribbon?.SyncHeader();
        }
        protected override void SetItem(int index, RibbonItem item) { RemoveItem(index); InsertItem(index, item); }
        protected override void ClearItems() { while (Count > 0) RemoveItem(Count - 1); }
        public void AddRange(RibbonItem[] items) { foreach (var i in items) Add(i); }
        public RibbonItem this[string name] => this.FirstOrDefault(i => i.Name == name);
    }

    // ------------------------------------------------------------------ groups and tabs
    public class RibbonGroup : Component
    {
        internal readonly Panel Panel = new Panel { AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, Padding = new Padding(2, 0, 2, 0) };
        internal readonly ToolStrip Strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Fill, AutoSize = true, CanOverflow = false, LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow, BackColor = Color.Transparent };
        readonly Label _caption = new Label { Dock = DockStyle.Bottom, TextAlign = ContentAlignment.MiddleCenter, Height = 16, ForeColor = SystemColors.GrayText };
        bool _visible = true;

        public RibbonGroup()
        {
            Items = new RibbonItemCollection(this, Strip.Items);
            Panel.Controls.Add(Strip); Panel.Controls.Add(_caption);
            Panel.Paint += (s, e) => e.Graphics.DrawLine(SystemPens.ControlDark, Panel.Width - 1, 4, Panel.Width - 1, Panel.Height - 4);
        }
        public RibbonItemCollection Items { get; }
        public string Name { get; set; }
        public object Tag { get; set; }
        public string Text { get => _caption.Text; set => _caption.Text = value; }
        public bool Enabled { get => Strip.Enabled; set => Strip.Enabled = value; }
        public bool Visible { get => _visible; set { _visible = value; Panel.Visible = value; } }
        public Color ForeColorOuter { get => _caption.ForeColor; set => _caption.ForeColor = value; }
        public Image Image { get; set; }
        public bool HasLauncherButton { get; set; }
        public RibbonTab Tab { get; internal set; }
        public C1Ribbon Ribbon => Tab?.Ribbon;
        protected override void Dispose(bool disposing) { if (disposing) Panel.Dispose(); base.Dispose(disposing); }
    }

    public class RibbonGroupCollection : Collection<RibbonGroup>
    {
        readonly RibbonTab _tab;
        internal RibbonGroupCollection(RibbonTab tab) { _tab = tab; }
        protected override void InsertItem(int index, RibbonGroup item)
        {
            base.InsertItem(index, item);
            item.Tab = _tab;
            _tab.Body.Controls.Add(item.Panel);
            _tab.Body.Controls.SetChildIndex(item.Panel, index);
        }
        protected override void RemoveItem(int index) { var g = this[index]; base.RemoveItem(index); _tab.Body.Controls.Remove(g.Panel); g.Tab = null; }
        protected override void SetItem(int index, RibbonGroup item) { RemoveItem(index); InsertItem(index, item); }
        protected override void ClearItems() { while (Count > 0) RemoveItem(Count - 1); }
        public RibbonGroup this[string name] => this.FirstOrDefault(g => g.Name == name);
    }

    public class RibbonTab : Component
    {
        internal readonly FlowLayoutPanel Body = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true, Padding = new Padding(2) };
        internal readonly ToolStripButton Header = new ToolStripButton { DisplayStyle = ToolStripItemDisplayStyle.Text };
        bool _visible = true;

        public RibbonTab()
        {
            Groups = new RibbonGroupCollection(this);
            Header.Click += (s, e) => Ribbon?.TabHeaderClicked(this);
            Header.DoubleClick += (s, e) => { if (Ribbon != null) Ribbon.Minimized = !Ribbon.Minimized; };
            Header.DoubleClickEnabled = true;
        }
        public RibbonGroupCollection Groups { get; }
        public string Name { get; set; }
        public object Tag { get; set; }
        public string Text { get => Header.Text; set => Header.Text = value; }
        public bool Enabled { get => Header.Enabled; set { Header.Enabled = value; Body.Enabled = value; } }
        public bool Visible { get => _visible; set { _visible = value; Header.Visible = value; Ribbon?.TabVisibilityChanged(this); } }
        public bool Selected => Ribbon?.SelectedTab == this;
        public C1Ribbon Ribbon { get; internal set; }
        protected override void Dispose(bool disposing) { if (disposing) Body.Dispose(); base.Dispose(disposing); }
    }

    public class RibbonTabCollection : Collection<RibbonTab>
    {
        readonly C1Ribbon _ribbon;
        internal RibbonTabCollection(C1Ribbon r) { _ribbon = r; }
        protected override void InsertItem(int index, RibbonTab item) { base.InsertItem(index, item); item.Ribbon = _ribbon; _ribbon.TabsChanged(); }
        protected override void RemoveItem(int index) { var t = this[index]; base.RemoveItem(index); t.Ribbon = null; _ribbon.TabsChanged(); }
        protected override void SetItem(int index, RibbonTab item) { RemoveItem(index); InsertItem(index, item); }
        protected override void ClearItems() { while (Count > 0) RemoveItem(Count - 1); }
        public RibbonTab this[string name] => this.FirstOrDefault(t => t.Name == name);
    }

    // ------------------------------------------------------------------ toolbars
    public class RibbonToolBar : Component
    {
        internal readonly List<ToolStripItem> Hosts = new List<ToolStripItem>();
        internal ToolStripItemCollection Strip;
        internal RibbonToolBar() { Items = new RibbonItemCollection(this, null); }
        public RibbonItemCollection Items { get; }
        public string Name { get; set; }
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public string ToolTip { get; set; }
        internal C1Ribbon Ribbon;
    }
    public class RibbonConfigToolBar : RibbonToolBar { }
    public class RibbonTopToolBar : RibbonToolBar { }
    public class RibbonBottomToolBar : RibbonToolBar { }

    /// <summary>Quick access toolbar: ItemLinks.Add shows a button that clicks the linked item.</summary>
    public class RibbonQat : RibbonToolBar
    {
        public RibbonQat() { ItemLinks = new RibbonQatLinkCollection(this); }
        public RibbonQatLinkCollection ItemLinks { get; }
        public new IList<RibbonItem> Items => ItemLinks;
        public event QatItemsChangedEventHandler ItemsChanged;
        internal void RaiseChanged(QatItemAction a, RibbonItem i) { Ribbon?.SyncHeader(); ItemsChanged?.Invoke(this, new QatItemsChangedEventArgs(a, i)); }
    }
    public class RibbonQatLinkCollection : Collection<RibbonItem>
    {
        readonly RibbonQat _qat;
        internal readonly Dictionary<RibbonItem, ToolStripItem> Links = new Dictionary<RibbonItem, ToolStripItem>();
        internal RibbonQatLinkCollection(RibbonQat q) { _qat = q; }
        protected override void InsertItem(int index, RibbonItem item)
        {
            base.InsertItem(index, item);
            var b = new ToolStripButton { DisplayStyle = ToolStripItemDisplayStyle.Image, Image = item.SmallImage ?? item.LargeImage, ToolTipText = item.ToolTip ?? item.Text, Text = item.Text };
            if (b.Image == null) b.DisplayStyle = ToolStripItemDisplayStyle.Text;
            b.Click += (s, e) => { if (item is RibbonButton rb) rb.PerformClick(); else if (item is RibbonToggleButton tb) tb.PerformClick(); else item.Host.PerformClick(); };
            Links[item] = b;
            _qat.RaiseChanged(QatItemAction.Add, item);
        }
        protected override void RemoveItem(int index)
        {
            var item = this[index];
            base.RemoveItem(index);
            if (Links.TryGetValue(item, out var b)) { b.Owner?.Items.Remove(b); Links.Remove(item); }
            _qat.RaiseChanged(QatItemAction.Remove, item);
        }
        protected override void SetItem(int index, RibbonItem item) { RemoveItem(index); InsertItem(index, item); }
    }

    // ------------------------------------------------------------------ the ribbon
    /// <summary>Header strip (application menu, quick access items, tab headers, config items) over the selected tab's groups.</summary>
    public class C1Ribbon : Control, ISupportInitialize
    {
        readonly ToolStrip _header = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Top, CanOverflow = false, RenderMode = ToolStripRenderMode.System };
        readonly Panel _bodyHost = new Panel { Dock = DockStyle.Fill };
        RibbonTab _selected;
        bool _minimized, _popped;
        RibbonApplicationMenu _appMenu;
        RibbonQat _qat;
        RibbonConfigToolBar _config;
        const int BodyHeight = 96;

        public C1Ribbon()
        {
            Tabs = new RibbonTabCollection(this);
            Dock = DockStyle.Top;
            Controls.Add(_bodyHost); Controls.Add(_header);
            Height = _header.Height + BodyHeight;
            _header.MouseClick += (s, e) => OnMouseClick(e);
            _bodyHost.MouseClick += (s, e) => OnMouseClick(new MouseEventArgs(e.Button, e.Clicks, e.X, e.Y + _header.Height, e.Delta));
        }

        public RibbonTabCollection Tabs { get; }
        public int TabPopupWidth { get; set; }
        public C1.Framework.AutoSizeElement AutoSizeElement { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public RibbonQat Qat => QatHolder ?? (QatHolder = new RibbonQat());
        public RibbonApplicationMenu ApplicationMenu => ApplicationMenuHolder;
        public RibbonConfigToolBar ConfigToolBar => ConfigToolBarHolder;

        public RibbonApplicationMenu ApplicationMenuHolder { get => _appMenu; set { _appMenu = value; if (value != null) value.SetOwner(this); SyncHeader(); } }
        public RibbonQat QatHolder { get => _qat; set { _qat = value; if (value != null) value.Ribbon = this; SyncHeader(); } }
        public RibbonConfigToolBar ConfigToolBarHolder { get => _config; set { _config = value; if (value != null) value.Ribbon = this; SyncHeader(); } }
        public RibbonTopToolBar TopToolBarHolder { get; set; }
        public RibbonBottomToolBar BottomToolBarHolder { get; set; }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { SyncHeader(); }

        /// <summary>Rebuilds the header strip in order: application menu, quick access links, tabs, config items.</summary>
        internal void SyncHeader()
        {
            _header.SuspendLayout();
            _header.Items.Clear();
            if (_appMenu != null) _header.Items.Add(_appMenu.Host);
            if (_qat != null) foreach (var l in _qat.ItemLinks) _header.Items.Add(_qat.ItemLinks.Links[l]);
            foreach (var t in Tabs) _header.Items.Add(t.Header);
            if (_config != null)
                foreach (var it in _config.Items) { it.Host.Alignment = ToolStripItemAlignment.Right; it.Host.DisplayStyle = it.Host.Image != null ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.Text; _header.Items.Add(it.Host); }
            _header.ResumeLayout();
        }

        internal void TabsChanged()
        {
            SyncHeader();
            if (_selected == null || !Tabs.Contains(_selected)) SelectedTab = Tabs.FirstOrDefault(t => t.Visible);
        }
        internal void TabVisibilityChanged(RibbonTab t) { if (t == _selected && !t.Visible) SelectedTab = Tabs.FirstOrDefault(x => x.Visible); }

        public RibbonTab SelectedTab
        {
            get => _selected;
            set
            {
                if (_selected == value) return;
                _selected = value;
                _bodyHost.Controls.Clear();
                foreach (var t in Tabs) t.Header.Checked = t == value;
                if (value != null) _bodyHost.Controls.Add(value.Body);
                SelectedTabChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public int SelectedTabIndex { get => _selected == null ? -1 : Tabs.IndexOf(_selected); set => SelectedTab = value >= 0 && value < Tabs.Count ? Tabs[value] : null; }

        internal void TabHeaderClicked(RibbonTab t)
        {
            SelectedTab = t;
            if (_minimized) { _popped = !_popped || true; ApplyHeight(true); }
        }
        internal void ItemClicked(RibbonItem item) { if (_minimized && _popped) { _popped = false; ApplyHeight(false); } }

        /// <summary>Only the header shows while minimized; clicking a tab shows its groups until a command runs.</summary>
        public bool Minimized
        {
            get => _minimized;
            set
            {
                if (_minimized == value) return;
                _minimized = value; _popped = false;
                ApplyHeight(!value);
                MinimizedChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        void ApplyHeight(bool showBody)
        {
            _bodyHost.Visible = showBody;
            Height = _header.Height + (showBody ? BodyHeight : 0);
        }

        internal IEnumerable<RibbonItem> AllItems()
        {
            IEnumerable<RibbonItem> Walk(IEnumerable<RibbonItem> items) => items.SelectMany(i => new[] { i }.Concat(Walk(i.Children)));
            var roots = Tabs.SelectMany(t => t.Groups).SelectMany(g => g.Items).ToList();
            if (_appMenu != null) roots.Add(_appMenu);
            if (_config != null) roots.AddRange(_config.Items);
            return Walk(roots);
        }

        public event EventHandler MinimizedChanged, SelectedTabChanged;
    }

    /// <summary>Status bar with left and right panes of ribbon items.</summary>
    public class C1StatusBar : StatusStrip, ISupportInitialize
    {
        public C1StatusBar()
        {
            Dock = DockStyle.Bottom;
            LeftPaneItems = new RibbonItemCollection(this, Items);
            RightPaneItems = new StatusRightPane(this);
        }
        public RibbonItemCollection LeftPaneItems { get; }
        public RibbonItemCollection RightPaneItems { get; }
        public C1.Framework.AutoSizeElement AutoSizeElement { get; set; }
        public VisualStyle VisualStyle { get; set; }
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }

        class StatusRightPane : RibbonItemCollection
        {
            public StatusRightPane(C1StatusBar bar) : base(bar, bar.Items) { }
            protected override void InsertItem(int index, RibbonItem item) { item.Host.Alignment = ToolStripItemAlignment.Right; base.InsertItem(index, item); }
        }
    }
}
