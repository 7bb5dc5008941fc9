// Stand-in for ComponentOne Ribbon (C1.Win.C1Ribbon): status bar, menus, buttons and toggle buttons, shown as ToolStrip items.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Ribbon
{
    public enum VisualStyle { Custom, Office2007Blue, Office2007Black, Office2007Silver, Office2010Blue, Office2010Black, Office2010Silver }

    public abstract class RibbonItem : Component
    {
        string _text = "";
        Image _image;
        bool _enabled = true, _visible = true;
        /// <summary>
        /// Each item is shown through one WinForms ToolStripItem, built on first use and kept in
        /// step by Sync; ComponentOne's ribbon items are drawn by the ribbon or status bar control
        /// itself, not as ToolStrip items.
        /// </summary>
        internal ToolStripItem Ts;

        public string Text { get => _text; set { _text = value ?? ""; Sync(); } }
        public Image SmallImage { get => _image; set { _image = value; Sync(); } }
        public bool Enabled { get => _enabled; set { _enabled = value; Sync(); } }
        public bool Visible { get => _visible; set { _visible = value; Sync(); } }
        public event EventHandler Click;

        internal ToolStripItem Item(bool inMenu)
        {
            if (Ts == null)
            {
                Ts = Create(inMenu);
                Ts.Click += (s, e) => OnClick();
            }
            Sync();
            return Ts;
        }

        internal abstract ToolStripItem Create(bool inMenu);
        protected virtual void OnClick() => Click?.Invoke(this, EventArgs.Empty);

        internal virtual void Sync()
        {
            if (Ts == null) return;
            if (!(Ts is ToolStripSeparator)) { Ts.Text = _text; Ts.Image = _image; }
            Ts.Enabled = _enabled;
            Ts.Visible = _visible;
        }
    }

    public class RibbonButton : RibbonItem
    {
        internal override ToolStripItem Create(bool inMenu) => inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
    }

    // Two states; each change of Pressed (by code or by a click) raises PressedChanged.
    public class RibbonToggleButton : RibbonItem
    {
        bool _pressed;
        public bool Pressed
        {
            get => _pressed;
            set
            {
                if (_pressed == value) return;
                _pressed = value;
                Sync();
                PressedChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public event EventHandler PressedChanged;
        protected override void OnClick() { Pressed = !Pressed; base.OnClick(); }
        internal override ToolStripItem Create(bool inMenu) => inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
        internal override void Sync()
        {
            base.Sync();
            if (Ts is ToolStripMenuItem m) m.Checked = _pressed;
            else if (Ts is ToolStripButton b) b.Checked = _pressed;
        }
    }

    public class RibbonLabel : RibbonItem
    {
        internal override ToolStripItem Create(bool inMenu) => new ToolStripStatusLabel();
    }

    public class RibbonSeparator : RibbonItem
    {
        internal override ToolStripItem Create(bool inMenu) => new ToolStripSeparator();
    }

    public class RibbonMenu : RibbonItem
    {
        public RibbonMenu() { Items = new RibbonItemCollection(() => (Ts as ToolStripDropDownItem)?.DropDownItems, () => 0, true); }
        public RibbonItemCollection Items { get; }

        internal override ToolStripItem Create(bool inMenu)
        {
            var d = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            foreach (var i in Items) d.DropDownItems.Add(i.Item(true));
            return d;
        }
    }

    // Keeps the ToolStrip items of its owner in step; an index past the end appends.
    public class RibbonItemCollection : Collection<RibbonItem>
    {
        readonly Func<ToolStripItemCollection> _target;
        readonly Func<int> _offset;
        readonly bool _inMenu;
        internal RibbonItemCollection(Func<ToolStripItemCollection> target, Func<int> offset, bool inMenu) { _target = target; _offset = offset; _inMenu = inMenu; }

        public new void Insert(int index, RibbonItem item) => base.Insert(Math.Max(0, Math.Min(index, Count)), item);

        protected override void InsertItem(int index, RibbonItem item)
        {
            base.InsertItem(index, item);
            _target()?.Insert(_offset() + index, item.Item(_inMenu));
        }
        protected override void RemoveItem(int index)
        {
            var ts = this[index].Ts;
            base.RemoveItem(index);
            if (ts != null) _target()?.Remove(ts);
        }
        protected override void SetItem(int index, RibbonItem item) { RemoveItem(index); InsertItem(index, item); }
        protected override void ClearItems() { while (Count > 0) RemoveItem(Count - 1); }
    }

    // A status bar with a left and a right pane of ribbon items.
    public class C1StatusBar : StatusStrip, ISupportInitialize
    {
        readonly ToolStripStatusLabel _spring = new ToolStripStatusLabel { Spring = true };
        public C1StatusBar()
        {
            Items.Add(_spring);
            LeftPaneItems = new RibbonItemCollection(() => Items, () => 0, false);
            RightPaneItems = new RibbonItemCollection(() => Items, () => LeftPaneItems.Count + 1, false);
        }
        public RibbonItemCollection LeftPaneItems { get; }
        public RibbonItemCollection RightPaneItems { get; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
