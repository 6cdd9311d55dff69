// Stand-in for the commercial control suite's types used by this project: the bar (a tool strip) and its items.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>Items of a bar or of an item container; every change lays the owning bar out again.</summary>
    public class BaseItemCollection : Collection<BaseItem>
    {
        private readonly Action changed;

        internal BaseItemCollection(Action changed)
        {
            this.changed = changed;
        }

        public void AddRange(BaseItem[] items)
        {
            foreach (BaseItem item in items)
                Add(item);
        }

        protected override void InsertItem(int index, BaseItem item)
        {
            base.InsertItem(index, item);
            changed();
        }

        protected override void SetItem(int index, BaseItem item)
        {
            base.SetItem(index, item);
            changed();
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            changed();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            changed();
        }
    }

    /// <summary>An item of a bar, shown by the tool strip item it owns.</summary>
    public abstract class BaseItem : Component
    {
        internal readonly ToolStripItem Item;

        internal BaseItem(ToolStripItem item)
        {
            Item = item;
        }

        public string Name
        {
            get { return Item.Name; }
            set { Item.Name = value; }
        }

        public string Text
        {
            get { return Item.Text; }
            set { Item.Text = value; }
        }

        internal virtual void AddTo(ToolStripItemCollection items, Bar bar)
        {
            items.Add(Item);
        }
    }

    public class ButtonItem : BaseItem
    {
        public ButtonItem() : base(new ToolStripButton())
        {
            Item.Click += (s, e) => OnClick(e);
        }

        public event EventHandler Click;

        protected virtual void OnClick(EventArgs e)
        {
            EventHandler h = Click;
            if (h != null)
                h(this, e);
        }

        public Image Image
        {
            get { return Item.Image; }
            set { Item.Image = value; }
        }

        // The tool strip button shows image and text, the only style used.
        public eButtonStyle ButtonStyle { get; set; }
    }

    public class LabelItem : BaseItem
    {
        public LabelItem() : base(new ToolStripLabel())
        {
        }

        public int PaddingLeft
        {
            get { return Item.Padding.Left; }
            set { Item.Padding = new Padding(value, Item.Padding.Top, Item.Padding.Right, Item.Padding.Bottom); }
        }

        public int PaddingRight
        {
            get { return Item.Padding.Right; }
            set { Item.Padding = new Padding(Item.Padding.Left, Item.Padding.Top, value, Item.Padding.Bottom); }
        }

        /// <summary>A fixed width; the label no longer sizes itself to its text.</summary>
        public int Width
        {
            get { return Item.Width; }
            set
            {
                Item.AutoSize = false;
                Item.Width = value;
            }
        }

        /// <summary>
        /// SingleLineColor and Stretch are only kept and change nothing shown in this stub, unlike
        /// DotNetBar, where Stretch lets the label take up the bar's free width.
        /// </summary>
        public Color SingleLineColor { get; set; }
        public bool Stretch { get; set; }
    }

    /// <summary>A group of items: shown as a separator followed by its sub-items.</summary>
    public class ItemContainer : BaseItem
    {
        private readonly ElementStyle backgroundStyle = new ElementStyle();
        private readonly ElementStyle titleStyle = new ElementStyle();
        private Bar bar;

        /// <summary>
        /// Unlike DotNetBar, whose ItemContainer lays its sub-items out inside its own box, this
        /// stub shows only a separator and adds the sub-items flat into the owning bar's strip
        /// right after it.
        /// </summary>
        public ItemContainer() : base(new ToolStripSeparator())
        {
            SubItems = new BaseItemCollection(() => { if (bar != null) bar.LayoutItems(); });
        }

        public BaseItemCollection SubItems { get; private set; }
        public ElementStyle BackgroundStyle { get { return backgroundStyle; } }
        public ElementStyle TitleStyle { get { return titleStyle; } }

        internal override void AddTo(ToolStripItemCollection items, Bar bar)
        {
            this.bar = bar;
            base.AddTo(items, bar);
            foreach (BaseItem item in SubItems)
                item.AddTo(items, bar);
        }
    }

    /// <summary>A tool strip that shows its items; placed where Location and Size say unless docked.</summary>
    public class Bar : ToolStrip, ISupportInitialize
    {
        public Bar()
        {
            Dock = DockStyle.None;
            AutoSize = false;
            GripStyle = ToolStripGripStyle.Hidden;
            Items = new BaseItemCollection(LayoutItems);
        }

        public new BaseItemCollection Items { get; private set; }

        internal void LayoutItems()
        {
            base.Items.Clear();
            foreach (BaseItem item in Items)
                item.AddTo(base.Items, this);
        }

        public int PaddingTop
        {
            get { return Padding.Top; }
            set { Padding = new Padding(Padding.Left, value, Padding.Right, Padding.Bottom); }
        }

        public int PaddingBottom
        {
            get { return Padding.Bottom; }
            set { Padding = new Padding(Padding.Left, Padding.Top, Padding.Right, value); }
        }

        /// <summary>
        /// These settings are only kept and change nothing in how the strip is drawn or laid out
        /// here, whereas DotNetBar applies them, for example ItemSpacing as the gap between items.
        /// </summary>
        public bool AntiAlias { get; set; }
        public bool CanDockDocument { get; set; }
        public bool RoundCorners { get; set; }
        public int ItemSpacing { get; set; }
        public eBarType BarType { get; set; }
        public eGrabHandleStyle GrabHandleStyle { get; set; }
        public eDotNetBarStyle Style { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}
