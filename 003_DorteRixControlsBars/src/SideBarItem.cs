using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Xml.Serialization;

using DorteRix.Controls.Bars.Designers;

namespace DorteRix.Controls.Bars
{
	public class SideBarItemEventArgs
	{
		private SideBarItem pItem;
        public SideBarItem Item
		{
			get {return pItem;}
		}
		internal SideBarItemEventArgs(SideBarItem item)
		{
			pItem = item;
		}
	}

	/// <summary>
	/// A button on a sidebar.
	/// </summary>
    [Designer(typeof(SideBarItemDesigner))]
    public class SideBarItem : BarItemCommand
    {
		private System.Drawing.Color pButtonForeColor = Color.Empty;
		private System.Drawing.Color pButtonBackColor = Color.Empty;
		private Image                pImageSmall;
		private Control              pControl;
		private Panel                pInternalPanel;

        [NonSerialized]
        private Image                pItemSmallImage;

		#region Constructors
		/// <summary>
		/// Initialise a new instance of the SideBarItem class.
		/// </summary>
		public SideBarItem()
		{
		}
		/// <summary>
		/// Initialise a new instance of the SideBarItem class.
		/// </summary>
		/// <param name="text">The text for the item.</param>
		/// <param name="image">The image for the item.</param>
		public SideBarItem(string text, System.Drawing.Image image) : this()
		{
			Text = text;
			Image = image;
		}
		/// <summary>
		/// Initialise a new instance of the SideBarItem class.
		/// </summary>
		/// <param name="name">Unique name that can be used to look up item at run-time.</param>
		/// <param name="text">The text for the item.</param>
		/// <param name="image">The image for the item.</param>
		public SideBarItem(string name, string text, System.Drawing.Image image) : this()
		{
			Name = name;
			Text = text;
			Image = image;
		}
		/// <summary>
		/// Initialise a new instance of the SideBarItem class.
		/// </summary>
		/// <param name="name">Unique name that can be used to look up item at run-time.</param>
		/// <param name="text">The text for the item.</param>
		/// <param name="imageIndex">The index of the image for the item in the define ImageList.</param>
		public SideBarItem(string name, string text, int imageIndex) : this()
		{
			Name = name;
			Text = text;
			ImageIndex = imageIndex;
        }
		#endregion // Constructors

		#region Public Properties
		/// <summary>
		/// Gets and sets the back colour of the button.
		/// </summary>
		[Category("Appearance")]
		[Description("The background colour of the button.")]
		[AmbientValue(typeof(Color), "Empty")]
		public Color ButtonBackColor
		{
			// Parent must be a SideBar or null; the cast throws otherwise. Color.Empty means
			// inherit from the sidebar.
			get {SideBar sideBar = (SideBar)Parent;
				if (pButtonBackColor == Color.Empty && sideBar != null)
				{
					return sideBar.ButtonBackColor;
				}
				return pButtonBackColor;}
			set {pButtonBackColor = value;
				RaisePropertyChanged("ButtonBackColor");
			}
		}
		/// <summary>
		/// Gets and sets the foreground colour of the button.
		/// </summary>
		[Category("Appearance")]
		[Description("The colour of the text on the button.")]
		[AmbientValue(typeof(Color), "Empty")]
		public Color ButtonForeColor
		{
			// Color.Empty means inherit the sidebar's fore colour.
			get {SideBar sideBar = (SideBar)Parent;
				if (pButtonForeColor == Color.Empty && sideBar != null)
				{
					return sideBar.ButtonForeColor;
				}
				return pButtonForeColor;}
			set {pButtonForeColor = value;
				RaisePropertyChanged("ButtonForeColor");
			}
		}
		/// <summary>
		/// Gets and sets the control that will be displayed when the item is select.
		/// </summary>
		[Category("Behavior")]
		[Description("The control displayed when the button is selected.")]
		[DefaultValue(null)]
		public Control Control
		{
			get {return pControl;}
			// The parent bar and its form are rejected because Initialise hides the linked
			// control, which would hide them too.
			set {if (value != null && Parent != null && (value == Parent))
				{
					throw new System.ApplicationException("The SideBarItem cannot be linked to its Parent through the Control property.");
				}
				if (value != null && Parent != null && (value == Parent.FindForm()))
				{
					throw new System.ApplicationException("The SideBarItem cannot be linked to the Form through the Control property.");
				}
				pControl = value;
				RaisePropertyChanged("Control");}
		}
 		/// <summary>
		/// Gets and sets the small image to use when the item is displayed on the footer.
		/// </summary>
		[Category("Appearance")]
		[Description("The small image displayed when the button is on the SideBar footer.")]
		[DefaultValue(null)]
		public Image ImageSmall
		{
			get {return pImageSmall;}
			set {pImageSmall = value;
				// Refreshes the cached small image so the new value takes effect.
				SetItemSmallImage();
				RaisePropertyChanged("ImageSmall");}
		}
		/// <summary>
		/// Gets and sets the panel the SideBarItem will use as its internal panel.
		/// </summary>
		[Browsable(false)]
		public Panel InternalPanel
		{
			get {return pInternalPanel;}
			// The old panel is passed so it can be removed from the parent's controls.
			set {AttachInternalPanel(pInternalPanel, value);
				RaisePropertyChanged("InternalPanel");}
		}
		[Browsable(false)]
		public override Bar Parent
		{
			get {return base.Parent;}
			// pPasteParent is one-shot: it skips this assignment entirely and is cleared for the
			// next one.
			set {if (pPasteParent)
				{
					pPasteParent = false; // Would normally call raise events in set but not this time because the parent is set through AddRange
				}
				else
				{
					// Remove from previous parent
					SideBar previousParent = (SideBar)Parent;
					if (previousParent != null)
					{
						previousParent.Items.Remove(this);
					}
					// Set new parent
					base.Parent = value;
					SetItemSmallImage();
					// Same panel as old and new, so it is removed from the new parent's controls
					// and added back once.
					AttachInternalPanel(InternalPanel, InternalPanel);
					SideBar sideBar = (SideBar)Parent;
					if (sideBar != null)
					{
						sideBar.Items.Add(this);
					}
					RaisePropertyChanged("Parent");
				}}
		}
        internal Image ItemSmallImage
        {
            get 
            {
                // With no small image resolved, the normal item image is used.
                if (pItemSmallImage == null)
                {
                    return ItemImage;
                }
                return pItemSmallImage;
            }
        }
		#endregion // Public Properties

