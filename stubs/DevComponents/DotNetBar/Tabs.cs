// Stand-in for DevComponents DotNetBar: SuperTabStrip and SuperTabControl, tabs that switch their attached panels.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class SuperTabItem : BaseItem
    {
        Control attached;

        /// <summary>The panel shown while this tab is selected.</summary>
        public Control AttachedControl
        {
            get => attached;
            set
            {
                attached = value;
                if (value is SuperTabControlPanel p && p.TabItem != this) p.TabItem = this;
                (Collection?.Owner as SuperTabStrip)?.ShowAttached();
            }
        }
        public bool CanCustomize { get; set; } = true;
    }

    public class SuperTabControlPanel : Panel
    {
        SuperTabItem item;

        public SuperTabItem TabItem
        {
            get => item;
            set { item = value; if (value != null && value.AttachedControl != this) value.AttachedControl = this; }
        }
    }

    /// <summary>The close and menu buttons of a tab strip.</summary>
    public class SuperTabControlBox : BaseItem
    {
        /// <summary>
        /// CloseBox and MenuBox are plain items that are never shown on this strip, whereas
        /// DotNetBar draws them as the strip's close and tab-list buttons.
        /// </summary>
        public BaseItem CloseBox { get; } = new BaseItem();
        public BaseItem MenuBox { get; } = new BaseItem();
    }

    public class SuperTabStripSelectedTabChangedEventArgs : EventArgs
    {
        public SuperTabStripSelectedTabChangedEventArgs(BaseItem oldValue, BaseItem newValue) { OldValue = oldValue; NewValue = newValue; }
        public BaseItem OldValue { get; }
        public BaseItem NewValue { get; }
    }

    /// <summary>A row (or, aligned Left, a column) of tabs; hidden tabs are not shown.</summary>
    public class SuperTabStrip : ToolStrip, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        SuperTabItem selected;
        int wantedIndex = -1;
        Font tabFont, selectedTabFont;
        eTabStripAlignment alignment;
        eSuperTabLayoutType layoutType;

        public SuperTabStrip()
        {
            GripStyle = ToolStripGripStyle.Hidden;
            Tabs = new SubItemsCollection(this);
            Tabs.Changed += (s, e) => ShowTabs();
        }

        public SubItemsCollection Tabs { get; }
        public SuperTabControlBox ControlBox { get; } = new SuperTabControlBox();
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public bool AutoSelectAttachedControl { get; set; } = true;
        public bool ContainerControlProcessDialogKey { get; set; }
        /// <summary>
        /// ReorderTabsEnabled is only stored here and tabs cannot be dragged, whereas in DotNetBar
        /// it lets the user drag tabs into a new order.
        /// </summary>
        public bool ReorderTabsEnabled { get; set; }
        /// <summary>
        /// TabCloseButtonHot is only stored; this stub draws no close buttons on its tabs.
        /// </summary>
        public Image TabCloseButtonHot { get; set; }
        /// <summary>
        /// TabStyle is only stored here and every tab is drawn as a plain ToolStrip button, whereas
        /// in DotNetBar it selects how the tabs are drawn.
        /// </summary>
        public eSuperTabStyle TabStyle { get; set; }
        public Font TabFont { get => tabFont; set { tabFont = value; ShowSelection(); } }
        public Font SelectedTabFont { get => selectedTabFont; set { selectedTabFont = value; ShowSelection(); } }
        public eTabStripAlignment TabAlignment { get => alignment; set { alignment = value; SetLayout(); } }
        public eSuperTabLayoutType TabLayoutType { get => layoutType; set { layoutType = value; SetLayout(); } }

        public event EventHandler<SuperTabStripSelectedTabChangedEventArgs> SelectedTabChanged;

        public SuperTabItem SelectedTab
        {
            get => selected;
            set
            {
                if (value == selected) return;
                var old = selected;
                selected = value;
                ShowSelection();
                ShowAttached();
                SelectedTabChanged?.Invoke(this, new SuperTabStripSelectedTabChangedEventArgs(old, value));
            }
        }

        public int SelectedTabIndex
        {
            get => selected == null ? -1 : Tabs.IndexOf(selected);
            set { wantedIndex = value; if (value >= 0 && value < Tabs.Count) SelectedTab = Tabs[value] as SuperTabItem; }
        }

        void SetLayout() =>
            LayoutStyle = alignment == eTabStripAlignment.Left ? ToolStripLayoutStyle.VerticalStackWithOverflow
                        : layoutType == eSuperTabLayoutType.MultiLine ? ToolStripLayoutStyle.Flow : ToolStripLayoutStyle.HorizontalStackWithOverflow;

        void ShowTabs()
        {
            ItemView.Fill(Items, Tabs, false);
            foreach (ToolStripItem view in Items)
                if (view.Tag is SuperTabItem) view.Click += (s, e) => SelectedTab = (SuperTabItem)((ToolStripItem)s).Tag;
            if (selected == null || !Tabs.Contains(selected))
                SelectedTab = (wantedIndex >= 0 && wantedIndex < Tabs.Count ? Tabs[wantedIndex] : Tabs.FirstOrDefault(t => t.Visible) ?? Tabs.FirstOrDefault()) as SuperTabItem;
            else ShowSelection();
        }

        void ShowSelection()
        {
            foreach (var view in Items.OfType<ToolStripButton>())
            {
                view.Checked = view.Tag != null && view.Tag == selected;
                view.Font = (view.Checked ? selectedTabFont : tabFont) ?? Font;
            }
        }

        /// <summary>Shows the selected tab's attached control and hides the other tabs' controls.</summary>
        internal void ShowAttached()
        {
            if (!AutoSelectAttachedControl) return;
            foreach (var tab in Tabs.OfType<SuperTabItem>())
                if (tab.AttachedControl != null) tab.AttachedControl.Visible = tab == selected;
        }
    }

    /// <summary>A tab strip over the panels (SuperTabControlPanel) of its tabs.</summary>
    public class SuperTabControl : Control, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        readonly SuperTabStrip strip = new SuperTabStrip { Dock = DockStyle.Top };

        public SuperTabControl()
        {
            Controls.Add(strip);
            strip.Tabs.Removed += tab => { if (tab is SuperTabItem t && t.AttachedControl != null) Controls.Remove(t.AttachedControl); };
        }

        public SubItemsCollection Tabs => strip.Tabs;
        public SuperTabControlBox ControlBox => strip.ControlBox;
        public SuperTabItem SelectedTab { get => strip.SelectedTab; set => strip.SelectedTab = value; }
        public int SelectedTabIndex { get => strip.SelectedTabIndex; set => strip.SelectedTabIndex = value; }
        public Font TabFont { get => strip.TabFont; set => strip.TabFont = value; }
        public Font SelectedTabFont { get => strip.SelectedTabFont; set => strip.SelectedTabFont = value; }
        public bool ReorderTabsEnabled { get => strip.ReorderTabsEnabled; set => strip.ReorderTabsEnabled = value; }
        public eSuperTabStyle TabStyle { get => strip.TabStyle; set => strip.TabStyle = value; }
        public eSuperTabLayoutType TabLayoutType { get => strip.TabLayoutType; set => strip.TabLayoutType = value; }
        public bool TabsVisible { get => strip.Visible; set => strip.Visible = value; }

        /// <summary>Adds a tab with a new empty panel at the given position.</summary>
        public SuperTabItem CreateTab(string text, int insertPosition)
        {
            var tab = new SuperTabItem { Text = text };
            var panel = new SuperTabControlPanel { Dock = DockStyle.Fill };
            Controls.Add(panel);
            panel.TabItem = tab;
            Tabs.Insert(Math.Max(0, Math.Min(insertPosition, Tabs.Count)), tab);
            return tab;
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            // Docked last-to-first: the strip, at the back, takes the top and the panels fill the rest.
            if (e.Control != strip) { strip.SendToBack(); strip.ShowAttached(); }
        }
    }
}
