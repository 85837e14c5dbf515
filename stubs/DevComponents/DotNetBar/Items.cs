// Stand-in for DevComponents DotNetBar: items (ButtonItem, LabelItem ...) and the bars and panels that show them.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>An item shown on a bar, panel, tab strip or menu.</summary>
    [ToolboxItem(false), DesignTimeVisible(false)]
    public class BaseItem : Component
    {
        string text = "", tooltip = "";
        bool enabled = true, visible = true, beginGroup;
        Image image;
        eItemAlignment alignment;

        public BaseItem() { SubItems = new SubItemsCollection(this); }

        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public object CommandParameter { get; set; }
        public bool GlobalItem { get; set; } = true;
        public SubItemsCollection SubItems { get; }
        public virtual string Text { get => text; set { text = value ?? ""; OnChanged(); } }
        public string Tooltip { get => tooltip; set { tooltip = value ?? ""; OnChanged(); } }
        public bool Enabled { get => enabled; set { enabled = value; OnChanged(); } }
        public bool Visible { get => visible; set { visible = value; OnChanged(); } }
        public bool BeginGroup { get => beginGroup; set { beginGroup = value; OnChanged(); } }
        public Image Image { get => image; set { image = value; OnChanged(); } }
        public eItemAlignment ItemAlignment { get => alignment; set { alignment = value; OnChanged(); } }

        /// <summary>The collection that holds this item.</summary>
        internal SubItemsCollection Collection { get; set; }
        internal event EventHandler Changed;
        protected void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);

        public event EventHandler Click;
        internal void PerformClick() => OnClick(EventArgs.Empty);
        protected virtual void OnClick(EventArgs e) => Click?.Invoke(this, e);

        public override string ToString() => Markup.Strip(Text);
    }

    /// <summary>The items of a container or the sub items of an item.</summary>
    public class SubItemsCollection : Collection<BaseItem>
    {
        public SubItemsCollection(object owner) { Owner = owner; }
        internal object Owner { get; }
        internal event EventHandler Changed;
        internal event Action<BaseItem> Removed;

        public void AddRange(BaseItem[] items) { foreach (var i in items) Add(i); }

        protected override void InsertItem(int index, BaseItem item) { base.InsertItem(index, item); item.Collection = this; Changed?.Invoke(this, EventArgs.Empty); }
        protected override void SetItem(int index, BaseItem item) { RemoveItem(index); InsertItem(index, item); }
        protected override void RemoveItem(int index)
        {
            var item = this[index];
            base.RemoveItem(index);
            if (item.Collection == this) item.Collection = null;
            Removed?.Invoke(item);
            Changed?.Invoke(this, EventArgs.Empty);
        }
        protected override void ClearItems() { while (Count > 0) RemoveItem(Count - 1); }
    }

    public class ButtonItem : BaseItem
    {
        bool isChecked;
        eButtonStyle buttonStyle;
        eImagePosition imagePosition;
        Size fixedSize;

        public ButtonItem() { }
        public ButtonItem(string name, string text) { Name = name; Text = text; }

        public bool AutoCheckOnClick { get; set; }
        public bool AutoExpandOnClick { get; set; }
        /// <summary>Checking one button unchecks the others of its group in the same collection.</summary>
        public string OptionGroup { get; set; } = "";
        public eButtonStyle ButtonStyle { get => buttonStyle; set { buttonStyle = value; OnChanged(); } }
        public eImagePosition ImagePosition { get => imagePosition; set { imagePosition = value; OnChanged(); } }
        public Size FixedSize { get => fixedSize; set { fixedSize = value; OnChanged(); } }
        public Size Size { get => fixedSize; set => FixedSize = value; }

        public event EventHandler CheckedChanged;
        public bool Checked
        {
            get => isChecked;
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                if (value && !string.IsNullOrEmpty(OptionGroup) && Collection != null)
                    foreach (var other in Collection.OfType<ButtonItem>().Where(b => b != this && b.OptionGroup == OptionGroup).ToList())
                        other.Checked = false;
                OnChanged();
                CheckedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public void RecalcSize() => OnChanged();

        protected override void OnClick(EventArgs e)
        {
            if (AutoCheckOnClick) Checked = string.IsNullOrEmpty(OptionGroup) ? !Checked : true;
            base.OnClick(e);
        }
    }

    public class LabelItem : BaseItem
    {
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
        public Font Font { get; set; }
        public int PaddingLeft { get; set; }
        public int PaddingTop { get; set; }
        public int PaddingRight { get; set; }
        public int PaddingBottom { get; set; }
        public eBorderSide BorderSide { get; set; }
        public eBorderType BorderType { get; set; }
        /// <summary>
        /// BorderSide, BorderType and Stretch are only stored. The tool strip label that ItemView
        /// makes for this item gets no border and is not stretched, while DotNetBar draws the
        /// chosen border and stretches the label when asked.
        /// </summary>
        public bool Stretch { get; set; }
        public StringAlignment TextAlignment { get; set; }
    }

    /// <summary>
    /// ItemView shows this as a tool strip button with no progress drawing, while DotNetBar draws a
    /// circular progress indicator.
    /// </summary>
    public class CircularProgressItem : BaseItem { }

    /// <summary>A command shown as a button (e.g. on a TaskDialog); Executed is raised when it is used.</summary>
    public class Command : Component
    {
        public string Name { get; set; } = "";
        public string Text { get; set; } = "";
        public Image Image { get; set; }
        public event EventHandler Executed;
        internal void Execute() => Executed?.Invoke(this, EventArgs.Empty);
    }

    /// <summary>Shows items as Windows Forms tool strip and menu items, kept in step with the items.</summary>
    static class ItemView
    {
        public static void Fill(ToolStripItemCollection target, SubItemsCollection items, bool inMenu)
        {
            foreach (var old in target.Cast<ToolStripItem>().ToList()) old.Dispose();
            target.Clear();
            foreach (var item in items)
            {
                // Every item after the first gets a separator, shown while the item is visible and begins a group.
                var group = target.Count > 0 ? new ToolStripSeparator() : null;
                if (group != null) target.Add(group);
                target.Add(Create(item, inMenu, group));
            }
        }

        static ToolStripItem Create(BaseItem item, bool inMenu, ToolStripSeparator group)
        {
            ToolStripItem view;
            if (item is LabelItem) view = new ToolStripLabel();
            else if (item.SubItems.Count > 0)
            {
                var drop = inMenu ? new ToolStripMenuItem()
                         : item is ButtonItem b && !b.AutoExpandOnClick ? new ToolStripSplitButton() : (ToolStripDropDownItem)new ToolStripDropDownButton();
                Fill(drop.DropDownItems, item.SubItems, true);
                drop.DropDownOpening += (s, e) => Fill(drop.DropDownItems, item.SubItems, true);
                view = drop;
            }
            else view = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            if (view is ToolStripSplitButton split) split.ButtonClick += (s, e) => item.PerformClick();
            else if (!(view is ToolStripLabel)) view.Click += (s, e) => item.PerformClick();
            view.ImageScaling = ToolStripItemImageScaling.None;
            view.Tag = item;
            Sync(item, view, group);
            EventHandler changed = (s, e) => Sync(item, view, group);
            item.Changed += changed;
            view.Disposed += (s, e) => item.Changed -= changed;
            return view;
        }

        static void Sync(BaseItem item, ToolStripItem view, ToolStripSeparator group)
        {
            if (group != null) group.Available = item.Visible && item.BeginGroup;
            view.Name = item.Name;
            view.Text = Markup.Strip(item.Text);
            view.Image = item.Image;
            view.Enabled = item.Enabled;
            view.Available = item.Visible;
            view.ToolTipText = item.Tooltip;
            view.Alignment = item.ItemAlignment == eItemAlignment.Far ? ToolStripItemAlignment.Right : ToolStripItemAlignment.Left;
            if (item is ButtonItem b)
            {
                if (view is ToolStripButton tb) tb.Checked = b.Checked;
                if (view is ToolStripMenuItem mi) mi.Checked = b.Checked;
                view.DisplayStyle = b.ButtonStyle == eButtonStyle.ImageAndText || b.Image == null || view is ToolStripMenuItem
                    ? ToolStripItemDisplayStyle.ImageAndText : ToolStripItemDisplayStyle.Image;
                view.TextImageRelation = b.ImagePosition == eImagePosition.Top ? TextImageRelation.ImageAboveText
                    : b.ImagePosition == eImagePosition.Bottom ? TextImageRelation.TextAboveImage
                    : b.ImagePosition == eImagePosition.Right ? TextImageRelation.TextBeforeImage : TextImageRelation.ImageBeforeText;
                view.AutoSize = b.FixedSize.IsEmpty;
                if (!b.FixedSize.IsEmpty) view.Size = b.FixedSize;
            }
            if (item is LabelItem l)
            {
                if (!l.ForeColor.IsEmpty) view.ForeColor = l.ForeColor;
                if (!l.BackColor.IsEmpty) view.BackColor = l.BackColor;
                if (l.Font != null) view.Font = l.Font;
                view.Padding = new Padding(l.PaddingLeft, l.PaddingTop, l.PaddingRight, l.PaddingBottom);
                view.TextAlign = l.TextAlignment == StringAlignment.Far ? ContentAlignment.MiddleRight
                    : l.TextAlignment == StringAlignment.Center ? ContentAlignment.MiddleCenter : ContentAlignment.MiddleLeft;
                view.AutoSize = true;
            }
            (view.Owner?.Parent as ItemPanel)?.Fit(view);
        }
    }

    /// <summary>A control that shows its Items on a tool strip.</summary>
    public abstract class ItemStripHost : Control
    {
        protected readonly ToolStrip Strip = new ToolStrip { Dock = DockStyle.Fill, GripStyle = ToolStripGripStyle.Hidden };

        protected ItemStripHost()
        {
            Items = new SubItemsCollection(this);
            Items.Changed += (s, e) => { ItemView.Fill(Strip.Items, Items, false); OnItemsShown(); };
            Controls.Add(Strip);
        }

        public SubItemsCollection Items { get; }
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public virtual eDotNetBarStyle Style { get; set; }
        public bool ContainerControlProcessDialogKey { get; set; }
        /// <summary>
        /// This is only stored, so items cannot be dragged here. DotNetBar lets the user drag items
        /// when it is true.
        /// </summary>
        public bool DragDropSupport { get; set; }
        public string LicenseKey { get; set; } = "";
        protected virtual void OnItemsShown() { }
    }

    /// <summary>A panel of items in a row or, with LayoutOrientation Vertical, a column of full-width items.</summary>
    public class ItemPanel : ItemStripHost
    {
        eOrientation orientation;

        public eOrientation LayoutOrientation
        {
            get => orientation;
            set
            {
                orientation = value;
                Strip.LayoutStyle = value == eOrientation.Vertical ? ToolStripLayoutStyle.VerticalStackWithOverflow : ToolStripLayoutStyle.HorizontalStackWithOverflow;
                OnItemsShown();
            }
        }
        /// <summary>
        /// This is only stored, and the strip never becomes scrollable. In DotNetBar, a true value
        /// lets the panel scroll items that do not fit.
        /// </summary>
        public bool AutoScroll { get; set; }
        public bool ReserveLeftSpace { get; set; }

        /// <summary>The first checked button, or null.</summary>
        public ButtonItem GetChecked() => Items.OfType<ButtonItem>().FirstOrDefault(b => b.Checked);

        protected override void OnResize(EventArgs e) { base.OnResize(e); OnItemsShown(); }

        protected override void OnItemsShown() { foreach (ToolStripItem view in Strip.Items) Fit(view); }

        /// <summary>Vertical: stretches an item to the panel's width at its natural height (measured again whenever its item changes).</summary>
        internal void Fit(ToolStripItem view)
        {
            if (orientation != eOrientation.Vertical || view is ToolStripSeparator) return;
            var height = view.AutoSize ? view.GetPreferredSize(Size.Empty).Height : view.Height;
            view.AutoSize = false;
            view.TextAlign = view.ImageAlign = ContentAlignment.MiddleLeft;
            view.Size = new Size(Math.Max(10, ClientSize.Width - Strip.Padding.Horizontal - 4), height);
        }
    }

    public class Bar : ItemStripHost, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public bool AntiAlias { get; set; }
        public eBarType BarType { get; set; }
        public int ItemSpacing { get; set; }
        public bool Stretch { get; set; }
    }

    public class RibbonBar : ItemStripHost
    {
        public bool AutoOverflowEnabled { get => Strip.CanOverflow; set => Strip.CanOverflow = value; }
        public bool AutoSizeItems { get; set; }
        public ElementStyle BackgroundMouseOverStyle { get; } = new ElementStyle();
        public ElementStyle TitleStyle { get; } = new ElementStyle();
        public ElementStyle TitleStyleMouseOver { get; } = new ElementStyle();
        /// <summary>
        /// This is only stored, and no title is drawn. DotNetBar shows the RibbonBar's title when
        /// it is true.
        /// </summary>
        public bool TitleVisible { get; set; }
    }
}
