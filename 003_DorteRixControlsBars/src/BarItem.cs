using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// An item of a bar. It knows its bar, its place in the bar's order, whether it is shown and
    /// enabled, and the graphics items the last layout drew for it. Every property change is
    /// reported through PropertyChanged, which makes the bar lay out again.
    /// </summary>
    [ToolboxItem(false)]
    [DesignTimeVisible(false)]
    public abstract class BarItem : Component, INotifyPropertyChanged
    {
        private string pName = "";
        private int pIndex;
        private bool pVisible = true;
        private bool pEnabled = true;
        private Bar pParent;
        private List<IGraphicsItem> pGraphicsItems = new List<IGraphicsItem>();

        /// <summary>
        /// Set by PrepareForPaste: the next Parent assignment comes from a paste and is skipped.
        /// </summary>
        internal bool pPasteParent;

        #region Public Properties

        /// <summary>
        /// Gets and sets the name of the item. Names are unique within a bar and key the saved layout.
        /// </summary>
        [Category("Design")]
        [Description("The unique name of the item within its bar.")]
        [DefaultValue("")]
        public string Name
        {
            get { return pName; }
            set
            {
                pName = value ?? "";
                RaisePropertyChanged("Name");
            }
        }

        /// <summary>
        /// Gets and sets the position of the item in its bar.
        /// </summary>
        [Category("Layout")]
        [Description("The position of the item in its bar.")]
        [DefaultValue(0)]
        public int Index
        {
            get { return pIndex; }
            set
            {
                pIndex = value;
                RaisePropertyChanged("Index");
            }
        }

        /// <summary>
        /// Gets and sets whether the item is shown on its bar.
        /// </summary>
        [Category("Behavior")]
        [Description("Specifies if the item is shown on its bar.")]
        [DefaultValue(true)]
        public bool Visible
        {
            get { return pVisible; }
            set
            {
                pVisible = value;
                if (pParent != null)
                {
                    pParent.OnItemVisible(this);
                }
                RaisePropertyChanged("Visible");
            }
        }

        /// <summary>
        /// Gets and sets whether the item can be selected.
        /// </summary>
        [Category("Behavior")]
        [Description("Specifies if the item can be selected.")]
        [DefaultValue(true)]
        public bool Enabled
        {
            get { return pEnabled; }
            set
            {
                pEnabled = value;
                if (pParent != null)
                {
                    pParent.OnItemEnabled(this);
                }
                RaisePropertyChanged("Enabled");
            }
        }

        /// <summary>
        /// Gets and sets the bar holding the item.
        /// </summary>
        [Browsable(false)]
        [DefaultValue(null)]
        public virtual Bar Parent
        {
            get { return pParent; }
            set
            {
                pParent = value;
                SetItemImage();
            }
        }

        #endregion

        #region Internal Properties

        /// <summary>
        /// Gets whether the item is selected in the designer.
        /// </summary>
        internal bool DesignTimeSelected
        {
            get
            {
                if (Site == null)
                    return false;
                ISelectionService selectionService = (ISelectionService)Site.GetService(typeof(ISelectionService));
                return (selectionService != null) && selectionService.GetComponentSelected(this);
            }
        }

        /// <summary>
        /// Gets the graphics items drawn for the item by the last layout; the first is its button.
        /// </summary>
        internal IGraphicsItem[] GraphicsItems
        {
            get { return pGraphicsItems.ToArray(); }
        }

        /// <summary>
        /// Gets whether the mouse is over one of the item's graphics items.
        /// </summary>
        internal bool IsHot
        {
            get
            {
                return (pParent != null) && (pParent.HotGraphicsItem != null) && (pParent.HotGraphicsItem.Item == this);
            }
        }

        #endregion

        #region Internal Methods

        internal void AddGraphicsItem(IGraphicsItem graphicsItem)
        {
            pGraphicsItems.Add(graphicsItem);
        }

        /// <summary>
        /// Sets the bar without adding the item to the bar's items (the collection does that).
        /// </summary>
        internal void AttachParent(Bar bar)
        {
            pParent = bar;
            SetItemImage();
        }

        internal void ClearGraphicsItems()
        {
            pGraphicsItems.Clear();
        }

        /// <summary>
        /// Called when the bar finishes its initialisation.
        /// </summary>
        internal virtual void Initialise()
        {
            SetItemImage();
        }

        /// <summary>
        /// Called when the item is deleted in the designer; its drawn elements go with it.
        /// </summary>
        internal virtual void ItemDeletedAtDesignTime()
        {
            ClearGraphicsItems();
        }

        internal void PasteCompleted()
        {
            pPasteParent = false;
        }

        internal void PrepareForPaste()
        {
            pPasteParent = true;
        }

        /// <summary>
        /// Resolves the images the item shows; items without images have nothing to resolve.
        /// </summary>
        internal virtual void SetItemImage()
        {
        }

        protected void RaisePropertyChanged(string propertyName)
        {
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion

        /// <summary>
        /// Occurs when a property of the item is set.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
