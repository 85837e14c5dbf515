using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A bar item that the user clicks: it has text, a tip, a font and an image, and raises Click.
    /// The image is the item's own Image, or the one at ImageIndex or ImageKey in the bar's
    /// ImageList; an index or key wins over Image.
    /// </summary>
    public abstract class BarItemCommand : BarItem
    {
        private string pText = "";
        private string pTip = "";
        private Font pFont;
        private Image pImage;
        private int pImageIndex = -1;
        private string pImageKey = "";

        [NonSerialized]
        private Image pItemImage;

        protected BarItemCommand()
        {
        }

        #region Public Properties

        /// <summary>
        /// Gets and sets the text of the item.
        /// </summary>
        [Category("Appearance")]
        [Description("The text of the item.")]
        [DefaultValue("")]
        [Localizable(true)]
        public string Text
        {
            get { return pText; }
            set
            {
                pText = value ?? "";
                RaisePropertyChanged("Text");
            }
        }

        /// <summary>
        /// Gets and sets the ToolTip text of the item.
        /// </summary>
        [Category("Appearance")]
        [Description("The text of the ToolTip shown when the cursor hovers over the item.")]
        [DefaultValue("")]
        [Localizable(true)]
        public string Tip
        {
            get { return pTip; }
            set
            {
                pTip = value ?? "";
                RaisePropertyChanged("Tip");
            }
        }

        /// <summary>
        /// Gets and sets the font of the item's text. Unset, it is the font of the bar.
        /// </summary>
        [Category("Appearance")]
        [Description("The font of the item's text.")]
        [AmbientValue(null)]
        public Font Font
        {
            get
            {
                if (pFont != null)
                    return pFont;
                if (Parent != null)
                    return Parent.Font;
                return Control.DefaultFont;
            }
            set
            {
                pFont = value;
                RaisePropertyChanged("Font");
            }
        }

        /// <summary>
        /// Gets and sets the image of the item.
        /// </summary>
        [Category("Appearance")]
        [Description("The image of the item.")]
        [DefaultValue(null)]
        public Image Image
        {
            get { return pImage; }
            set
            {
                pImage = value;
                SetItemImage();
                RaisePropertyChanged("Image");
            }
        }

        /// <summary>
        /// Gets and sets the index of the item's image in the bar's ImageList; -1 for none.
        /// </summary>
        [Category("Appearance")]
        [Description("The index of the item's image in the ImageList of the bar.")]
        [DefaultValue(-1)]
        [Editor(typeof(BarItemImageIndexEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(BarItemImageIndexConverter))]
        [RefreshProperties(RefreshProperties.All)]
        public int ImageIndex
        {
            get { return pImageIndex; }
            set
            {
                pImageIndex = value;
                if (value != -1)
                    pImageKey = "";
                SetItemImage();
                RaisePropertyChanged("ImageIndex");
            }
        }

        /// <summary>
        /// Gets and sets the key of the item's image in the bar's ImageList; "" for none.
        /// </summary>
        [Category("Appearance")]
        [Description("The key of the item's image in the ImageList of the bar.")]
        [DefaultValue("")]
        [Editor(typeof(BarItemImageIndexEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(Designers.BarItemImageKeyConverter))]
        [RefreshProperties(RefreshProperties.All)]
        public string ImageKey
        {
            get { return pImageKey; }
            set
            {
                pImageKey = value ?? "";
                if (pImageKey != "")
                    pImageIndex = -1;
                SetItemImage();
                RaisePropertyChanged("ImageKey");
            }
        }

        #endregion

        /// <summary>
        /// Gets the image the item shows.
        /// </summary>
        internal Image ItemImage
        {
            get { return pItemImage; }
        }

        /// <summary>
        /// Raises Click. A null argument is sent as EventArgs.Empty.
        /// </summary>
        internal void FireClickEvent(EventArgs e)
        {
            EventUtilities.FireEvent("Click", Click, this, e ?? EventArgs.Empty);
        }

        internal override void SetItemImage()
        {
            base.SetItemImage();

            pItemImage = pImage;
            ImageList imageList = (Parent != null) ? Parent.ImageList : null;
            if (imageList != null)
            {
                if (pImageIndex >= 0 && pImageIndex < imageList.Images.Count)
                {
                    pItemImage = imageList.Images[pImageIndex];
                }
                else if (pImageKey != "" && imageList.Images.ContainsKey(pImageKey))
                {
                    pItemImage = imageList.Images[pImageKey];
                }
            }
        }

        private bool ShouldSerializeFont()
        {
            return pFont != null;
        }

        private void ResetFont()
        {
            Font = null;
        }

        /// <summary>
        /// Occurs when the item is clicked.
        /// </summary>
        [Category("Action")]
        [Description("Occurs when the item is clicked.")]
        public event EventHandler Click;
    }
}