		#region Methods (non-public)
        private void AttachInternalPanel(Panel originalPanel, Panel newPanel)
        {
            pInternalPanel = newPanel;
            // Before the parent is initialised the panel is only stored; it is not added to or
            // removed from Controls.
            if (Parent != null && Parent.Initialised)
            {
                if (originalPanel != null)
                {
                    Parent.Controls.Remove(originalPanel);
                }
                if (newPanel != null)
                {
                    Parent.Controls.Add(newPanel);
                }
            }
        }
        internal override void Initialise()
        {
            base.Initialise();
            SetItemSmallImage();
            if (InternalPanel != null)
            {
                // Linked panel and control start hidden.
                InternalPanel.Visible = false;
            }
            if (Control != null)
            {
                Control.Visible = false;
            }
        }
        internal override void ItemDeletedAtDesignTime()
        {
            base.ItemDeletedAtDesignTime();
            // Show the Control
            if (Control != null)
            {
                // Initialise hid the control, so it is shown again to avoid leaving it invisible
                // after the item is deleted.
                Control.Show();
            }
        }
        internal override void SetItemImage()
        {
            base.SetItemImage();
            // An index or key makes the small image come from the sidebar's ImageSmallList. The
            // field is set directly, so no property change is raised.
            if (ImageIndex != -1 || ImageKey != "")
            {
                // Reset small image
                pImageSmall = null;
            }
            SetItemSmallImage();
        }
        /// <summary>
        /// Order of precedence: explicit ImageSmall, then ImageSmallList by index, then by key.
        /// Without a parent the cache is left as it was.
        /// </summary>
        private void SetItemSmallImage()
        {
            SideBar sideBar = (SideBar)Parent;
            if (sideBar != null)
            {
                pItemSmallImage = null;
                if (ImageSmall != null)
                {
                    pItemSmallImage = ImageSmall;
                    return;
                }
                if (sideBar.ImageSmallList != null && sideBar.ImageSmallList.Images.Count > 0)
                {
                    if (ImageIndex != -1)
                    {
                        // Uses the same index as the large image list; an index beyond
                        // ImageSmallList's count throws ArgumentOutOfRangeException.
                        pItemSmallImage = sideBar.ImageSmallList.Images[ImageIndex];
                    }
                    else if (ImageKey != "")
                    {
                        // A key not present in the list yields null, which falls back to the large
                        // image.
                        pItemSmallImage = sideBar.ImageSmallList.Images[ImageKey];
                    }
                }
            }
        }
        /// <summary>
        /// Only explicitly set colours are written to designer code; Empty stays inherited.
        /// </summary>
        private bool ShouldSerializeButtonBackColor()
        {
            return pButtonBackColor != Color.Empty;
        }
        private bool ShouldSerializeButtonForeColor()
        {
            return pButtonForeColor != Color.Empty;
        }
        #endregion // Methods (non-public)
    }
}
