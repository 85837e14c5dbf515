using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.IO;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// A collapsible vertical stack of buttons below a panel. Each button includes text, an image, and shows a different panel.
	/// </summary>
	[DefaultEvent("ItemSelected")]
	[Description("A collapsible vertical stack of buttons below a panel. Each button includes text, an image, and shows a different panel.")]
	[Designer(typeof(SideBarDesigner))]
	public class SideBar : Bar
	{

		#region Construction, Destruction

		/// <summary>
		/// The default width of the sidebar.
		/// </summary>
		internal const int DefaultWidth = 200;
		
		/// <summary>
		/// The default ToolTip text for the collapse button.
		/// </summary>
		private const string TipCollapseDefault = "Minimize the Navigation Pane";

		/// <summary>
		/// The default ToolTip text for the expand button.
		/// </summary>
		private const string TipExpandDefault = "Expand the Navigation Pane";
		
		/// <summary>
		/// The default ToolTip text for the menu button.
		/// </summary>
		private const string TipMenuDefaultDefault = "Configure buttons";

		/// <summary>
		/// The width of the menu button.
		/// </summary>
		internal const int MenuButtonWidth = 20;

		/// <summary>
		/// The width and height of the images in the button.
		/// </summary>
		internal const int ImageDimension = 16;

		/// <summary>
		/// The margin between elements in the button.
		/// </summary>
		internal const int InternalMargin = 5;
		
		/// <summary>
		/// The height of the footer.
		/// </summary>
		internal const int FooterHeight = 35;

		/// <summary>
		/// The width and height of the expand and collapse buttons.
		/// </summary>
		internal const int ExpandCollapseButtonSize = 18;

		/// <summary>
		/// The height of the size bar that allows the user to show more or fewer buttons.
		/// </summary>
		private const int pSizeBarHeight = 9;

		#endregion

		#region Fields

		/// <summary>
		/// The container of components.
		/// </summary>
		private IContainer components;

		/// <summary>
		/// The style of the sidebar
		/// </summary>
		private SideBarStyle pStyle = SideBarStyle.Office2007;

		/// <summary>
		/// The alignment of text and image on sidebar buttons.
		/// </summary>
		private TextImageRelation pTextImageRelation = TextImageRelation.ImageBeforeText;

		/// <summary>
		/// The alignment of text on sidebar buttons.
		/// </summary>
		private ContentAlignment pTextAlign = ContentAlignment.MiddleLeft;

		/// <summary>
		/// The alignment of image on sidebar buttons.
		/// </summary>
		private ContentAlignment pImageAlign = ContentAlignment.MiddleLeft;

		/// <summary>
		/// The ToolTip text of the collapse button.
		/// </summary>
		private string pTipCollapse = TipCollapseDefault;

		/// <summary>
		/// The ToolTip text of the expand button.
		/// </summary>
		private string pTipExpand = TipExpandDefault;

		/// <summary>
		/// The ToolTip text of the menu button.
		/// </summary>
		private string pTipMenuButton = TipMenuDefaultDefault;

		/// <summary>
		/// Stores if the SideBar has a menu.
		/// </summary>
		private bool pHasMenu = true;

		/// <summary>
		/// The collection of SideBar buttons.
		/// </summary>
		private BarItemCollection<SideBarItem> pItems;

		/// <summary>
		/// Specifies if the sidebar is collapsed.
		/// </summary>
		private bool pCollapsed;

		/// <summary>
		/// Stores whether the SideBar can be collapsed.
		/// </summary>
		private bool pCollapsible = true;

		/// <summary>
		/// Specifies if the InternalPanel is displayed when the navigation pane of the collapsed bar is clicked.
		/// </summary>
		private bool pShowCollapsedPanelWhenClicked = true;

		/// <summary>
		/// Stores the configuration load and save options.
		/// </summary>
		private bool pLoadConfiguration;

		/// <summary>
		/// The navigation pane window.
		/// </summary>
		/// <remarks>The navigation pane reference does not need to be serialized.</remarks>
		[NonSerialized] private SideBarPanelHostWindow pNavigationPaneWindow;

		#region SideBarItem parameters

		/// <summary>
		/// The ImageList containing the small button images.
		/// </summary>
		private ImageList pImageSmallList;

		/// <summary>
		/// The colour of the sizebar and sizebar title.
		/// </summary>
		private Color pColor = Color.FromArgb(173, 209, 255);

		/// <summary>
		/// The colour of the title text.
		/// </summary>
		private Color pTitleForeColor = Color.FromArgb(21, 66, 139);
		
		/// <summary>
		/// The font to display for the title text.
		/// </summary>
		private Font pTitleFont;

		/// <summary>
		/// The alignment of title text on sidebar buttons.
		/// </summary>
		private HorizontalAlignment pTitleTextAlign;

		/// <summary>
		/// The background colour of non-selected sidebar buttons.
		/// </summary>
		private Color pButtonBackColor = Color.FromArgb(173, 209, 255);
		
		/// <summary>
		/// The foreground colour of non-selected sidebar buttons.
		/// </summary>
		private Color pButtonForeColor = Color.FromArgb(32, 77, 137);

		/// <summary>
		/// The colour of the background of the collapse/expand buttons when the mouse is hot tracking them.
		/// </summary>
		private Color pHotTrackBackColor = Color.FromArgb(255, 215, 103);

		/// <summary>
		/// The colour of the background of the collapse/expand buttons when the mouse is pressing them.
		/// </summary>
		private Color pPressedBackColor = Color.FromArgb(251, 140, 60);
		
		/// <summary>
		/// The background colour hot sidebar buttons.
		/// </summary>
		private Color pButtonHotTrackBackColor = Color.FromArgb(255, 215, 103);

		/// <summary>
		/// The foreground colour hot sidebar buttons.
		/// </summary>
		private Color pButtonHotTrackForeColor = Color.FromArgb(32, 77, 137);
		
		/// <summary>
		/// The colour of the background of the sidebar buttons when pressed.
		/// </summary>
		private Color pButtonPressedBackColor = Color.FromArgb(251, 140, 60);

		/// <summary>
		/// The colour of the foreground of the sidebar buttons when pressed.
		/// </summary>
		private Color pButtonPressedForeColor = Color.FromArgb(32, 77, 126);

		/// <summary>
		/// The background colour of checked sidebar buttons.
		/// </summary>
		private Color pButtonCheckedBackColor = Color.FromArgb(255, 171, 63);
		
		/// <summary>
		/// The foreground colour of checked sidebar buttons.
		/// </summary>
		private Color pButtonCheckedForeColor = Color.FromArgb(0, 0, 20);

		#endregion

		#region Layout

		/// <summary>
		/// The width of the SideBar when expanded.
		/// </summary>
		private int pExpandedWidth = DefaultWidth;

		/// <summary>
		/// The desired number of buttons in the button stack.
		/// </summary>
		private int pRequiredNumberOfStackButtons = 5;

		/// <summary>
		/// The number of buttons in the button stack.
		/// </summary>
		private int pActualNumberOfStackButtons;


		/// <summary>
		/// Stores the reset state of the sidebarr items.
		/// </summary>
		private List<BarItemResetState> pSideBarItemResetStates;
		#endregion

		#region Pre-Calculated Layout Rectangles

		#region Bounds

		/// <summary>
		/// The bounds of the entire sidebar, including borders
		/// </summary>
		private Rectangle pSideBarBounds;

		/// <summary>
		/// The bounds of the title area.
		/// </summary>
		private Rectangle pTitleBounds;

		/// <summary>
		/// The bounds of the title text.
		/// </summary>
		private Rectangle pTitleTextBounds;

		/// <summary>
		/// The bounds of the footer area.
		/// </summary>
		private Rectangle pFooterBounds;

		/// <summary>
		/// The bounds of the menu size bar.
		/// </summary>
		private Rectangle pSizeBarBounds;

		/// <summary>
		/// The bounds of the InternalPanel panel.
		/// </summary>
		private Rectangle pPanelBounds;
		
		#endregion

		private int pSideBarButtonHeight;

		private int pMaximumNumberOfPanelButtons;

		private int pNumberOfVisibleFooterButtons;


		private Color pBorderColor;
		/// <summary>
		/// The border colour.
		/// </summary>
		internal Color BorderColor
		{
			get { return pBorderColor; }
		}

		private Pen pBorderPen;
		/// <summary>
		/// The pen used to draw a border around the SideBar.
		/// </summary>
		internal Pen BorderPen
		{
			get { return pBorderPen; }
		}

		private int pButtonStackTop;

		private Color pButtonSeparatorColor;

		/// <summary>
		/// The colour of the line at the top of the sidebar.
		/// </summary>
		private Color pLightColor;

		/// <summary>
		/// The colour of the line at the bottom of the sidebar.
		/// </summary>
		private Color pDarkColor;

		/// <summary>
		/// The width of the collapsed sidebar.
		/// </summary>
		private int pCollapsedWidth;

		#endregion

		#region Data Storage

		/// <summary>
		/// Stores the size state of the SideBar.
		/// </summary>
		private BarSizeState pBarSizeState;

		/// <summary>
		/// The list of items in the SideBar that are visible.
		/// </summary>
		private List<SideBarItem> pVisibleItems = new List<SideBarItem>();

		#endregion

		#region Other Elements

		/// <summary>
		/// The menu.
		/// </summary>
		private ContextMenuStrip pSideBarMenu;

		/// <summary>
		/// Allows the parent form to be accessed to retrieve form closing messages.
		/// </summary>
		private ParentFormEventGenerator pParentFormEventGenerator;

		#endregion

		/// <summary>
		/// The object responsible for drawing the SideBar.
		/// </summary>
		private ISideBarVisualiser pSideBarVisualiser = new SideBarVisualiserOffice2007();

		/// <summary>
		/// Specifies if the component is a least partly visible. Used to layout and paint the sidebar.
		/// </summary>
		private bool pSideBarVisible;

		/// <summary>
		/// The position on the sidebar where the menu is displayed.
		/// </summary>
		/// <remarks>Used to show the menu.</remarks>
		private Point pMenuPosition;

		/// <summary>
		/// Creates an instance of the sidebar class.
		/// </summary>
		public SideBar()
		{
			SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			UpdateStyles();
			InitializeComponent();

			pParentFormEventGenerator = new ParentFormEventGenerator(this, new EventHandler(OnParentFormLoad), new FormClosingEventHandler(OnParentFormClosing));

			// While Initialised is false, ProcessOnLayout, OnSizeChanged and OnPaint do nothing.
			// This keeps the property setters called below from laying out a half-built control.
			Initialised = false;

			pBarSizeState = BarSizeState.Expanded;
			pItems = new BarItemCollection<SideBarItem>(this);

			// Item changes relayout the bar, which rebuilds the visible list and button counts.
			if (pItems != null) pItems.Changed += OnItemsChanged;

			pSideBarItemResetStates = new List<BarItemResetState>();
			

			InitialiseMenu();

			// Initialise styleable properties
			ResetTitleFont();
			pTextAlign = ContentAlignment.MiddleLeft;
			pImageAlign = ContentAlignment.MiddleLeft;
			pTextImageRelation = TextImageRelation.ImageBeforeText;

			Width = DefaultWidth;
			// This runs while Items is still empty, so the width reflects only padding and the
			// title button. LayoutSideBar recomputes it once items exist.
			pCollapsedWidth = CalculateCollapsedWidth(InternalMargin);

			Initialised = true;
		}

		#endregion

		#region Add All Items to Menu

		/// <summary>
		/// Builds the submenu containing items that are accessible through the stack of buttons.
		/// </summary>
		private void AddAllItemsToVisibleMenu()
		{
			ContextMenuStrip showButtonsMenu = new ContextMenuStrip();

			foreach (SideBarItem item in Items)
			{
				ToolStripMenuItem menuItem = new ToolStripMenuItem(item.Text, item.ItemSmallImage);
				menuItem.Checked = item.Visible;
				menuItem.Tag = item;
				menuItem.Click += OnItemVisibilityToggled;
				showButtonsMenu.Items.Add(menuItem);
			}

			((ToolStripMenuItem) pSideBarMenu.Items[3]).DropDown = showButtonsMenu;
		}
		#endregion

		#region Append Inaccesible Items to Menu

		/// <summary>
		/// Appends to the menu any items that do not currently have buttons on the sidebar.
		/// </summary>
		private void AppendInaccessibleItems()
		{
			// Visible items past the stack and footer buttons have no button on the bar. For
			// example, with 9 visible items, 5 stack buttons and 2 footer buttons, items 7 and 8
			// are reachable only from here.
			if (VisibleItems.Count > (ActualNumberOfStackButtons + NumberOfVisibleFooterButtons))
			{
				pSideBarMenu.Items.Add(new ToolStripSeparator());
				for (int i = ActualNumberOfStackButtons + NumberOfVisibleFooterButtons; i < VisibleItems.Count; i++)
				{
					ToolStripMenuItem item = new ToolStripMenuItem(VisibleItems[i].Text, VisibleItems[i].ItemSmallImage);
					item.Checked = (SelectedItem == VisibleItems[i]);
					item.Tag = VisibleItems[i];
					item.Click += OnItemSelectedOnMenu;
					pSideBarMenu.Items.Add(item);
				}
			}
		}
		#endregion

		#region Calculation Methods

		#region Button Height

		/// <summary>
		/// Calculate the standard height of the sidebar buttons.
		/// </summary>
		private int CalculateButtonsHeight(int margin)
		{
			int height;

			// Calculate height when expanded
			int tallestImage = 0;
			int tallestText = 0;
			// The minimum is one image plus a margin on each side: 5 + 16 + 5 = 26 pixels.
			int tallestButton = margin + ImageDimension + margin;	// Minimum height

			foreach (SideBarItem item in Items)
			{
				// Check height of image
				tallestImage = Math.Max(item.ItemImage != null ? item.ItemImage.Height : 0, tallestImage);

				// Check height of font
				Size imageSize = Size.Empty;
				if (item.ItemImage != null) imageSize = item.ItemImage.Size;

				tallestText = Math.Max(LayoutUtility.CalculateTextHeight(this, TextImageRelation, false, ExpandedWidth, InternalMargin, item.Font, imageSize, item.Text), tallestText);
			}

			if ((TextImageRelation == TextImageRelation.ImageAboveText) || (TextImageRelation == TextImageRelation.TextAboveImage))
			{
				// Stacked layouts add the image and text heights. For example, with margin 5, a
				// 16-pixel image and 15-pixel text, the height is 5+16+5+15+5 = 46. Side-by-side
				// layouts use the taller of the two: 5+16+5 = 26.
				height = margin + tallestImage + margin + tallestText + margin;
			}
			else
			{
				height = margin + Math.Max(tallestImage, tallestText) + margin;
			}

			// Check minimum height
			if (height < tallestButton) height = tallestButton;

			return height;
		}
		#endregion
		#region Collapsed Width

		/// <summary>
		/// Calculates the width of the collapsed sidebar.
		/// </summary>
		private int CalculateCollapsedWidth(int margin)
		{
			int borderWidth = 0;															// Overall border width
			int maxButtonImageWidth = GetMaxButtonImageWidth();							// The width of the widest image on the butons
			// With zero padding, the title needs 1+5+18+5+1 = 30 pixels. A widest image of 16
			// needs 1+5+16+5+1 = 28, so the collapsed width is 30. The larger of the two values
			// wins.
			int titleWidth = this.Padding.Left + 1 + margin + ExpandCollapseButtonSize + margin + 1 + this.Padding.Right;	// Width of sum of elements in title bar

			borderWidth = this.Padding.Left + 1 + margin + maxButtonImageWidth + margin + 1 + this.Padding.Right;

			if (borderWidth < titleWidth) borderWidth = titleWidth;

			return borderWidth;
		}
		#endregion

		#endregion

		#region Close Navigation Pane Window
		/// <summary>
		/// Closes the navigation pane window.
		/// </summary>
		public void CloseNavigationPaneWindow()
		{
			if ((pNavigationPaneWindow != null) && (pNavigationPaneWindow.Visible))
			{
				pNavigationPaneWindow.Close();
			}
		}
		#endregion

		#region Collapse

		/// <summary>
		/// Collapses the sidebar.
		/// </summary>
		public void Collapse()
		{
			if ((Collapsible) && (!Collapsed))
			{		// The sidebar is not collapsed
				
				EventArgs e = new EventArgs();

				// The flag is set before the width changes, so the layout triggered by the resize
				// uses the collapsed path. OnSizeChanged sees the Collapsing state and does not
				// record this width as the expanded width.
				pCollapsed = true;
				pBarSizeState = BarSizeState.Collapsing;

				// Raise the BarCollapsing event

				if (!DesignMode)
				{
					EventUtilities.FireEvent("BarCollapsing", BarCollapsing, this, e);
				}

				// Setting Width to its current value does not resize, so layout is requested
				// explicitly to redraw in the new state.
				if (Width != pCollapsedWidth)
				{
					Width = pCollapsedWidth;
				}
				else
				{
					PerformLayout();
				}
				
				// The state becomes Collapsed only after the resize. From then on, OnSizeChanged
				// forces any later width change back to pCollapsedWidth.
				pBarSizeState = BarSizeState.Collapsed;

				// Raise the BarCollapsed event

				if (!DesignMode)
				{
					EventUtilities.FireEvent("BarCollapsed", BarCollapsed, this, e);
				}

				if (DesignMode)
				{
					// Get reference to design time selection service
					ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
					if (selectionService != null)
					{
						// Update the panel , if any, in the property browser
						DesignerSupport.RefreshComponentSection(this, selectionService);

						if ((SelectedItem != null) && (SelectedItem.InternalPanel != null) && selectionService.GetComponentSelected(SelectedItem.InternalPanel))
						{
							IComponent[] components = {SelectedItem.InternalPanel};
							selectionService.SetSelectedComponents(components, SelectionTypes.Remove);
						}
					}
				}
			}
		}
		#endregion

		#region Configure
		/// <summary>
		/// Shows the configuration dialog.
		/// </summary>
		public void Configure()
		{
			SideBarConfigurationDialog sideBarConfigurationDialog = new SideBarConfigurationDialog(this);
			sideBarConfigurationDialog.ShowDialog();
			// The modal dialog is finished once ShowDialog returns, so it is disposed right away.
			sideBarConfigurationDialog.Dispose();
		}
		#endregion

		#region Create Bar Item Drag Behavior

		/// <summary>
		/// Create the drag behaviour if the specified graphics item supports it.
		/// </summary>
		internal override IDragBehavior CreateBarItemDragBehavior(IGraphicsItem graphicsItem)
		{
			// Only buttons that stand for items can be dragged. The header, menu and size bar get
			// no item drag behaviour.
			if ((graphicsItem is SideBarButtonCollapsed) || (graphicsItem is SideBarButtonExpanded) || (graphicsItem is SideBarFooterButton))
			{
				return new SideBarItemDragBehavior(this);
			}
			return null;
		}
		#endregion

		#region Dispose

		/// <summary>
		/// Dispose of the components.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && (components != null))
				{
					components.Dispose();
				}

				base.Dispose(disposing);
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}
		#endregion

		#region Expand

		/// <summary>
		/// Expands the sidebar.
		/// </summary>
		public void Expand()
		{
			if (Collapsed)
			{		// The sidebar is not expanded

				EventArgs e = new EventArgs();
				// pCollapsed is cleared before the resize so that layout and OnSizeChanged treat
				// this as an expansion. The Expanding state keeps the transitional width from
				// being stored as pExpandedWidth.
				pCollapsed = false;
				pBarSizeState = BarSizeState.Expanding;

				// Raise the BarExpanding event

				if (!DesignMode)
				{
					EventUtilities.FireEvent("BarExpanding", BarExpanding, this, e);
				}

				if (Width != pExpandedWidth)
				{
					Width = ExpandedWidth;
				}
				else
				{
					PerformLayout();
				}

				pBarSizeState = BarSizeState.Expanded;

				// Raise the BarExpanded event

				if (!DesignMode)
				{
					EventUtilities.FireEvent("BarExpanded", BarExpanded, this, e);
				}
				
				if (DesignMode)
				{
					// Update the panel , if any, in the property browser
					DesignerSupport.RefreshComponentSection(this);
				}
			}
		}
		#endregion

		#region Get Item Bounds

		/// <summary>
		/// Gets the bounds of the specfied item.
		/// </summary>
		internal override Rectangle GetItemBounds(BarItem item)
		{
			SideBarItem sideBarItem = (SideBarItem) item;
			foreach (SideBarItem member in pVisibleItems)
			{
				if ((member == sideBarItem) && (sideBarItem.GraphicsItems.Length > 0))
				{      // It is one and is instantiated   
					return sideBarItem.GraphicsItems[0].Bounds;
				}
			}

			return Rectangle.Empty;
		}
		#endregion

		#region Get Item Drop Index

		/// <summary>
		/// Gets the index of the specfied item.
		/// </summary>
		internal override int GetItemDropIndex(Point pt)
		{
			// Drops are placed on the footer only when some visible items lie beyond the stack.
			// Otherwise the point is treated as a drop into the stack body.
			if ((FooterBounds.Contains(pt)) && (ActualNumberOfStackButtons < pVisibleItems.Count))
			{
				return GetItemDropIndexOnFooter(pt);
			}
			else
			{
				return GetItemDropIndexOnBody(pt);
			}
		}

		/// <summary>
		/// Gets the index of the drop position when it is in the body of the sidebar.
		/// </summary>
		private int GetItemDropIndexOnBody(Point pt)
		{
			int computedDropIndex = 0;

			if (ActualNumberOfStackButtons > 0)
			{
				int[] yMid = new int[ActualNumberOfStackButtons];

				for (int i = 0; i < ActualNumberOfStackButtons; i++)
				{
					SideBarItem sideBarItem = pVisibleItems[i];
					// Each button's vertical midpoint splits it into halves. A point in the lower
					// half drops after the button. For example, a button from 100 to 126 has a
					// midpoint of 113.
					yMid[i] = (sideBarItem.GraphicsItems[0].Bounds.Top + sideBarItem.GraphicsItems[0].Bounds.Bottom) / 2;
				}

				int item;
				// The loop body is empty on purpose: it counts the midpoints at or above pt.Y,
				// which gives the insert index from 0 to ActualNumberOfStackButtons.
				for (item = 0; (item < ActualNumberOfStackButtons) && (pt.Y >= yMid[item]); item++) ;
				computedDropIndex = item;
			}
			return computedDropIndex;
		}

		/// <summary>
		/// Gets the index of the drop position when it is in the footer of the sidebar.
		/// </summary>
		private int GetItemDropIndexOnFooter(Point pt)
		{
			int[] xMid = new int[NumberOfVisibleFooterButtons];

			for (int i = 0; i < NumberOfVisibleFooterButtons; i++)
			{
				SideBarItem sideBarItem = pVisibleItems[i + ActualNumberOfStackButtons]; ;
				xMid[i] = (sideBarItem.GraphicsItems[0].Bounds.Left + sideBarItem.GraphicsItems[0].Bounds.Right) / 2;
			}

			// The default is the slot after the last footer button. It is kept when the point is
			// right of every footer button's midpoint.
			int computedDropIndex = ActualNumberOfStackButtons + NumberOfVisibleFooterButtons;
			int i1 = 0;
			while (i1 < NumberOfVisibleFooterButtons)
			{
				if (pt.X >= xMid[i1])
				{
					i1++;
				}
				else
				{
					computedDropIndex = i1 + ActualNumberOfStackButtons;
					break;
				}
			}

			return computedDropIndex;
		}
		#endregion

		#region Get Max Button Image Width

		/// <summary>
		/// Gets the width of the widest image contained in the buttons.
		/// </summary>
		private int GetMaxButtonImageWidth()
		{
			int maxWidth = 0;

			foreach (SideBarItem item in Items)
			{
				maxWidth = Math.Max(item.ItemImage != null ? item.ItemImage.Width : 0, maxWidth);
			}

			return maxWidth;
		}
		#endregion

		#region Gray Hidden SideBar Items

		/// <summary>
		/// Gray all hidden buttons.
		/// </summary>
		private void GrayHiddenSideBarItems(PaintEventArgs e)
		{
			// Create a brush that will gray buttons.
			Brush grayBrush = new SolidBrush(Color.FromArgb(75, Color.Gray));

			foreach (SideBarItem item in VisibleItems)
			{
				if ((!item.Visible) && (item.GraphicsItems.Length > 0))
				{
					e.Graphics.FillRectangle(grayBrush, item.GraphicsItems[0].Bounds);
				}
			}
		}
		#endregion

		#region Initialisation

		/// <summary>
		/// Initialises the control.
		/// </summary>
		internal override void InitialiseControl()
		{
			base.InitialiseControl();

			BarSizeState expandedState = Collapsed ? BarSizeState.Collapsed : BarSizeState.Expanded;
			this.pBarSizeState = expandedState;

			foreach (SideBarItem item in Items)
			{
				item.Initialise();
			}

			// Items are sorted by index before the reset state is stored, so the stored order
			// matches the displayed order.
			Items.SortOnIndex();
			StoreResetState();

			// Select the first visible button if one exists
			foreach (SideBarItem item in Items)
			{
				// The first item that is both visible and enabled is selected. With none, the
				// selection is left unchanged.
				if (item.Visible && item.Enabled)
				{
					this.SelectedItem = item;
					break;
				}
			}
		}
		#endregion

		#region Initialise Menu
		/// <summary>
		/// Initialises the menu that is shown when the user clicks on the menu button.
		/// </summary>
		private void InitialiseMenu()
		{
			pSideBarMenu = new ContextMenuStrip();
			pSideBarMenu.Opening += OnMenuOpening;

			ToolStripMenuItem showMoreButtonsMenuItem = new ToolStripMenuItem("Show &More Buttons");
			ToolStripMenuItem showFewerButtonsMenuItem = new ToolStripMenuItem("Show Fe&wer Buttons");
			ToolStripMenuItem sideBarOptionsMenuItem = new ToolStripMenuItem("Side Bar Options ...");
			ToolStripMenuItem showButtonsMenuItem = new ToolStripMenuItem("&Add or Remove Buttons");

			Assembly assembly = Assembly.GetAssembly(GetType());
			Stream imageStream = assembly.GetManifestResourceStream(GetType().Namespace + ".Resources.UpArrow.png");
			if (imageStream != null) showMoreButtonsMenuItem.Image = System.Drawing.Image.FromStream(imageStream);

			imageStream = assembly.GetManifestResourceStream(GetType().Namespace + ".Resources.DownArrow.png");
			if (imageStream != null) showFewerButtonsMenuItem.Image = System.Drawing.Image.FromStream(imageStream);

			pSideBarMenu.Items.Add(showMoreButtonsMenuItem);
			pSideBarMenu.Items.Add(showFewerButtonsMenuItem);
			pSideBarMenu.Items.Add(sideBarOptionsMenuItem);
			pSideBarMenu.Items.Add(showButtonsMenuItem);

			// Hook up event handlers
			sideBarOptionsMenuItem.Click += OnMenuOptions;
			showMoreButtonsMenuItem.Click += OnMenuShowMoreButtons;
			showFewerButtonsMenuItem.Click += OnMenuShowFewerButtons;
		}
		#endregion

		#region Initialise Component

		/// <summary>
		///  Required method for Designer support - do not modify
		///  the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();

			// Set the default size
			Size = new Size(DefaultWidth, 250);
		}
		#endregion

		#region Item from Point
		/// <summary>
		/// If point is over a SideBar item, the SideBarItem is returned otherwise null.
		/// </summary>
		public override BarItem ItemFromPoint(Point point)
		{
			foreach (SideBarItem item in pVisibleItems)
			{
				if (item.GraphicsItems.Length > 0)
				{
					if (item.GraphicsItems[0].Bounds.Contains(point)) return item;
				}
			}
			return null;
		}
		#endregion

		#region Layout Button

		#region Collapsed

		/// <summary>
		/// Performs the graphical layout of the collapsed buttons onto the sidebar.
		/// </summary>
		private void LayoutButtonCollapsed(Rectangle buttonBounds, SideBarItem item, ControlSurfaceState currentState)
		{
			Rectangle imageBounds = Rectangle.Empty;
			if (item.ItemImage != null)
			{
				SideBarButtonCollapsed.LayoutButton(buttonBounds, item, out imageBounds);
			}

			ControlSurfaceItemColor foreColor = new ControlSurfaceItemColor(item.ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, currentState);
			ControlSurfaceItemColor backColor = new ControlSurfaceItemColor(item.ButtonBackColor, ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, currentState);

			SideBarButton button = new SideBarButtonCollapsed(this, item, buttonBounds, imageBounds, foreColor, backColor);
			item.AddGraphicsItem(button);
			GraphicsItems.Add(button);
		}
		#endregion
		#region Expanded

		/// <summary>
		/// Performs the graphical layout of the expanded button onto the sidebar.
		/// </summary>
		private void LayoutButtonExpanded(Rectangle buttonBounds, SideBarItem item, ControlSurfaceState currentState)
		{
			Rectangle imageBounds;
			Rectangle textBounds;
			ControlSurfaceItemColor foreColor = new ControlSurfaceItemColor(item.ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, currentState);
			ControlSurfaceItemColor backColor = new ControlSurfaceItemColor(item.ButtonBackColor, ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, currentState);

			SideBarButtonExpanded.LayoutButton(buttonBounds, this, item, out imageBounds, out textBounds);

			SideBarButton button = new SideBarButtonExpanded(this, item, buttonBounds, imageBounds, textBounds, foreColor, backColor);
			item.AddGraphicsItem(button);
			GraphicsItems.Add(button);
		}
		#endregion
		#endregion
		#region Layout Buttons
		/// <summary>
		/// Performs the graphical layout of the buttons onto the sidebar.
		/// </summary>
		private void LayoutButtons()
		{
			this.pSideBarButtonHeight = CalculateButtonsHeight(InternalMargin);		// Calculates the height needed to display the button contents.


			// Calculate the maximum number of buttons that can fit in the stack
			int sideBarBodyHeight = SideBarBounds.Height - TitleBounds.Height - FooterBounds.Height - pSizeBarHeight;
			int spacing = 1;
			this.pMaximumNumberOfPanelButtons = sideBarBodyHeight / (pSideBarButtonHeight + spacing);

			// Calculate the actual number of buttons based on visible items, number of buttons that will fit, and user
			// specified absolute number of buttons.
			pActualNumberOfStackButtons = RequiredNumberOfStackButtons;
			// The stack is the smallest of the requested count, the count that fits and the number
			// of visible items. It is never more than pVisibleItems.Count, so indexing
			// pVisibleItems below stays in range.
			if (pActualNumberOfStackButtons > pMaximumNumberOfPanelButtons) pActualNumberOfStackButtons = pMaximumNumberOfPanelButtons;
			if (pActualNumberOfStackButtons > pVisibleItems.Count) pActualNumberOfStackButtons = pVisibleItems.Count;
			//*************************
			// Paint the buttons
			//*************************
			pButtonStackTop = FooterBounds.Top - ((ActualNumberOfStackButtons * SideBarButtonHeight) + ((ActualNumberOfStackButtons - 1) * spacing));
			int top = pButtonStackTop;
			for (int i = 0; i < ActualNumberOfStackButtons; i++)
			{
				SideBarItem item = pVisibleItems[i];
				Rectangle buttonBounds = new Rectangle(SideBarBounds.Left + 1, top, SideBarBounds.Width - 2, SideBarButtonHeight);
				ControlSurfaceState currentState = (SelectedItem == item) ? ControlSurfaceState.Checked : ControlSurfaceState.Cold;

				if (!Collapsed)
				{
					LayoutButtonExpanded(buttonBounds, item, currentState);
				}
				else
				{
					LayoutButtonCollapsed(buttonBounds, item, currentState);
				}

				// Separators go only between buttons, so n buttons get n - 1 separators.
				if (i < (pActualNumberOfStackButtons - 1))
				{
					// Allows us to recognise the divider shim between buttons.
					SideBarButtonSeparator separator = new SideBarButtonSeparator(this, null,
						new Rectangle(SideBarBounds.Left + 1, buttonBounds.Bottom, SideBarBounds.Width - 3, 1), pButtonSeparatorColor);

					GraphicsItems.Add(separator);
				}

				top += (SideBarButtonHeight + spacing);
			}
		}
		#endregion

		#region Layout Size Bar
		/// <summary>
		/// Layout the sizing bar that sits between the button stack and the footer.
		/// </summary>
		private void LayoutButtonStackSizeBar()
		{
			pSizeBarBounds = new Rectangle(SideBarBounds.Left + 1, pButtonStackTop - pSizeBarHeight, SideBarBounds.Width - 2, pSizeBarHeight);

			SideBarButtonStackSizeBarDragBehavior buttonStackSizeBarDragBehavior = new SideBarButtonStackSizeBarDragBehavior(this);
			// The size bar gets its own drag behaviour, separate from item drags, which lets the
			// user resize the stack.
			SideBarButtonStackSizeBar buttonStackSizeBar = new SideBarButtonStackSizeBar(this, null, pSizeBarBounds, Color, pBorderColor, buttonStackSizeBarDragBehavior);

			GraphicsItems.Add(buttonStackSizeBar);
		}
		#endregion

		#region Layout Collapsed Panel Pane
		/// <summary>
		/// Layout the collapsed panel pane.
		/// </summary>
		private void LayoutCollapsedPanelPane()
		{
			ControlSurfaceItemColor foreColor = new ControlSurfaceItemColor(ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, ControlSurfaceState.Cold);
			ControlSurfaceItemColor backColor = new ControlSurfaceItemColor(Color, ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, ControlSurfaceState.Cold);

			SideBarCollapsedPanel panel = new SideBarCollapsedPanel(this, pPanelBounds, foreColor, backColor);

			// Index 1 places the panel right after the expand button, which LayoutHeader added at
			// 0, and ahead of every button. A collapsed bar is always collapsible, because
			// Collapse requires it and ProcessSetCollapsable expands a bar that stops being
			// collapsible.
			GraphicsItems.Insert(1, panel);
		}
		#endregion

		#region Layout Footer

		/// <summary>
		/// Layout the footer.
		/// </summary>
		private void LayoutFooter()
		{
			// The footer is dropped when the space left under the title is shorter than its
			// 35-pixel height. The stack and size bar then measure from an empty rectangle.
			if (pSideBarBounds.Height - pTitleBounds.Height < FooterHeight)
			{
				pFooterBounds = Rectangle.Empty;
			}
			else
			{
				pFooterBounds = new Rectangle(pSideBarBounds.Left + 1, pSideBarBounds.Bottom - FooterHeight,
					pSideBarBounds.Width - 2, FooterHeight - 1);
			}
		}
		#endregion

		#region Layout Footer Buttons
		/// <summary>
		/// Layout the sidebar buttons that are located on the footer part of the sidebar.
		/// </summary>
		private void LayoutFooterButtons()
		{
			if (Collapsed)
			{
				pNumberOfVisibleFooterButtons = 0;
			}
			else
			{
				//************************
				// Calculate layout values
				//************************

				// Adjust view corner for menu
				int viewCorner = HasMenu ? MenuButtonWidth : 0;
				int top = FooterBounds.Top;
				int imageOffset = (FooterBounds.Height - ImageDimension) / 2;
				// Each footer button is the 16-pixel image plus a 5-pixel margin on each side,
				// which is 26 pixels.
				int buttonWidth = ImageDimension + InternalMargin + InternalMargin;

				// For example, a 198-pixel footer minus the 20-pixel menu button, divided by
				// 26-pixel buttons, gives 6 footer buttons. The count is then capped at the
				// visible items not already in the stack.
				pNumberOfVisibleFooterButtons = ((FooterBounds.Width - viewCorner) / buttonWidth);
				if (NumberOfVisibleFooterButtons > (VisibleItems.Count - ActualNumberOfStackButtons))
				{
					pNumberOfVisibleFooterButtons = VisibleItems.Count - ActualNumberOfStackButtons;
				}

				// Footer buttons are right-aligned against the menu button (or the footer edge
				// when there is no menu), filling leftward.
				int left = FooterBounds.Right - viewCorner - (NumberOfVisibleFooterButtons * buttonWidth);
				//*************************
				// Paint the footer buttons
				//*************************
				for (int i = ActualNumberOfStackButtons; i < ActualNumberOfStackButtons + NumberOfVisibleFooterButtons; i++)
				{
					SideBarItem item = VisibleItems[i];
					Rectangle itemBounds = new Rectangle(left, FooterBounds.Top + 1, buttonWidth, FooterBounds.Height - 1);
					Rectangle imageBounds;
					SideBarFooterButton.LayoutButton(itemBounds, out imageBounds);

					// Calculate the colour
					ControlSurfaceState currentState = (SelectedItem == item) ? ControlSurfaceState.Checked : ControlSurfaceState.Cold;

					ControlSurfaceItemColor foreColor = new ControlSurfaceItemColor(item.ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, currentState);
					ControlSurfaceItemColor backColor = new ControlSurfaceItemColor(SideBarVisualiser.GetFooterBackColor(this), ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, currentState);

					SideBarFooterButton button = new SideBarFooterButton(this, item, itemBounds, imageBounds, foreColor, backColor);

					// Store the graphics item for later reference
					item.AddGraphicsItem(button);
					GraphicsItems.Add(button);
					left += buttonWidth;
				}
			}
		}
		#endregion

		#region Layout Header

		/// <summary>
		/// Layout the header.
		/// </summary>
		private void LayoutHeader()
		{
			// Get the height of the title text and of the button
			int textHeight = LayoutUtility.GetTextHeight(TitleFont, pSideBarBounds.Width, "X", this);

			// The title is tall enough for one line of TitleFont or the 18-pixel button, whichever
			// is taller, plus a 5-pixel margin above and below.
			int height = Math.Max(textHeight, ExpandCollapseButtonSize);


			// Set base bounds
			pTitleBounds = new Rectangle(SideBarBounds.Left, SideBarBounds.Top, SideBarBounds.Width, InternalMargin + height + InternalMargin);

			// Set extended bounds
			SideBarCollapseExpandButton collapseExpandButton = null;
			ControlSurfaceItemColor color = new ControlSurfaceItemColor(Color.Transparent, HotTrackBackColor, PressedBackColor, Color.Transparent, ControlSurfaceState.Cold);

			if (Collapsed)
			{
				// Show expand button
				Rectangle buttonBounds = new Rectangle(TitleBounds.Left + (TitleBounds.Width - ExpandCollapseButtonSize) / 2,
					TitleBounds.Top + (TitleBounds.Height - ExpandCollapseButtonSize) / 2, ExpandCollapseButtonSize, ExpandCollapseButtonSize);


				collapseExpandButton = new SideBarCollapseExpandButton(this, null, buttonBounds, color);
				pTitleTextBounds = Rectangle.Empty;

			}
			else if (!Collapsible)
			{
				// Show title without expand button
				Rectangle textBounds = new Rectangle(TitleBounds.Left + InternalMargin,
					TitleBounds.Top + InternalMargin + ((height - textHeight) / 2), this.Width - this.Padding.Horizontal - 10, textHeight);

				pTitleTextBounds = textBounds;
			}
			else
			{
				// Show title with expand button

				// Draw Expand Collapse button
				Rectangle buttonBounds = new Rectangle(TitleBounds.Left +
													   TitleBounds.Width - ExpandCollapseButtonSize - InternalMargin,
					TitleBounds.Top + (TitleBounds.Height - ExpandCollapseButtonSize) / 2, ExpandCollapseButtonSize, ExpandCollapseButtonSize);


				collapseExpandButton = new SideBarCollapseExpandButton(this, null, buttonBounds, color);

				// Give the text all the space until the expand collapse button
				Rectangle textBounds = new Rectangle(TitleBounds.Left + InternalMargin,
					TitleBounds.Top + InternalMargin + ((height - textHeight) / 2), collapseExpandButton.Bounds.Left - InternalMargin - InternalMargin - this.Padding.Left, textHeight);

				pTitleTextBounds = textBounds;
			}

			// When not collapsible, no header button is created, so nothing is added and index 0
			// holds the first stack button instead.
			if (Collapsible) GraphicsItems.Add(collapseExpandButton);
		}
		#endregion

		#region Layout Menu Button

		/// <summary>
		/// Layout the menu button.
		/// </summary>
		private void LayoutMenuButton()
		{
			if (!HasMenu)
			{
				pMenuPosition = Point.Empty;
			}
			else
			{
				Rectangle menuBounds = new Rectangle(FooterBounds.Right - MenuButtonWidth, FooterBounds.Top + 1, MenuButtonWidth, FooterBounds.Height - 1);

				ControlSurfaceItemColor foreColor = new ControlSurfaceItemColor(ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, ControlSurfaceState.Cold);
				ControlSurfaceItemColor backColor = new ControlSurfaceItemColor(pSideBarVisualiser.GetFooterBackColor(this), ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, ControlSurfaceState.Cold);

				SideBarButtonMenu buttonMenu = new SideBarButtonMenu(this, null, menuBounds, Rectangle.Empty, Rectangle.Empty, foreColor, backColor);

				GraphicsItems.Add(buttonMenu);

				// The menu opens from the right inner edge at the footer's top, in client
				// coordinates. ShowMenu converts the point to screen coordinates.
				pMenuPosition = new Point(this.Width - this.Padding.Right, FooterBounds.Top);
			}
		}
		#endregion

		#region Layout Panels

		/// <summary>
		/// Layout the internal panel.
		/// </summary>
		private void LayoutPanels()
		{
			// The panel fills the space between the title and the size bar. Its height follows the
			// stack size.
			pPanelBounds = new Rectangle(SideBarBounds.Left + 1, TitleBounds.Bottom, SideBarBounds.Width - 2, SizeBarBounds.Top - TitleBounds.Bottom);

			foreach (SideBarItem item in Items)
			{
				if (item.InternalPanel != null)
				{
					// Only the selected item's panel is shown, and none while collapsed. Bounds
					// are left alone while collapsed, so a panel keeps its expanded size for a
					// host window.
					item.InternalPanel.Visible = ((!Collapsed) && (SelectedItem == item));
					if (!Collapsed)
					{
						item.InternalPanel.Bounds = pPanelBounds;
					}
				}
			}
		}
		#endregion

		#region Layout Sidebar

		/// <summary>
		/// Performs the graphical layout of the sidebar.
		/// </summary>
		private void LayoutSideBar()
		{
			GraphicsItems.Clear();
			Items.SortOnIndex();

			// Clear and rebuild visible items
			pVisibleItems.Clear();
			foreach (SideBarItem sideBarItem in Items)
			{
				// In design mode, hidden items keep their buttons so they can still be edited.
				// OnPaint grays them out.
				if (sideBarItem.Visible || DesignMode)
				{
					pVisibleItems.Add(sideBarItem);
				}

				// Each item's old graphics items are dropped here. Every layout pass re-adds
				// exactly the buttons it creates, so GraphicsItems[0] on an item is its current
				// button.
				sideBarItem.ClearGraphicsItems();
			}

			// Ensure the width is correct when collapsed
			pCollapsedWidth = CalculateCollapsedWidth(InternalMargin);
			// A collapsed bar's width follows the widest item image, which can change when items
			// change.
			if (Collapsed) this.Width = pCollapsedWidth;

			// Check that there is room to paint
			pSideBarBounds = new Rectangle(this.Padding.Left, this.Padding.Top, this.Width - this.Padding.Horizontal, this.Height - this.Padding.Vertical);
			// When there is no room to draw, none of the bounds below are updated and OnPaint
			// skips drawing.
			pSideBarVisible = DrawingUtilities.Visible(pSideBarBounds);

			if (pSideBarVisible)
			{
				LayoutHeader();
				LayoutFooter();
				// The stack position is measured up from FooterBounds.Top and the count depends on
				// TitleBounds, so header and footer must be laid out first.
				LayoutButtons();		// Layout buttons depend on title and footer bounds so they need to go after

				// Footer needs to go after buttons so correc num of buttons can be drawn
				LayoutFooterButtons();
				LayoutMenuButton();

				// The size bar sits directly above pButtonStackTop, and LayoutPanels uses its top
				// as the panel's bottom edge. Keep this call before LayoutPanels.
				LayoutButtonStackSizeBar();
				LayoutPanels();

				if (Collapsed)
				{
					LayoutCollapsedPanelPane();
				}

				// GraphicsItems was cleared and rebuilt above, so a focused header or menu button
				// refers to an object that is no longer in the list. Focus is moved to its
				// replacement.
				if (FocusedItem is SideBarCollapseExpandButton)
				{
					// The FocusedBarItem is the Collapse Expand button but it is no longer part of the graphics
					FocusedItem = GraphicsItems[0];
				}
				else if (FocusedItem is SideBarButtonMenu)
				{
					// The FocusedBarItem is the menu button but it is no longer part of the graphics
					FocusedItem = GraphicsItems[GraphicsItems.Count - 2];
				}
			}
		}
		#endregion

		#region Look Above/Below For Enabled Item

		/// <summary>
		/// Look above in view item list for an item that can be navigated to. If it finds
		/// it, it returns the index of that item else it returns an index before
		/// the first item.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		private int LookAboveForEnabledItem(int index)
		{
			// This returns -1 when no enabled, visible item exists at or above index.
			for (; (index >= 0) && (!pVisibleItems[index].Enabled || !pVisibleItems[index].Visible); index--)
			{ }

			return index;
		}

		/// <summary>
		/// Look below in view item list for an item that can be navigated to. If it finds
		/// it, it returns the index of that item else it returns an index after
		/// the last item.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		private int LookBelowForEnabledItem(int index)
		{
			// This returns pVisibleItems.Count when no enabled, visible item exists at or below
			// index.
			for (; (index < pVisibleItems.Count) && (!pVisibleItems[index].Enabled || !pVisibleItems[index].Visible); index++)
			{ }

			return index;
		}
		#endregion

		#region Mouse Input Required
		/// <summary>
		/// Process mouse input if the mouse is over the specified item.
		/// </summary>
		/// <param name="point">The point to check.</param>
		/// <returns>True if the mouse is over the specified item.</returns>
		internal override bool MouseInputRequired(Point point)
		{
			IGraphicsItem item = GraphicsItemFromPoint(point);
			if (item == null)
				return false;
			else
			{
				// Clicks on the collapsed panel and the expand button are left to their own
				// handling rather than taken as mouse input here.
				if (item is SideBarCollapsedPanel) return false;		// Allow like to operate
				if (item is SideBarCollapseExpandButton) return false;	// Since it is operating outside the Client area
				return true;
			}
		}
		#endregion
		#region On Dock Changed
		/// <summary>
		/// Process dock changed event of base class.
		/// </summary>
		protected override void OnDockChanged(EventArgs e)
		{
			base.OnDockChanged(e);
			try
			{
				ProcessSetDock();
				PerformLayout();

			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}
		#endregion

		#region On Image List Changed

		/// <summary>
		/// Called when the ImageList is changed.
		/// </summary>
		internal override void OnImageListChanged()
		{
			foreach (SideBarItem item in Items)
			{
				item.SetItemImage();
			}
			PerformLayout();
		}
		#endregion

		#region On Item Cold

		/// <summary>
		/// Called after an item is no longer hot tracked.
		/// </summary>
		/// <param name="item"></param>
		internal override void OnItemCold(IGraphicsItem item)
		{
			base.OnItemCold(item);

			if (item.Item != null)
			{
				if (!DesignMode)
				{
					SideBarItemEventArgs e = new SideBarItemEventArgs((SideBarItem)item.Item);
					EventUtilities.FireEvent("ItemCold", ItemCold, this, e);
				}
			}
		}
		#endregion

		#region On Item Enabled
		/// <summary>
		/// Called after an item becomes disabled.
		/// </summary>
		/// <param name="item">The item that was disabled.</param>
		internal override void OnItemEnabled(BarItem item)
		{
			if (!DesignMode)
			{
				if ((SelectedItem == item) && !item.Enabled)
				{
					SelectEnabledItem(item);
				}
			}
		}
		#endregion
		#region On Item Hot
		/// <summary>
		/// Called after an item is hot tracked.
		/// </summary>
		/// <param name="item">The item that has become hot.</param>
		internal override void OnItemHot(IGraphicsItem item)
		{
			base.OnItemHot(item);
			if (item.Item != null)
			{
				if (!DesignMode)
				{
					SideBarItemEventArgs e = new SideBarItemEventArgs((SideBarItem)item.Item);
					EventUtilities.FireEvent("ItemHot", ItemHot, this, e);
				}
			}
		}
		#endregion
		#region OnItemsChanged

		/// <summary>
		/// Called when the items collection is changed.
		/// </summary>
		private void OnItemsChanged(object sender, BarItemCollectionChangedEventArgs args)
		{
			try
			{
				PerformLayout();
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}
		#endregion

		#region On Item Selected On Menu

		/// <summary>
		/// An item has been selected from the menu.
		/// </summary>
		private void OnItemSelectedOnMenu(object sender, EventArgs e)
		{
			ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
			if (menuItem != null)
			{
				// Get the item represented by the selected menu item
				SideBarItem item = menuItem.Tag as SideBarItem;
				if (item != null)
				{
					item.FireClickEvent(null);
					this.SelectedItem = item;
					// Update the design time display if the component is in design mode
					if (DesignMode)
					{
						//Get reference to design time selection service
						ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
						if ((ModifierKeys & Keys.Shift) == Keys.Shift)
						{
							// Shift key is down so toggle item in selection
							IComponent[] components = {item};
							selectionService.SetSelectedComponents(components, SelectionTypes.Toggle);
						}
						else
						{
							// Shift key isn't down so clear selection and add item
							IComponent[] components = {item};
							selectionService.SetSelectedComponents(components);
						}
					}
				}
			}
		}
		#endregion
		#region On Item Visibility Toggled



		/// <summary>
		/// Toggles the visible item.
		/// </summary>
		private void OnItemVisibilityToggled(object sender, EventArgs e)
		{
			ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
			if (menuItem != null)
			{
				// Get the item represented by the selected menu item
				SideBarItem item = menuItem.Tag as SideBarItem;
				if (item != null)
				{
					item.Visible = !item.Visible;
				}
			}
		}
		#endregion

		#region On Item Visible
		/// <summary>
		/// Called if a button becomes visible.
		/// </summary>
		internal override void OnItemVisible(BarItem item)
		{
			// If an item that is supposed to be visible has just been hidden
			if (!DesignMode)
			{
				if ((SelectedItem == item) && !item.Visible)
				{
					// Select an enabled button
					SelectEnabledItem((SideBarItem)item);
				}
			}
			base.OnItemVisible(item);
		}
		#endregion

		#region On Layout

		/// <summary>
		/// Do layout processing.
		/// </summary>
		protected override void OnLayout(System.Windows.Forms.LayoutEventArgs e)
		{
			try
			{
				ProcessOnLayout();

			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
			base.OnLayout(e);
		}
		#endregion

		#region On Menu Opening

		/// <summary>
		/// The menu is opening so ensure it shows the appropriate options.
		/// </summary>
		private void OnMenuOpening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			UpdateMenu();
		}
		#endregion

		#region On Menu Options

		/// <summary>
		/// Show the bar configuration dialog.
		/// </summary>
		private void OnMenuOptions(object sender, EventArgs e)
		{
			Configure();
		}
		#endregion

		#region On Menu Show Fewer Buttons

		/// <summary>
		/// Put fewer buttons on the bar.
		/// </summary>
		private void OnMenuShowFewerButtons(object sender, EventArgs e)
		{
			// Zero buttons is the lower limit. The RequiredNumberOfStackButtons setter clamps
			// negative values to 0.
			RequiredNumberOfStackButtons = pActualNumberOfStackButtons - 1;
		}
		#endregion

		#region On Menu Show More Buttons

		/// <summary>
		/// Place more buttons on the bar.
		/// </summary>
		private void OnMenuShowMoreButtons(object sender, EventArgs e)
		{
			// Requests beyond what fits or what is visible are allowed. LayoutButtons caps the
			// actual count, and UpdateMenu disables this item at that limit.
			RequiredNumberOfStackButtons = pActualNumberOfStackButtons + 1;
		}
		#endregion

		#region On Navigation Pane Window Closing

		/// <summary>
		/// The navigation pane window is being closed so detach the hosted panel first.
		/// </summary>
		private void OnNavigationPaneWindowClosing(object sender, FormClosingEventArgs e)
		{
			try
			{
				if (NavigationPaneWindow != null)
				{
					NavigationPaneWindow.DetachHostedPanel();
					// The reference is cleared so that CloseNavigationPaneWindow and the next
					// ShowNavigationPaneWindow treat the window as gone.
					pNavigationPaneWindow = null;
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}
		#endregion

		#region On Paint

		/// <summary>
		/// Process the paint call.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			try
			{
				// Drawing is skipped until construction has finished and the last layout found
				// room to paint.
				if (Initialised && pSideBarVisible)       // ie. Has some space to be painted.
				{
					e.Graphics.TextRenderingHint = TextRenderingHint;
					Rectangle borderBounds = new Rectangle(pSideBarBounds.Left, pSideBarBounds.Top, pSideBarBounds.Width - 1, pSideBarBounds.Height - 1);
					pSideBarVisualiser.PaintBorder(this, e.Graphics, borderBounds);

					PaintHeader(e.ClipRectangle, e.Graphics);
					PaintFooter(e.ClipRectangle, e.Graphics);
				}

			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
			base.OnPaint(e);

			try
			{
				// This runs after base.OnPaint, so the gray overlay is drawn last.
				if (Initialised && pSideBarVisible && DesignMode)    // ie. Has some space to be painted.
				{
					GrayHiddenSideBarItems(e);
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}
		#endregion



		#region On Parent Form Closing

		/// <summary>
		/// Capture the parent form closings so that configuration can be saved if neccessary.
		/// </summary>
		private void OnParentFormClosing(object sender, FormClosingEventArgs e)
		{
			try
			{
				if (PersistConfiguration)
				{
					// The file name is built from the form's type name and this control's Name.
					// Two bars on the same form need different names, or they share one file.
					string filename = Configuration<SideBarItem>.GetDefaultConfigurationFilename(ParentForm.GetType().FullName, Name);
					Configuration<SideBarItem>.SaveConfiguration(pParentFormEventGenerator.Form, filename, this, Items);
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}
		#endregion

		#region On Parent Form Load

		/// <summary>
		/// Capture the parent form loads.
		/// </summary>
		private void OnParentFormLoad(object sender, EventArgs e)
		{
			try
			{
				// The reset state is captured before the saved configuration is loaded, so a reset
				// returns to the designed order and visibility, not the persisted one.
				Items.SortOnIndex();
				StoreResetState();

				// Check for a configuration file and load it if persistence is set
				if (PersistConfiguration)
				{
					string filename = Configuration<SideBarItem>.GetDefaultConfigurationFilename(ParentForm.GetType().FullName, Name);

					// Check if file for this component and form exists
					if (File.Exists(filename))
					{
						Configuration<SideBarItem>.LoadConfiguration(this, pParentFormEventGenerator.Form, filename, Items);
					}
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}
		#endregion

		#region On Selected Item Changed
		/// <summary>
		/// Processes the selected item changes.
		/// </summary>
		/// <param name="oldItem">Old item selected.</param>
		/// <param name="newItem">Newly selected item.</param>
		internal override void OnSelectedItemChanged(BarItem oldItem, BarItem newItem)
		{
			SideBarItem oldSideBarItem = (SideBarItem)oldItem;
			SideBarItem newSideBarItem = (SideBarItem)newItem;

			if (Items.Count == 0)
			{
				return;
			}

			// Showing and hiding panels and controls below triggers layout requests. DisableLayout
			// makes ProcessOnLayout skip them until selection handling is done. The finally block
			// makes sure layout is re-enabled even if a handler throws.
			DisableLayout = true;
			try
			{
				if (!Collapsed)
				{
					ProcessInternalPanelVisibilityOnNewItemSelection(oldSideBarItem, newSideBarItem);
				}
				ProcessExternalControlVisibilityOnNewItemSelection(oldSideBarItem, newSideBarItem);

				// Update the selected button:
				// Unselect old panel button
				if ((oldSideBarItem != null) && (oldSideBarItem.GraphicsItems.Length > 0))
				{
					TransitionColor(oldSideBarItem.GraphicsItems[0], ControlSurfaceState.Cold);
				}

				// Select new panel button
				if ((newSideBarItem != null) && (newSideBarItem.GraphicsItems.Length > 0))
				{
					IGraphicsItem item = newSideBarItem.GraphicsItems[0];
					// A newly selected button under the mouse shows the hot colour, not the
					// checked colour.
					ControlSurfaceState state = newItem.IsHot ? ControlSurfaceState.Hot : ControlSurfaceState.Checked;
					TransitionColor(item, state);
				}

				// Expanded, the title shows the selection and is repainted. Collapsed, the panel
				// pane shows it instead.
				if (!Collapsed)
				{   // Update sizebar panel title
					Invalidate(TitleBounds);
				}
				else
				{
					Invalidate(PanelBounds);
				}

				// Fire the ItemSelected event
				if (!DesignMode)
				{
					SideBarItemEventArgs e = new SideBarItemEventArgs(newSideBarItem);
					EventUtilities.FireEvent("ItemSelected", ItemSelected, this, e);
				}

			}
			finally
			{
				DisableLayout = false;
			}
		}
		#endregion

		#region On Size Changed
		/// <summary>
		/// Called when the control is changed.
		/// </summary>
		/// <param name="e">An EventArgs containing the event data.</param>
		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);

			try
			{
				if (Initialised)
				{
					// Only a resize in the settled Expanded state becomes the new expanded width.
					// Resizes during Expanding or Collapsing are ignored, and a collapsed bar is
					// pinned to its collapsed width.
					if (pBarSizeState == BarSizeState.Expanded)
					{
						pExpandedWidth = Width;
					}
					else if (pBarSizeState == BarSizeState.Collapsed)
					{
						Width = pCollapsedWidth;
					}
				}

			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}
		#endregion

		#region Paint Footer

		/// <summary>
		/// Paint the footer.
		/// </summary>
		private void PaintFooter(Rectangle clipRectangle, Graphics graphics)
		{
			if (clipRectangle.IntersectsWith(FooterBounds))
			{
				pSideBarVisualiser.PaintFooter(this, graphics);
			}
		}
		#endregion

		#region Paint Header

		/// <summary>
		/// Paint the header.
		/// </summary>
		private void PaintHeader(Rectangle clipRectangle, Graphics graphics)
		{
			if (clipRectangle.IntersectsWith(TitleBounds))
			{
				pSideBarVisualiser.PaintHeader(this, graphics);
			}
		}
		#endregion

		#region Process Dialog Key

		/// <summary>
		/// Processes a dialog key.
		/// </summary>
		/// <param name="keyData">Key data.</param>
		/// <returns>true if the key was processed; otherwise, false.</returns>
		protected override bool ProcessDialogKey(Keys keyData)
		{
			bool result = false;

			try
			{
				// Escape is consumed here and clears ActiveControl. Every other key goes to the
				// base class.
				if (keyData == Keys.Escape)
				{
					// Ensure focus is in the control without causing another OnEnter/Leave event etc to be fired
					Select();

					// Removes select from control and this results in the last item seleected in the toolbox being selected.
					ActiveControl = null;

					result = true;
				}
				else
				{
					result = base.ProcessDialogKey(keyData);
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}

			return result;
		}
		#endregion

		#region Process External Control Visibility on New Item Selection

		/// <summary>
		/// Hide the external control on the previously selected item and show that on the new item.
		/// </summary>
		/// <param name="oldSideBarItem">Previously selected item.</param>
		/// <param name="newSideBarItem">Newly selected item.</param>
		private void ProcessExternalControlVisibilityOnNewItemSelection(SideBarItem oldSideBarItem, SideBarItem newSideBarItem)
		{
			if ((newSideBarItem != null) && (newSideBarItem.Control != null))
			{
				UpdateExternalControlZOrder(newSideBarItem.Control);
				newSideBarItem.Control.Show();
			}

			// The old item may have been removed from Items since it was selected. Its control is
			// hidden only while it still belongs to this bar.
			if ((oldSideBarItem != null) &&  Items.Contains(oldSideBarItem) && (oldSideBarItem.Control != null))
			{
				oldSideBarItem.Control.Hide();
			}
		}
		#endregion

		#region Process Internal Panel Visibility on New Item Selection

		/// <summary>
		/// Hide the internal panel on the previously selected item and show that on the new item.
		/// </summary>
		/// <param name="oldSideBarItem">Previously selected item.</param>
		/// <param name="newSideBarItem">Newly selected item.</param>
		private static void ProcessInternalPanelVisibilityOnNewItemSelection(SideBarItem oldSideBarItem, SideBarItem newSideBarItem)
		{
			if ((newSideBarItem != null) && (newSideBarItem.InternalPanel != null))
			{
				newSideBarItem.InternalPanel.Show();
			}
			if ((oldSideBarItem != null) && (oldSideBarItem.InternalPanel != null))
			{
				oldSideBarItem.InternalPanel.Hide();
			}
		}
		#endregion

		#region Process On Layout
		/// <summary>
		/// Performs layout calculation.
		/// </summary>
		private void ProcessOnLayout()
		{
			// Only perform layout after deserialization of properties is complete! To do this check for
			// intialisation completion.
			if (Initialised && !DisableLayout && !Disposing && !IsDisposed)
			{
				// The light, dark and border colours are all derived from Color on every layout.
				// Changing Color re-derives them through PerformLayout.
				pLightColor = ColorManagement.ModifyIntensity(pColor, 1.2f);
				pDarkColor = ColorManagement.ModifyIntensity(pColor, 0.8f);
				pBorderColor = ColorManagement.ModifyIntensity(Color, 0.75f);

				// Update the border pen
				if (pBorderPen != null) pBorderPen.Dispose();
				pBorderPen = new Pen(pBorderColor);

				pButtonSeparatorColor = ColorManagement.ModifyIntensity(ButtonBackColor, 0.75f);
				LayoutSideBar();
				SetupToolTipDrawingTools();

				Invalidate();
				UpdateInternalPanelDesignTimeSelection();
			}
		}
		#endregion

		#region Process Set Collapsable

		/// <summary>
		/// Set the collapsable property.
		/// </summary>
		private void ProcessSetCollapsable()
		{
			// Only perform layout after deserialization of properties is complete! To do this check for
			// intialisation completion.
			if (Initialised)
			{
				if (Collapsible && (Dock == DockStyle.Fill))
				{
					// A Fill-docked bar cannot narrow, so making it collapsible undocks it.
					Dock = DockStyle.None;				// Must be able to collapse without whole screen
				}
				if ((!Collapsible) && Collapsed)
				{
					Expand();
				}
			}
		}
		#endregion

		#region Process Set Dock
		/// <summary>
		/// Resequence the sidebar layout when dock changes.
		/// </summary>
		private void ProcessSetDock()
		{
			// Only perform layout after deserialization of properties is complete! To do this check for
			// intialisation completion.
			if (Initialised && (Dock == DockStyle.Fill))
			{
				// The Collapsible setter calls ProcessSetCollapsable. With Collapsible false it
				// leaves Dock alone, so the two handlers do not undo each other.
				Collapsible = false;				// Must be able to collapse without whole screen
				if (Collapsed) Expand();
			}
		}
		#endregion

		#region Raise Navigation Panel Clicked
		/// <summary>
		/// Fires the NavigationPanelClicked event i.e. the user clicked on the navigation pane after the sidebar has been collapsed.
		/// </summary>
		internal void RaiseNavigationPanelClicked()
		{
			SideBarItemEventArgs e = new SideBarItemEventArgs(SelectedItem);
			EventUtilities.FireEvent("NavigationPanelClicked", NavigationPaneClicked, this, e);
		}
		#endregion

		#region Remove Optional Menu Items
		/// <summary>
		/// Remove any optional menu items that may exist.
		/// </summary>
		private void RemoveOptionalMenuItems()
		{
			// The first four entries are the fixed items from InitialiseMenu. Everything after
			// them (the separator and the inaccessible items) is rebuilt each time the menu opens,
			// so it is removed here first.
			while (pSideBarMenu.Items.Count > 4)
			{
				pSideBarMenu.Items.RemoveAt(pSideBarMenu.Items.Count - 1);
			}
		}
		#endregion

		#region Reset Title Font
		/// <summary>
		/// Reset the title font to a sensible default.
		/// </summary>
		private void ResetTitleFont()
		{
			TitleFont = new Font("Microsoft Sans Serif", 12, FontStyle.Bold);
		}
		#endregion

		#region SelectEnabledItem
		/// <summary>
		/// Select the next enabled item after the specified item. If none exists, select one before it or leave selection unchanged.
		/// </summary>
		private void SelectEnabledItem(BarItem item)
		{
			// IndexOf returns -1 when the item is not in pVisibleItems. None of the branches below
			// match -1, so the selection is cleared.
			int currentIndex = pVisibleItems.IndexOf((SideBarItem)item);

			// From the first item the search looks only down, and from the last item only up. A
			// middle item looks down first and falls back to up.
			if (currentIndex == 0)
			{
				currentIndex = LookBelowForEnabledItem(currentIndex);
			}
			else if (currentIndex == (pVisibleItems.Count - 1))
			{
				currentIndex = LookAboveForEnabledItem(currentIndex);
			}
			else if ((currentIndex > 0) && (currentIndex < (pVisibleItems.Count - 1)))
			{
				int i = currentIndex;

				// Look below the current index for an item that can be selected
				i = LookBelowForEnabledItem(currentIndex);
				// Check we did find an item
				if (i >= pVisibleItems.Count)
				{
					// Didn't so try looking above the current index for an item that can be selected
					i = LookAboveForEnabledItem(currentIndex);
				}

				currentIndex = i;
			}

			// Check that at this point we have an index that it valid for our list
			if ((currentIndex < 0) || (currentIndex >= pVisibleItems.Count))
			{
				// There are no navigatable items so target is null
				SelectedItem = null;
			}
			else
			{
				// Otherwise selected the item at calculated index
				SelectedItem = pVisibleItems[currentIndex];
			}
		}
		#endregion

		#region SelectItem
		/// <summary>
		/// Selects the item with the specified index.
		/// </summary> 
		/// <param name="itemIndex">Item's Index.</param>
		public void SelectItem(int itemIndex)
		{
			SelectedItem = Items[itemIndex];
		}
		#endregion

		#region Setup ToolTip Drawing Tools
		/// <summary>
		/// Setup the pens used in the drawing of tooltips.
		/// </summary>
		private void SetupToolTipDrawingTools()
		{
			if (ToolTipPen != null) ToolTipPen.Dispose();
			ToolTipPen = new Pen(ColorManagement.ModifyIntensity(Color, 0.6f));
			ToolTipBackColor = ButtonBackColor;
			ToolTipForeColor = ButtonForeColor;
		}
		#endregion

		#region Show Menu

		/// <summary>
		/// Show the menu.
		/// </summary>
		internal void ShowMenu()
		{
			pSideBarMenu.Show(PointToScreen(pMenuPosition));
		}
		#endregion

		#region Show Navigation Pane Window
		/// <summary>
		/// Shows the navigation pane window. This only occurs if the SideBar is collapsed.
		/// </summary>
		public void ShowNavigationPaneWindow()
		{
			if (Collapsed && !DesignMode)
			{
				if ((pNavigationPaneWindow != null) && (pNavigationPaneWindow.Visible))
				{
					// The panel is detached before the old window closes, so closing it cannot
					// take the panel down with it.
					pNavigationPaneWindow.DetachHostedPanel();
					if (pNavigationPaneWindow != null) pNavigationPaneWindow.Close();
				}
				// This requires a selected item. SelectedItem is dereferenced here.
				pNavigationPaneWindow = new SideBarPanelHostWindow(this, SelectedItem.InternalPanel);
				pNavigationPaneWindow.FormClosing += OnNavigationPaneWindowClosing;
				pNavigationPaneWindow.Show();
				pNavigationPaneWindow.BringToFront();
			}
		}
		#endregion

		#region Store Reset State

		/// <summary>
		/// Store the reset state of the items.
		/// </summary>
		private void StoreResetState()
		{

			SideBarItemResetStates.Clear();

			// Store state of sidebar items
			foreach (SideBarItem member in Items)
			{
				// Name, index, visibility and type name are recorded for each item, so a reset can
				// restore the order and visibility.
				SideBarItemResetStates.Add(new BarItemResetState(member.Name, member.Index, member.Visible, member.GetType().Name));
			}
		}
		#endregion

		#region Update Internal Panel Design Time Selection
		/// <summary>
		/// Update the designtime selection when the internal panel is visible.
		/// </summary>
		/// <remarks>The property grid selection seems to get reset when the size
		/// of the internal panel is changed so we reset it if required.</remarks>
		private void UpdateInternalPanelDesignTimeSelection()
		{
			if (DesignMode)
			{
				// Get reference to design time selection service
				ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));

				foreach (SideBarItem item in Items)
				{
					// Update the panel , if any, in the property browser
					if ((item.InternalPanel != null) && item.InternalPanel.Visible && selectionService.GetComponentSelected(item.InternalPanel))
					{
						DesignerSupport.RefreshComponentSection(item.InternalPanel, selectionService);
					}
				}
			}
		}
		#endregion

		#region Update Menu
		/// <summary>
		/// Updates the state of the menu items.
		/// </summary>
		private void UpdateMenu()
		{
			RemoveOptionalMenuItems();
			ToolStripItem item = pSideBarMenu.Items[0];

			// The user can increase the number of buttons if there aren't enough to fill
			// the current stack and if there are sufficient visible items to fill it.
			bool newVal = (ActualNumberOfStackButtons < VisibleItems.Count) && (ActualNumberOfStackButtons < MaximumNumberOfPanelButtons);

			// "Show More" is enabled only when at least one visible item is off the stack and one
			// more button still fits.
			item.Enabled = newVal;

			// But can only decrease number on buttons if there is at least one in the stack.
			pSideBarMenu.Items[1].Enabled = ActualNumberOfStackButtons > 0;
			AddAllItemsToVisibleMenu();
			AppendInaccessibleItems();
		}
		#endregion

		#region Events

		#region BarCollapsed

		/// <summary>
		/// Occurs when the SideBar has finished collapsing.
		/// </summary>
		[Category("Behavior")]
		[Description("Occurs when the SideBar has finished collapsing.")]
		public event EventHandler BarCollapsed;

		#endregion
		#region BarCollapsing

		/// <summary>
		/// Occurs when the SideBar starts to collapse.
		/// </summary>
		[Category("Behavior")]
		[Description("Occurs when the SideBar starts to collapse.")]
		public event EventHandler BarCollapsing;

		#endregion
		#region BarExpanded

		/// <summary>
		/// Occurs when the SideBar has finished expanding.
		/// </summary>
		[Category("Behavior")]
		[Description("Occurs when the SideBar has finished expanding.")]
		public event EventHandler BarExpanded;

		#endregion
		#region BarExpanding

		/// <summary>
		/// Occurs when the SideBar starts to expand.
		/// </summary>
		[Category("Behavior")]
		[Description("Occurs when the SideBar starts to expand.")]
		public event EventHandler BarExpanding;

		#endregion
		#region ItemCold

		/// <summary>
		/// Occurs when the mouse move off a button.
		/// </summary>
		[Category("Action")]
		[Description("Occurs when the mouse move off a button.")]
		public event SideBarItemEventHandler ItemCold;

		#endregion
		#region ItemHot

		/// <summary>
		/// Occurs when the mouse moves onto a button.
		/// </summary>
		[Category("Action")]
		[Description("Occurs when the mouse moves onto a button.")]
		public event SideBarItemEventHandler ItemHot;

		#endregion
		#region ItemSelected

		/// <summary>
		/// Occurs when a button is selected.
		/// </summary>
		[Category("Action")]
		[Description("Occurs when a button is selected.")]
		public event SideBarItemEventHandler ItemSelected;

		#endregion
		#region NavigationPaneClicked

		/// <summary>
		/// Occurs when the navigation pane of a collapsed SideBar is clicked.
		/// </summary>
		[Category("Action")]
		[Description("Occurs when the navigation pane of a collapsed SideBar is clicked.")]
		public event SideBarItemEventHandler NavigationPaneClicked;

		#endregion

		#endregion

		#region Properties

		#region ActualNumberOfStackButtons

		/// <summary>
		/// Gets the number of buttons in the stack.
		/// </summary>
		[Browsable(false)]
		public int ActualNumberOfStackButtons
		{
			get { return pActualNumberOfStackButtons; }
		}
		#endregion
		#region ButtonBackColor

		/// <summary>
		/// Gets/sets the button default background colour.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The background colour of the SideBar buttons.")]
		[DefaultValue(typeof(Color), "173,209,255")]
		[StyleProperty]
		public Color ButtonBackColor
		{
			get { return pButtonBackColor; }
			set
			{
				pButtonBackColor = value;
				PerformLayout();
			}
		}
		#endregion

		#region ButtonCheckedBackColor

		/// <summary>
		/// Gets/sets the button checked background colour.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The background colour of the SideBar buttons when selected.")]
		[DefaultValue(typeof(Color), "255,171,63")]
		[StyleProperty]
		public Color ButtonCheckedBackColor
		{
			get { return pButtonCheckedBackColor; }
			set
			{
				pButtonCheckedBackColor = value;
				PerformLayout();
			}
		}
		#endregion

		#region ButtonCheckedForeColor

		/// <summary>
		/// Gets/sets the button checked foreground colour.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The colour of the text on the SideBar buttons when selected.")]
		[DefaultValue(typeof(Color), "0,0,20")]
		[StyleProperty]
		public Color ButtonCheckedForeColor
		{
			get { return pButtonCheckedForeColor; }
			set
			{
				pButtonCheckedForeColor = value;
				PerformLayout();
			}
		}
		#endregion

		#region ButtonForeColor

		/// <summary>
		/// Gets/sets the button default foreground colour.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The colour of the text on the SideBar buttons.")]
		[DefaultValue(typeof(Color), "32,77,137")]
		[StyleProperty]
		public Color ButtonForeColor
		{
			get { return pButtonForeColor; }
			set
			{
				pButtonForeColor = value;
				PerformLayout();
			}
		}
		#endregion

		#region ButtonHotTrackBackColor

		/// <summary>
		/// Gets/sets the background colour of hot tracked buttons.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The background colour of the SideBar buttons when hot.")]
		[DefaultValue(typeof(Color), "255,215,103")]
		[StyleProperty]
		public Color ButtonHotTrackBackColor
		{
			get { return pButtonHotTrackBackColor; }
			set
			{
				pButtonHotTrackBackColor = value;
			}
		}
		#endregion

		#region ButtonHotTrackForeColor

		/// <summary>
		/// Gets/sets the foreground colour of hot tracked buttons.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The colour of the text on the SideBar buttons when hot.")]
		[DefaultValue(typeof(Color), "32,77,137")]
		[StyleProperty]
		public Color ButtonHotTrackForeColor
		{
			get { return pButtonHotTrackForeColor; }
			set
			{
				pButtonHotTrackForeColor = value;
			}
		}
		#endregion

		#region ButtonPressedBackColor

		/// <summary>
		/// Gets/sets the background colour of pressed buttons.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The background colour of the SideBar buttons when pressed.")]
		[DefaultValue(typeof(Color), "251,140,60")]
		[StyleProperty]
		public Color ButtonPressedBackColor
		{
			get { return pButtonPressedBackColor; }
			set
			{
				pButtonPressedBackColor = value;
			}
		}
		#endregion

		#region ButtonPressedForeColor

		/// <summary>
		/// Gets/sets the foreground colour of pressed buttons.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The colour of the text on the SideBar buttons when pressed.")]
		[DefaultValue(typeof(Color), "32, 77, 126")]
		[StyleProperty]
		public Color ButtonPressedForeColor
		{
			get { return pButtonPressedForeColor; }
			set
			{
				pButtonPressedForeColor = value;
			}
		}
		#endregion

		#region Collapsed

		/// <summary>
		/// Gets/sets if the SideBar is collapsed.
		/// </summary>
		[Browsable(true)]
		[Category("Behavior")]
		[Description("Specifies if the SideBar is collapsed.")]
		[DefaultValue(false)]
		public bool Collapsed
		{
			get { return pCollapsed; }
			set
			{
				if (pCollapsed != value)
				{
					if (Collapsed)
					{
						Expand();
					}
					else
					{
						Collapse();
					}
				}
			}
		}
		#endregion
		#region Collapsible

		/// <summary>
		/// Gets/sets if the SideBar can be collapsed.
		/// </summary>
		[Browsable(true)]
		[Category("Behavior")]
		[Description("Specifies if the SideBar can be collapsed.")]
		[DefaultValue(true)]
		public bool Collapsible
		{
			get { return pCollapsible; }
			set
			{
				pCollapsible = value;
				ProcessSetCollapsable();
				PerformLayout();
			}
		}
		#endregion

		#region Color
		/// <summary>
		/// Gets/sets the colour of the title and size bar backgrounds.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The colour of the title and size bar backgrounds.")]
		[DefaultValue(typeof(Color), "173,209,255")]
		[StyleProperty]
		public Color Color
		{
			get { return pColor; }
			set
			{
				pColor = value;
				PerformLayout();
			}
		}
		#endregion
		#region ExpandedWidth

		/// <summary>
		/// Gets/sets the width of the sidebar when expanded.
		/// </summary>
		[Browsable(true)]
		[Category("Layout")]
		[Description("The width of the SideBar when expanded.")]
		[DefaultValue(DefaultWidth)]
		public int ExpandedWidth
		{
			get { return pExpandedWidth; }
			set
			{
				// A negative expanded width is clamped to 0.
				if (value < 0) value = 0;
				pExpandedWidth = value;
				if (!Collapsed)
				{
					// Update width if in expanded state (set for completeness)
					Width = pExpandedWidth;
				}
			}
		}
		#endregion



		#region Bounds
		/// <summary>
		/// Gets the bounds of the footer.
		/// </summary>
		internal Rectangle FooterBounds
		{
			get { return pFooterBounds; }
		}
		#endregion
		#region HasMenu
		/// <summary>
		/// Gets/sets if the SideBar has a menu.
		/// </summary>
		[Browsable(true)]
		[Category("Behavior")]
		[Description("Specifies if the SideBar has a menu.")]
		[DefaultValue(true)]
		public bool HasMenu
		{
			get { return pHasMenu; }
			set
			{
				pHasMenu = value;
				PerformLayout();
			}
		}
		#endregion
		#region HotTrackBackColor

		/// <summary>
		/// Gets/sets the colour of the background of the collapse/expand buttons when
		/// the mouse is hot tracking them.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The background colour of the expand/collapse buttons when hot.")]
		[DefaultValue(typeof(Color), "255,215,103")]
		[StyleProperty]
		public Color HotTrackBackColor
		{
			get { return pHotTrackBackColor; }
			set
			{
				pHotTrackBackColor = value;
			}
		}
		#endregion
		#region ImageAlign
		/// <summary>
		/// Gets/sets the alignment of images on the buttons.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The position of the image on the buttons.")]
		[DefaultValue(ContentAlignment.MiddleLeft)]
		[StyleProperty]
		public ContentAlignment ImageAlign
		{
			get { return pImageAlign; }
			set
			{
				pImageAlign = value;
				PerformLayout();
			}
		}
		#endregion
		#region ImageSmallList

		/// <summary>
		/// Gets/sets the ImageList containing the small button images.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The ImageList containing the small version of the button images.")]
		[DefaultValue(null)]
		public ImageList ImageSmallList
		{
			get { return pImageSmallList; }
			set
			{
				pImageSmallList = value;
				Invalidate();
			}
		}
		#endregion

		#region Items

		/// <summary>
		/// Gets/sets the items in the SideBar.
		/// </summary>
		[Browsable(true)]
		[Category("Behavior")]
		[EditorAttribute(typeof(BarItemCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[Description("The collection of buttons on the SideBar.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public BarItemCollection<SideBarItem> Items
		{
			get { return pItems; }
			set
			{
				// The handler moves from the old collection to the new one, so the old collection
				// stops triggering layouts for this bar.
				if (pItems != null) pItems.Changed -= OnItemsChanged;
				pItems = value;

				if (pItems != null) pItems.Changed += OnItemsChanged; ;
				PerformLayout();
			}
		}
		#endregion

		/// <summary>
		/// Gets the maximum number of buttons in the button stack.
		/// </summary>
		internal int MaximumNumberOfPanelButtons
		{
			get { return pMaximumNumberOfPanelButtons; }
		}

		#region NavigationPaneWindow

		/// <summary>
		/// Gets the navigation pane window hosting the selected panel if the SideBar is collapsed.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public SideBarPanelHostWindow NavigationPaneWindow
		{
			get { return pNavigationPaneWindow; }
		}
		#endregion
		#region Number Of Visible Footer Buttons

		/// <summary>
		/// Gets the number of buttons on the footer.
		/// </summary>
		internal int NumberOfVisibleFooterButtons
		{
			get { return pNumberOfVisibleFooterButtons; }
		}


		#region Panel Bounds

		/// <summary>
		/// Gets the main panel bounds.
		/// </summary>
		internal Rectangle PanelBounds
		{
			get { return pPanelBounds; }
		}
		#endregion
		#region PersistConfiguration

		/// <summary>
		/// Gets/sets persistence.
		/// </summary>
		[Browsable(true)]
		[Category("Behavior")]
		[Description("Specifies if the configuration of the SideBar is persisted.")]
		[DefaultValue(false)]
		public bool PersistConfiguration
		{
			get { return pLoadConfiguration; }
			set
			{
				pLoadConfiguration = value;
			}
		}
		#endregion
		#region PressedBackColor

		/// <summary>
		/// Gets/sets the colour of the background of the collapse/expand buttons when
		/// the user presses on them.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The background colour of the expand/collapse buttons when pressed.")]
		[DefaultValue(typeof(Color), "251,140,60")]
		[StyleProperty]
		public Color PressedBackColor
		{
			get { return pPressedBackColor; }
			set
			{
				pPressedBackColor = value;
			}
		}
		#endregion
		#region RequiredNumberOfStackButtons

		/// <summary>
		/// Gets and sets the user specified number of buttons in the stack.
		/// </summary>
		[Browsable(true)]
		[Category("Layout")]
		[Description("The desired number of buttons in the button stack.")]
		[DefaultValue(5)]
		public int RequiredNumberOfStackButtons
		{
			get { return pRequiredNumberOfStackButtons; }
			set
			{
				pRequiredNumberOfStackButtons = value;
				// A negative request is clamped to 0, meaning an empty stack with every visible
				// item on the footer or the menu.
				if (pRequiredNumberOfStackButtons < 0) pRequiredNumberOfStackButtons = 0;
				PerformLayout();
			}
		}
		#endregion

		#region SelectedItem

		/// <summary>
		/// Gets/sets the selected item in the sidebar.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public SideBarItem SelectedItem
		{
			get { return (SideBarItem)base.SelectedItem; }
			set { base.SelectedItem = value; }
		}
		#endregion
		#region ShowCollapsedPanelWhenClicked
		/// <summary>
		/// Gets/sets if ShowCollapsedPanelWhenClicked.
		/// </summary>
		[Browsable(true)]
		[Category("Behavior")]
		[Description("Specifies if the InternalPanel is displayed when the navigation pane of the collapsed bar is clicked.")]
		[DefaultValue(true)]
		public bool ShowCollapsedPanelWhenClicked
		{
			get { return pShowCollapsedPanelWhenClicked; }
			set
			{
				pShowCollapsedPanelWhenClicked = value;
			}
		}
		#endregion
		#region SideBarBounds
		/// <summary>
		/// Gets the bounds of the sidebar.
		/// </summary>
		internal Rectangle SideBarBounds
		{
			get { return pSideBarBounds; }
		}
		#endregion
		#region SideBarButtonHeight

		/// <summary>
		/// Gets the height of the buttons in the button stack.
		/// </summary>
		internal int SideBarButtonHeight
		{
			get { return pSideBarButtonHeight; }
		}
		#endregion
		#region SideBarItemResetStates
		/// <summary>
		/// Gets the reset state of the sidebar items.
		/// </summary>
		internal List<BarItemResetState> SideBarItemResetStates
		{
			get { return pSideBarItemResetStates; }
		}
		#endregion
		#region SideBarVisualiser
		/// <summary>
		/// Gets the visualiser responsible for drawing the sidebar.
		/// </summary>
		internal ISideBarVisualiser SideBarVisualiser
		{
			get { return pSideBarVisualiser; }
		}
		#endregion

		#region SizeBarBounds

		/// <summary>
		/// Gets the bounds of the sidebar size bar.
		/// </summary>
		internal Rectangle SizeBarBounds
		{
			get { return pSizeBarBounds; }
		}
		#endregion
		#region Style
		/// <summary>
		/// Gets/sets the style of the sidebar.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("Specifies the appearance of the SideBar.")]
		[DefaultValue(SideBarStyle.Office2007)]
		[StyleProperty]
		public SideBarStyle Style
		{
			get { return pStyle; }
			set
			{
				pStyle = value;
				// The visualiser is replaced whenever the style changes, even when the same style
				// is set again.
				pSideBarVisualiser = SideBarVisualiserManager.CreateSideBarVisualise(pStyle);
				PerformLayout();
			}
		}
		#endregion
		#region TextAlign
		/// <summary>
		/// Gets/sets the alignment of text on buttons.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The position of the text on the buttons.")]
		[DefaultValue(ContentAlignment.MiddleLeft)]
		[StyleProperty]
		public ContentAlignment TextAlign
		{
			get { return pTextAlign; }
			set
			{
				pTextAlign = value;
				PerformLayout();
			}
		}
		#endregion
		#region TextImageRelation
		/// <summary>
		/// Gets/sets the alignment of text and image on buttons.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The position of the text relative to the image displayed on the buttons.")]
		[DefaultValue(TextImageRelation.ImageBeforeText)]
		[StyleProperty]
		public TextImageRelation TextImageRelation
		{
			get { return pTextImageRelation; }
			set
			{
				pTextImageRelation = value;
				PerformLayout();
			}
		}
		#endregion

		#region TipCollapse

		/// <summary>
		/// Gets/sets the text displayed by the collapse button ToolTop.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The text on the ToolTip displayed when the cursor hovers over the collapse button.")]
		[DefaultValue(TipCollapseDefault)]
		[StyleProperty]
		public string TipCollapse
		{
			get { return pTipCollapse; }
			set
			{
				pTipCollapse = value;
			}
		}
		#endregion
		#region TipExpand

		/// <summary>
		/// Gets/sets the text displayed by the expand button ToolTip.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The text on the ToolTip displayed when the cursor hovers over the expand button.")]
		[DefaultValue(TipExpandDefault)]
		[StyleProperty]
		public string TipExpand
		{
			get { return pTipExpand; }
			set
			{
				pTipExpand = value;
			}
		}
		#endregion
		#region TipMenuButton

		/// <summary>
		/// Gets/sets the text displayed by the menu button ToolTip.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The text on the ToolTip displayed when the cursor hovers over the menu button.")]
		[DefaultValue(TipMenuDefaultDefault)]
		[StyleProperty]
		public string TipMenuButton
		{
			get { return pTipMenuButton; }
			set
			{
				pTipMenuButton = value;
			}
		}
		#endregion

		/// <summary>
		/// Gets the bounds of the title containing element.
		/// </summary>
		internal Rectangle TitleBounds
		{
			get { return pTitleBounds; }
		}

		#region TitleFont
		/// <summary>
		/// Gets/sets the font used by on the title.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The font of the title text.")]
		[StyleProperty]
		public Font TitleFont
		{
			get { return pTitleFont; }
			set
			{
				pTitleFont = value;
				PerformLayout();
			}
		}
		#endregion
		#region TitleForeColor
		/// <summary>
		/// Gets/sets the colour of the title.
		/// </summary>
		[Browsable(true)]
		[Category("Colors")]
		[Description("The colour of the title text.")]
		[DefaultValue(typeof(Color), "21,66,139")]
		[StyleProperty]
		public Color TitleForeColor
		{
			get { return pTitleForeColor; }
			set
			{
				pTitleForeColor = value;
				Invalidate();

			}
		}
		#endregion
		#region TitleTextAlign
		/// <summary>
		/// Gets/sets the horizontal alignment of the title text.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("The horizontal position of the title text.")]
		[DefaultValue(HorizontalAlignment.Left)]
		[StyleProperty]
		public HorizontalAlignment TitleTextAlign
		{
			get { return pTitleTextAlign; }
			set
			{
				pTitleTextAlign = value;
				PerformLayout();
			}
		}
		#endregion
		#region TitleTextBounds
		/// <summary>
		/// Gets the bounds of the title text.
		/// </summary>
		internal Rectangle TitleTextBounds
		{
			get { return pTitleTextBounds; }
		}
		#endregion

		/// <summary>
		/// Gets the list of visible items.
		/// </summary>
		internal List<SideBarItem> VisibleItems
		{
			get { return pVisibleItems; }
		}

		#endregion		
	}
	#endregion
}
