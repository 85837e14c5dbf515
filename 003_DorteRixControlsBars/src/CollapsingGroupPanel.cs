/*
 * Draws a group box with a header, a body and an optional footer, and collapses it to its header,
 * either upward or sideways to a rotated strip. Every property setter only stores its value and
 * then calls PerformLayout or Invalidate. OnLayout has the layout manager work out the regions and
 * copies them into the brushes, and OnPaint draws those regions. Collapse and Expand swap the
 * control's Size between the stored expanded size and the collapsed size the layout manager
 * computes, and hide or restore the children. Between BeginInit and EndInit these calls only
 * record state, which EndInit then applies. Per-child labels, footer texts, highlight opt-outs and
 * run-time invisibility are held in tables keyed by the child control.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A group box with a header, a body and a footer, each painted with its own brush and pen.
    /// The header button collapses the panel up to its header (or sideways to a rotated header
    /// strip) and expands it again. The body can show a watermark that keeps its place when the
    /// panel is resized. Child controls can be given a label, a footer text shown while they have
    /// the focus, and a highlight.
    /// </summary>
    [Designer(typeof(CollapsingGroupPanelDesigner))]
    [Description("A group box with a header, body and footer that collapses to its header.")]
    [ProvideProperty("Label", typeof(Control))]
    [ProvideProperty("TextOnFooter", typeof(Control))]
    [ProvideProperty("HideHighlight", typeof(Control))]
    [ProvideProperty("Invisible", typeof(Control))]
    public class CollapsingGroupPanel : Panel, ISupportInitialize, IExtenderProvider, IVisible
    {
        #region Fields

        /// <summary>
        /// Pixels of space between a child's label and the top of that child.
        /// </summary>
        private const int LabelSpacing = 1;

        /// <summary>
        /// Works out every region this class paints or hit-tests (header, body, footer, button,
        /// borders) and the collapsed dimensions. OnLayout refreshes it before painting uses it.
        /// </summary>
        private CollapsingGroupPanelLayoutManager pLayoutManager;
        /// <summary>
        /// Shared by every brush attached through AttachBrush and by the watermark fade, so all
        /// hot/cold animations run through one animator.
        /// </summary>
        private Animator pAnimator;
        /// <summary>
        /// Remembers where the watermark sits relative to the body, so that
        /// RaiseBodyBoundsChangedEvent can move it when the body changes size.
        /// </summary>
        private WatermarkLocator pWatermarkLocator = new WatermarkLocator();
        /// <summary>
        /// Fades the watermark between StartOpacity (255) and EndOpacity (WatermarkHotOpacity) as
        /// the mouse enters and leaves.
        /// </summary>
        private SimpleOpacityTransitionEffect pWatermarkEffect = new SimpleOpacityTransitionEffect(10);

        /// <summary>
        /// True between BeginInit and EndInit. While it is set, collapsing, resizing, layout and
        /// painting are put off.
        /// </summary>
        private bool pInitialising;
        /// <summary>
        /// Set only while ApplySize changes Size. It stops a nested ApplySize, and it stops
        /// OnSizeChanged from recording the size set here as the expanded size.
        /// </summary>
        private bool pApplyingSize;
        /// <summary>
        /// Whether the mouse is over the panel or one of its children. SetHot only acts when this
        /// changes.
        /// </summary>
        private bool pHot;
        /// <summary>
        /// Whether the mouse is over the expand/collapse or pin button. It is used both to draw the
        /// hover background and to invalidate only when the state changes.
        /// </summary>
        private bool pControlButtonHot;

        private int pBorderWidth = 1;
        private int pHeaderBorderWidth;
        private int pFooterBorderWidth;
        private int pBodyBorderWidth;
        private int pHeaderLineHeight;
        private int pFooterLineHeight;

        private Image pHeaderImage;
        private Image pFooterImage;
        private CollapsingGroupPanelImageLayout pHeaderImageLayout = CollapsingGroupPanelImageLayout.Central;
        private CollapsingGroupPanelImageLayout pFooterImageLayout = CollapsingGroupPanelImageLayout.Central;
        private HorizontalAlignment pHeaderImageAlign = HorizontalAlignment.Left;
        private HorizontalAlignment pFooterImageAlign = HorizontalAlignment.Left;

        private string pHeaderText = "";
        private string pFooterText = "";
        private string pFooterTextCollapsed = "";
        private Font pHeaderFont;
        private Font pFooterFont;
        private Font pLabelFont;

        private bool pShowFooter = true;
        private bool pShowFooterWhenCollapsed;
        private bool pShowExpandCollapseButton = true;
        private bool pShowPin;
        private bool pCollapsed;
        private CollapseDirection pCollapseDirection = CollapseDirection.Vertical;
        private CollapseMode pCollapseMode = CollapseMode.Fixed;
        private TipAppearance pTipAppearance = TipAppearance.None;

        /// <summary>
        /// The size Expand restores. OnSizeChanged updates it whenever the panel is resized while
        /// expanded and not inside ApplySize.
        /// </summary>
        private int pExpandedWidth;
        private int pExpandedHeight;
        /// <summary>
        /// The size ApplySize gives a collapsed panel. These fields are filled in by the layout
        /// manager's CalculateCollapseDimensions through the public setters.
        /// </summary>
        private int pCollapsedWidth;
        private int pCollapsedHeight;

        private BrushDefinition pHeaderBrush;
        private BrushDefinition pHeaderLineBrush;
        private BrushDefinition pBodyBrush;
        private BrushDefinition pFooterBrush;
        private BrushDefinition pFooterLineBrush;
        private PenDefinition pBorderPen;
        private PenDefinition pHeaderBorderPen;
        private PenDefinition pBodyBorderPen;
        private PenDefinition pFooterBorderPen;

        /// <summary>
        /// Empty by default. DrawChildDecorations draws a frame only for a colour that
        /// DrawingUtilities.Visible accepts.
        /// </summary>
        private Color pHighlightColor = Color.Empty;
        private Image pWatermark;
        private Rectangle pWatermarkBounds;
        private bool pLockWatermark;
        private int pWatermarkHotOpacity = 255;
        /// <summary>
        /// The last body rectangle reported by RaiseBodyBoundsChangedEvent. It is used as the
        /// watermark's clip and returned by BodyBounds.
        /// </summary>
        private Rectangle pBodyBounds;
        private Control pDefaultControl;

        /// <summary>
        /// Extender values keyed by child control. An entry exists only for a non-default value, so
        /// a missing key means "" or false. OnControlRemoved deletes a child's entries.
        /// </summary>
        private Hashtable pFooterTexts = new Hashtable();
        private Hashtable pLabels = new Hashtable();
        private Hashtable pHideHighlights = new Hashtable();
        private Hashtable pInvisibles = new Hashtable();
        /// <summary>
        /// The children Collapse actually hid, so that Expand shows only those and leaves hidden
        /// any child that was already hidden.
        /// </summary>
        private List<Control> pChildrenHiddenByCollapse = new List<Control>();

        #endregion

        #region Construction

        /// <summary>
        /// The brushes are set only after the animator exists, because AttachBrush hands each brush
        /// that animator.
        /// </summary>
        public CollapsingGroupPanel()
        {
            // UserPaint, AllPaintingInWmPaint and OptimizedDoubleBuffer together make OnPaint draw
            // everything, including the background, into a buffer without flicker.
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            // Since the bands and gradients stretch with the panel, the whole control is repainted
            // on every resize, not just the newly exposed area.
            SetStyle(ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);

            // Created before any brush property is assigned, since AttachBrush passes pAnimator to
            // each brush's InitialiseAnimationSupport.
            pAnimator = new Animator(this);
            pLayoutManager = new CollapsingGroupPanelLayoutManager(this);

            // The header defaults to a bold copy of the default font. The footer and the labels
            // share the default font as it is.
            pHeaderFont = new Font(Control.DefaultFont, FontStyle.Bold);
            pFooterFont = Control.DefaultFont;
            pLabelFont = Control.DefaultFont;

            // The header defaults to a linear fade between the two system control colours, faded
            // toward N. The footer uses the same colours faded toward S. The other brushes and
            // pens start as default definitions.
            HeaderBrush = new BrushDefinition(BrushStyle.Linear, SystemColors.Control, 255, SystemColors.ControlLightLight, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
            HeaderLineBrush = new BrushDefinition();
            BodyBrush = new BrushDefinition();
            FooterBrush = new BrushDefinition(BrushStyle.Linear, SystemColors.Control, 255, SystemColors.ControlLightLight, 255, FadeDirection.S, Color.Empty, 255, Color.Empty, 255);
            FooterLineBrush = new BrushDefinition();
            BorderPen = new PenDefinition(SystemColors.ControlDark, 255);
            HeaderBorderPen = new PenDefinition();
            BodyBorderPen = new PenDefinition();
            FooterBorderPen = new PenDefinition();

            // The watermark fades from full opacity when cold to WatermarkHotOpacity when hot, and
            // both ends start at 255.
            pWatermarkEffect.StartOpacity = 255;
            pWatermarkEffect.EndOpacity = pWatermarkHotOpacity;

            // The first expanded size is taken from the control's default size, because no resize
            // has been recorded yet.
            pExpandedWidth = Width;
            pExpandedHeight = Height;
        }

        #endregion

        #region Appearance Properties

        [Category("Appearance"), Description("The width of the border around the panel."), DefaultValue(1)]
        public int BorderWidth
        {
            get { return pBorderWidth; }
            // Negative widths are clamped to zero, so -3 is stored as 0 and DrawBorder then skips
            // this border. The layout is redone because the border changes the inner regions.
            set { pBorderWidth = Math.Max(0, value); PerformLayout(); }
        }

        [Category("Appearance"), Description("The width of the border around the header."), DefaultValue(0)]
        public int HeaderBorderWidth
        {
            get { return pHeaderBorderWidth; }
            set { pHeaderBorderWidth = Math.Max(0, value); PerformLayout(); }
        }

        [Category("Appearance"), Description("The width of the border around the footer."), DefaultValue(0)]
        public int FooterBorderWidth
        {
            get { return pFooterBorderWidth; }
            set { pFooterBorderWidth = Math.Max(0, value); PerformLayout(); }
        }

        [Category("Appearance"), Description("The width of the border around the body."), DefaultValue(0)]
        public int BodyBorderWidth
        {
            get { return pBodyBorderWidth; }
            set { pBodyBorderWidth = Math.Max(0, value); PerformLayout(); }
        }

        [Category("Appearance"), Description("The height of the line under the header."), DefaultValue(0)]
        public int HeaderLineHeight
        {
            get { return pHeaderLineHeight; }
            // Clamped to zero like the border widths. At 0, OnPaint skips the header line band.
            set { pHeaderLineHeight = Math.Max(0, value); PerformLayout(); }
        }

        [Category("Appearance"), Description("The height of the line above the footer."), DefaultValue(0)]
        public int FooterLineHeight
        {
            get { return pFooterLineHeight; }
            set { pFooterLineHeight = Math.Max(0, value); PerformLayout(); }
        }

        [Category("Appearance"), Description("The image in the header."), DefaultValue(null)]
        public Image HeaderImage
        {
            get { return pHeaderImage; }
            // The image changes the header layout (its bounds and the text beside it), so this
            // triggers a layout and not only a repaint.
            set { pHeaderImage = value; PerformLayout(); }
        }

        [Category("Appearance"), Description("The image in the footer."), DefaultValue(null)]
        public Image FooterImage
        {
            get { return pFooterImage; }
            set { pFooterImage = value; PerformLayout(); }
        }

        [Category("Appearance"), Description("How the header image sits against the header."), DefaultValue(CollapsingGroupPanelImageLayout.Central)]
        public CollapsingGroupPanelImageLayout HeaderImageLayout
        {
            get { return pHeaderImageLayout; }
            set { pHeaderImageLayout = value; PerformLayout(); }
        }

        [Category("Appearance"), Description("How the footer image sits against the footer."), DefaultValue(CollapsingGroupPanelImageLayout.Central)]
        public CollapsingGroupPanelImageLayout FooterImageLayout
        {
            get { return pFooterImageLayout; }
            set { pFooterImageLayout = value; PerformLayout(); }
        }

        [Category("Appearance"), Description("The horizontal position of the header image."), DefaultValue(HorizontalAlignment.Left)]
        public HorizontalAlignment HeaderImageAlign
        {
            get { return pHeaderImageAlign; }
            set { pHeaderImageAlign = value; PerformLayout(); }
        }

        [Category("Appearance"), Description("The horizontal position of the footer image."), DefaultValue(HorizontalAlignment.Left)]
        public HorizontalAlignment FooterImageAlign
        {
            get { return pFooterImageAlign; }
            set { pFooterImageAlign = value; PerformLayout(); }
        }

        [Category("Appearance"), Description("The text of the header."), DefaultValue(""), Localizable(true)]
        public string HeaderText
        {
            get { return pHeaderText; }
            // Null is stored as "", so the painting code's comparisons with "" hold for both null
            // and empty.
            set { pHeaderText = value ?? ""; PerformLayout(); }
        }

        [Category("Appearance"), Description("The text of the footer."), DefaultValue(""), Localizable(true)]
        public string FooterText
        {
            get { return pFooterText; }
            set { pFooterText = value ?? ""; PerformLayout(); }
        }

        [Category("Appearance"), Description("The text of the footer while the panel is collapsed."), DefaultValue(""), Localizable(true)]
        public string FooterTextCollapsed
        {
            get { return pFooterTextCollapsed; }
            // DrawFooterText shows this text only while the panel is collapsed and the text is
            // non-empty. Otherwise it falls back to the focused child's footer text or FooterText.
            set { pFooterTextCollapsed = value ?? ""; PerformLayout(); }
        }

        [Category("Appearance"), Description("The font of the header text.")]
        public Font HeaderFont
        {
            get { return pHeaderFont; }
            // Null restores the constructor's default, a bold copy of Control.DefaultFont, so the
            // header always has a font to measure and draw with.
            set { pHeaderFont = value ?? new Font(Control.DefaultFont, FontStyle.Bold); PerformLayout(); }
        }

        [Category("Appearance"), Description("The font of the footer text.")]
        public Font FooterFont
        {
            get { return pFooterFont; }
            set { pFooterFont = value ?? Control.DefaultFont; PerformLayout(); }
        }

        [Category("Appearance"), Description("The font of the labels of the child controls.")]
        public Font LabelFont
        {
            get { return pLabelFont; }
            // Labels are drawn over the body and do not take part in layout, so a repaint is
            // enough.
            set { pLabelFont = value ?? Control.DefaultFont; Invalidate(); }
        }

        [Category("Appearance"), Description("The colour of the frame around the child control that has the focus; Empty for none.")]
        public Color HighlightColor
        {
            get { return pHighlightColor; }
            // The highlight frame is drawn in DrawChildDecorations on each paint, so a repaint
            // picks up the new colour.
            set { pHighlightColor = value; Invalidate(); }
        }

        [Category("Appearance"), Description("How tips of the child controls are shown."), DefaultValue(TipAppearance.None)]
        public TipAppearance TipAppearance
        {
            get { return pTipAppearance; }
            // Only stored. Nothing in this class draws tips, so no repaint is needed.
            set { pTipAppearance = value; }
        }

        #endregion

        #region Brushes and Pens

        [Category("Appearance"), Description("The background of the header."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public BrushDefinition HeaderBrush
        {
            get { return pHeaderBrush; }
            // AttachBrush unhooks the old brush, puts a default brush in place of null, connects
            // the new brush to the animator and its change notifications, and repaints.
            set { pHeaderBrush = AttachBrush(pHeaderBrush, value); }
        }

        [Category("Appearance"), Description("The line under the header."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public BrushDefinition HeaderLineBrush
        {
            get { return pHeaderLineBrush; }
            set { pHeaderLineBrush = AttachBrush(pHeaderLineBrush, value); }
        }

        [Category("Appearance"), Description("The background of the body."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public BrushDefinition BodyBrush
        {
            get { return pBodyBrush; }
            set { pBodyBrush = AttachBrush(pBodyBrush, value); }
        }

        [Category("Appearance"), Description("The background of the footer."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public BrushDefinition FooterBrush
        {
            get { return pFooterBrush; }
            set { pFooterBrush = AttachBrush(pFooterBrush, value); }
        }

        [Category("Appearance"), Description("The line above the footer."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public BrushDefinition FooterLineBrush
        {
            get { return pFooterLineBrush; }
            set { pFooterLineBrush = AttachBrush(pFooterLineBrush, value); }
        }

        [Category("Appearance"), Description("The border around the panel."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public PenDefinition BorderPen
        {
            get { return pBorderPen; }
            // Pens go through AttachPen, which works like AttachBrush but does not connect an
            // animator, because pens do not fade.
            set { pBorderPen = AttachPen(pBorderPen, value); }
        }

        [Category("Appearance"), Description("The border around the header."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public PenDefinition HeaderBorderPen
        {
            get { return pHeaderBorderPen; }
            set { pHeaderBorderPen = AttachPen(pHeaderBorderPen, value); }
        }

        [Category("Appearance"), Description("The border around the body."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public PenDefinition BodyBorderPen
        {
            get { return pBodyBorderPen; }
            set { pBodyBorderPen = AttachPen(pBodyBorderPen, value); }
        }

        [Category("Appearance"), Description("The border around the footer."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public PenDefinition FooterBorderPen
        {
            get { return pFooterBorderPen; }
            set { pFooterBorderPen = AttachPen(pFooterBorderPen, value); }
        }

        /// <summary>
        /// A brush joins the panel's animator before anything else is done with it; a null brush
        /// becomes a default (transparent) one.
        /// </summary>
        private BrushDefinition AttachBrush(BrushDefinition oldBrush, BrushDefinition newBrush)
        {
            // Unhooking the old brush keeps a brush that is no longer used, or is shared
            // elsewhere, from repainting this panel when it changes.
            if (oldBrush != null)
                oldBrush.PropertyChanged -= OnBrushOrPenChanged;
            if (newBrush == null)
                newBrush = new BrushDefinition();
            // Joins the brush to the animator before the hot/cold fades in SetHot are started on
            // it.
            newBrush.InitialiseAnimationSupport(pAnimator);
            newBrush.PropertyChanged += OnBrushOrPenChanged;
            Invalidate();
            return newBrush;
        }

        /// <summary>
        /// The pen counterpart of AttachBrush. A null pen becomes a default PenDefinition, so
        /// DrawBorder always has a definition to build from.
        /// </summary>
        private PenDefinition AttachPen(PenDefinition oldPen, PenDefinition newPen)
        {
            if (oldPen != null)
                oldPen.PropertyChanged -= OnBrushOrPenChanged;
            if (newPen == null)
                newPen = new PenDefinition();
            newPen.PropertyChanged += OnBrushOrPenChanged;
            Invalidate();
            return newPen;
        }

        /// <summary>
        /// Any property change on an attached brush or pen repaints the whole panel, since the
        /// panel does not track which band it affects.
        /// </summary>
        private void OnBrushOrPenChanged(object sender, PropertyChangedEventArgs e)
        {
            Invalidate();
        }

        #endregion

        #region Behaviour Properties

        [Category("Behavior"), Description("Specifies if the panel is collapsed."), DefaultValue(false)]
        public bool Collapsed
        {
            get { return pCollapsed; }
            set
            {
                // Acts only on a real change, so setting the current value does not re-run
                // Collapse or Expand.
                if (value != pCollapsed)
                {
                    if (value)
                        Collapse();
                    else
                        Expand();
                }
            }
        }

        [Category("Behavior"), Description("The direction in which the panel collapses."), DefaultValue(CollapseDirection.Vertical)]
        public CollapseDirection CollapseDirection
        {
            get { return pCollapseDirection; }
            set
            {
                pCollapseDirection = value;
                // The collapsed size depends on the direction (a header bar versus a rotated
                // strip), so a collapsed panel is resized at once.
                if (pCollapsed)
                    ApplySize();
                PerformLayout();
            }
        }

        [Category("Behavior"), Description("How the panel collapses."), DefaultValue(CollapseMode.Fixed)]
        public CollapseMode CollapseMode
        {
            get { return pCollapseMode; }
            // Fixed is the only member, so this value is only stored.
            set { pCollapseMode = value; }
        }

        [Category("Behavior"), Description("Specifies if the header shows the expand/collapse button."), DefaultValue(true)]
        public bool ShowExpandCollapseButton
        {
            get { return pShowExpandCollapseButton; }
            // Turning the button on or off changes the header layout and which clicks and moves
            // over the header are hit-tested.
            set { pShowExpandCollapseButton = value; PerformLayout(); }
        }

        [Category("Behavior"), Description("Specifies if the header shows a pin in place of the expand/collapse button."), DefaultValue(false)]
        public bool ShowPin
        {
            get { return pShowPin; }
            set { pShowPin = value; PerformLayout(); }
        }

        [Category("Behavior"), Description("Specifies if the panel has a footer."), DefaultValue(true)]
        public bool ShowFooter
        {
            get { return pShowFooter; }
            set { pShowFooter = value; PerformLayout(); }
        }

        [Category("Behavior"), Description("Specifies if the footer stays when the panel is collapsed."), DefaultValue(false)]
        public bool ShowFooterWhenCollapsed
        {
            get { return pShowFooterWhenCollapsed; }
            set { pShowFooterWhenCollapsed = value; PerformLayout(); }
        }

        /// <summary>
        /// Gets if the footer is showing.
        /// </summary>
        [Browsable(false)]
        public bool FooterVisible
        {
            // Example: with ShowFooter true and the panel collapsed, the footer shows only if
            // ShowFooterWhenCollapsed is true. With ShowFooter false it never shows.
            get { return pShowFooter && (!pCollapsed || pShowFooterWhenCollapsed); }
        }

        [Category("Behavior"), Description("The child control that takes the focus when the panel expands."), DefaultValue(null)]
        [TypeConverter(typeof(CollapsingGroupPanelDefaultControlTypeConverter))]
        public Control DefaultControl
        {
            get { return pDefaultControl; }
            // Expand focuses this control only if CanFocus is true at that moment.
            set { pDefaultControl = value; }
        }

        #endregion

        #region Size Properties

        [Category("Layout"), Description("The width of the panel when expanded.")]
        public int ExpandedWidth
        {
            get { return pExpandedWidth; }
            // Only stored and laid out. The panel's Size changes to this value the next time
            // Expand or ApplySize runs while expanded.
            set { pExpandedWidth = value; PerformLayout(); }
        }

        [Category("Layout"), Description("The height of the panel when expanded.")]
        public int ExpandedHeight
        {
            get { return pExpandedHeight; }
            set { pExpandedHeight = value; PerformLayout(); }
        }

        /// <summary>
        /// Gets the width of the collapsed panel, worked out by each layout.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int CollapsedWidth
        {
            get { return pCollapsedWidth; }
            // Public for the layout manager's CalculateCollapseDimensions, but hidden from the
            // designer and serialization because it is recomputed rather than saved.
            set { pCollapsedWidth = value; }
        }

        /// <summary>
        /// Gets the height of the collapsed panel, worked out by each layout.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int CollapsedHeight
        {
            get { return pCollapsedHeight; }
            set { pCollapsedHeight = value; }
        }

        /// <summary>
        /// Gets the area inside the body border, where the child controls and the watermark sit.
        /// </summary>
        [Browsable(false)]
        public Rectangle BodyBounds
        {
            // Kept up to date only through RaiseBodyBoundsChangedEvent.
            get { return pBodyBounds; }
        }

        #endregion

        #region Watermark

        [Category("Appearance"), Description("The image shown in the body."), DefaultValue(null)]
        public Image Watermark
        {
            get { return pWatermark; }
            // Only repainted. The image is drawn into WatermarkBounds, clipped to the body.
            set { pWatermark = value; Invalidate(); }
        }

        [Category("Appearance"), Description("The position and size of the watermark.")]
        public Rectangle WatermarkBounds
        {
            get { return pWatermarkBounds; }
            set
            {
                // This setter is also reached during resizing through the locator, which names the
                // "WatermarkBounds" property in RaiseBodyBoundsChangedEvent.
                pWatermarkBounds = value;
                // Set from outside a resize, the new bounds are the ones to keep in place.
                pWatermarkLocator.Reset();
                Invalidate();
            }
        }

        [Category("Behavior"), Description("Specifies if the watermark can no longer be moved in the designer."), DefaultValue(false)]
        public bool LockWatermark
        {
            get { return pLockWatermark; }
            // Only stored here. Nothing in this class reads it, so any effect belongs to code that
            // reads the property.
            set { pLockWatermark = value; }
        }

        [Category("Appearance"), Description("The opacity of the watermark while the mouse is over the panel."), DefaultValue(255)]
        public int WatermarkHotOpacity
        {
            get { return pWatermarkHotOpacity; }
            set
            {
                // EndOpacity is updated as well, so the next fade to hot goes to the new value. A
                // fade already under way keeps its current opacity until the next SetHot.
                pWatermarkHotOpacity = ColorManagement.ClipOpacity(value);
                pWatermarkEffect.EndOpacity = pWatermarkHotOpacity;
                Invalidate();
            }
        }

        /// <summary>
        /// Exposed inside the assembly so other parts of the library can reset or query the saved
        /// watermark position.
        /// </summary>
        internal WatermarkLocator WatermarkLocator
        {
            get { return pWatermarkLocator; }
        }

        #endregion

        #region Extender Properties

        /// <summary>
        /// Footer texts of the child controls, by control. The footer shows the text of the child
        /// that has the focus.
        /// </summary>
        internal Hashtable FooterTexts
        {
            // The live table is returned, not a copy, so callers that change it alter what the
            // footer shows.
            get { return pFooterTexts; }
        }

        /// <summary>
        /// Per-child properties are offered only for direct children, not for the panel itself or
        /// for controls nested further down.
        /// </summary>
        public bool CanExtend(object extendee)
        {
            Control control = extendee as Control;
            return (control != null) && (control != this) && (control.Parent == this);
        }

        [Category("Appearance"), Description("The label drawn above the control."), DefaultValue("")]
        public string GetLabel(Control control)
        {
            // A child without an entry reads as "", which matches the declared DefaultValue.
            return (pLabels[control] as string) ?? "";
        }

        public void SetLabel(Control control, string value)
        {
            // Null or empty removes the entry, so the table holds only real labels and
            // DrawChildDecorations draws only those.
            SetExtenderValue(pLabels, control, string.IsNullOrEmpty(value) ? null : value);
        }

        [Category("Appearance"), Description("The text shown on the footer while the control has the focus."), DefaultValue("")]
        public string GetTextOnFooter(Control control)
        {
            return (pFooterTexts[control] as string) ?? "";
        }

        public void SetTextOnFooter(Control control, string value)
        {
            // Besides the repaint in SetExtenderValue, the layout is redone because the footer
            // text may change the footer's layout.
            SetExtenderValue(pFooterTexts, control, string.IsNullOrEmpty(value) ? null : value);
            PerformLayout();
        }

        [Category("Appearance"), Description("Specifies if the control is not framed while it has the focus."), DefaultValue(false)]
        public bool GetHideHighlight(Control control)
        {
            // Presence of the key means true. SetHideHighlight stores true or removes the key.
            return pHideHighlights.Contains(control);
        }

        public void SetHideHighlight(Control control, bool value)
        {
            SetExtenderValue(pHideHighlights, control, value ? (object)true : null);
        }

        [Category("Behavior"), Description("Specifies if the control is hidden when the program runs."), DefaultValue(false)]
        public bool GetInvisible(Control control)
        {
            return pInvisibles.Contains(control);
        }

        public void SetInvisible(Control control, bool value)
        {
            // At run time outside initialisation, marking a child hides it at once. During
            // BeginInit/EndInit, EndInit hides it instead. In the designer it stays visible so it
            // can be edited. Clearing the mark does not make the child visible again.
            SetExtenderValue(pInvisibles, control, value ? (object)true : null);
            if (!DesignMode && !pInitialising && value)
                control.Visible = false;
        }

        private void SetExtenderValue(Hashtable table, Control control, object value)
        {
            // A null control is ignored, since it cannot serve as a table key.
            if (control == null)
                return;
            if (value == null)
                table.Remove(control);
            else
                table[control] = value;
            Invalidate();
        }

        #endregion

        #region Collapse and Expand

        /// <summary>
        /// Collapses the panel to its header, hiding its child controls.
        /// </summary>
        public void Collapse()
        {
            // Does nothing if already collapsed, so calling it twice does not overwrite the list
            // of hidden children.
            if (pCollapsed)
                return;

            pCollapsed = true;
            // During initialisation only the flag is set. EndInit hides the children and applies
            // the size once the designer code has finished.
            if (pInitialising)
                return;

            // The children are hidden before the resize, so they are not laid out or drawn in the
            // shrinking panel.
            HideChildren();
            ApplySize();
        }

        /// <summary>
        /// Expands the panel to its expanded size, shows the child controls again and gives the
        /// focus to DefaultControl.
        /// </summary>
        public void Expand()
        {
            // Does nothing if already expanded.
            if (!pCollapsed)
                return;

            pCollapsed = false;
            if (pInitialising)
                return;

            // The size is restored before the children are shown, so they reappear in the
            // full-size body. Focusing comes last, because a hidden or zero-size child cannot take
            // the focus.
            ApplySize();
            ShowChildren();
            if (pDefaultControl != null && pDefaultControl.CanFocus)
                pDefaultControl.Focus();
        }

        private void HideChildren()
        {
            // The list is rebuilt on every collapse, so it holds only this collapse's children.
            pChildrenHiddenByCollapse.Clear();
            foreach (Control child in Controls)
            {
                // A child's Visible reads false whenever the panel itself is hidden. In that case
                // every child is recorded, because it cannot be told whether each one was really
                // hidden.
                if (child.Visible || !Visible)
                {
                    pChildrenHiddenByCollapse.Add(child);
                    child.Visible = false;
                }
            }
        }

        private void ShowChildren()
        {
            foreach (Control child in pChildrenHiddenByCollapse)
            {
                // A child removed from the panel while it was collapsed is skipped. At run time, a
                // child marked Invisible stays hidden.
                if (child.Parent == this && !(GetInvisible(child) && !DesignMode))
                    child.Visible = true;
            }
            pChildrenHiddenByCollapse.Clear();
        }

        /// <summary>
        /// Sizes the panel to its collapsed or its expanded size. The collapsed size needs the
        /// window to measure the header text, so it waits for the handle.
        /// </summary>
        private void ApplySize()
        {
            // While initialising, EndInit applies the size later. pApplyingSize blocks a nested
            // call when setting Size raises layout or size events.
            if (pInitialising || pApplyingSize)
                return;

            pApplyingSize = true;
            try
            {
                // Without a handle the collapsed size is not applied yet. OnHandleCreated calls
                // ApplySize again once the window exists.
                if (pCollapsed)
                {
                    if (IsHandleCreated)
                    {
                        pLayoutManager.CalculateCollapseDimensions();
                        // pCollapsed is already true here, so OnSizeChanged leaves the expanded
                        // size alone even though this Size is a collapsed one.
                        Size = new Size(pCollapsedWidth, pCollapsedHeight);
                    }
                }
                else
                {
                    // pApplyingSize is still set, so OnSizeChanged does not treat this as a user
                    // resize, even if the control ends up at a different size.
                    Size = new Size(pExpandedWidth, pExpandedHeight);
                }
            }
            finally
            {
                // Cleared in finally, so an exception while resizing does not leave every later
                // ApplySize blocked.
                pApplyingSize = false;
            }
            // The layout and repaint happen after the flag is cleared, so layout sees the new size
            // as an ordinary state.
            PerformLayout();
            Invalidate();
        }

        #endregion

        #region ISupportInitialize

        public void BeginInit()
        {
            // Until EndInit, Collapse, Expand, SetInvisible's hiding, ApplySize, OnLayout and
            // OnPaint all only record state or return early.
            pInitialising = true;
        }

        /// <summary>
        /// Applies what the designer code set: hides the controls marked Invisible (at run time)
        /// and a collapsed state.
        /// </summary>
        public void EndInit()
        {
            // Cleared first, because HideChildren, ApplySize and PerformLayout below would
            // otherwise return early.
            pInitialising = false;
            if (!DesignMode)
            {
                // Children marked Invisible are hidden only at run time. In the designer they stay
                // visible.
                foreach (Control control in pInvisibles.Keys)
                    control.Visible = false;
            }
            // A Collapsed value set by the designer code only set the flag, so the children are
            // hidden and the collapsed size applied here.
            if (pCollapsed)
            {
                HideChildren();
                ApplySize();
            }
            PerformLayout();
        }

        #endregion

        #region Layout

        /// <summary>
        /// Raised by the layout manager when the body moves or changes size. The watermark keeps
        /// its distance to the nearer edges of the body.
        /// </summary>
        internal void RaiseBodyBoundsChangedEvent(Rectangle bounds)
        {
            // The locator is initialised from the current watermark bounds and pBodyBounds, which
            // still holds the previous body. It must run before pBodyBounds is overwritten below.
            if (!pWatermarkLocator.Initialised)
                pWatermarkLocator.InitialiseBounds(pWatermarkBounds, pBodyBounds);
            // The watermark is moved only when the locator has been initialised. It gets the new
            // body rectangle and updates the bounds through the "WatermarkBounds" property, taking
            // DesignMode into account.
            if (pWatermarkLocator.Initialised)
                pWatermarkLocator.UpdateControlWatermarkBounds(DesignMode, this, "WatermarkBounds", bounds);

            // Stored after the locator has used the old value, then announced to BodyBoundsChanged
            // subscribers.
            pBodyBounds = bounds;
            EventUtilities.FireEvent("BodyBoundsChanged", BodyBoundsChanged, this, new CollapsingGroupPanelBodyBoundsChangedEventArgs(bounds));
        }

        /// <summary>
        /// The format of the header text of a panel collapsed sideways: one line running down.
        /// </summary>
        internal static StringFormat GetVerticallyCollapsedHeaderTextStringFormat()
        {
            // The caller owns the returned StringFormat and must dispose it. Too long a text is
            // cut at a character with an ellipsis, and it never wraps.
            StringFormat format = new StringFormat(StringFormatFlags.DirectionVertical | StringFormatFlags.NoWrap);
            format.Trimming = StringTrimming.EllipsisCharacter;
            return format;
        }

        private bool IsCollapsedSideways
        {
            // Only a panel collapsed in the Horizontal direction draws a rotated header with no
            // body or footer.
            get { return pCollapsed && pCollapseDirection == CollapseDirection.Horizontal; }
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            // ApplySize skipped the collapsed size while there was no handle, so it is applied now
            // that text can be measured.
            if (pCollapsed)
                ApplySize();
            PerformLayout();
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            // The layout manager measures with the window, so it waits for the handle, and it
            // waits for initialisation to end.
            if (pInitialising || !IsHandleCreated || IsDisposed)
                return;

            try
            {
                // The collapse dimensions are worked out before the full layout, so the collapsed
                // size is current when the regions are placed.
                pLayoutManager.CalculateCollapseDimensions();
                pLayoutManager.LayoutCollapsingGroupPanel();

                bool rotate = IsCollapsedSideways;
                // Each brush's Bounds is set to the band it fills, so gradients span their whole
                // region. A sideways-collapsed header uses HeaderBounds, and an upright one uses
                // HeaderBodyBounds.
                pHeaderBrush.Bounds = rotate ? pLayoutManager.HeaderBounds : pLayoutManager.HeaderBodyBounds;
                pHeaderLineBrush.Bounds = pLayoutManager.HeaderLineBounds;
                pBodyBrush.Bounds = pLayoutManager.BodyBounds;
                pFooterBrush.Bounds = pLayoutManager.FooterBodyBounds;
                pFooterLineBrush.Bounds = pLayoutManager.FooterLineBounds;
                Invalidate();
            }
            catch (Exception ex)
            {
                // Any exception is handed to ExceptionHandler.Process rather than thrown out of
                // the WinForms layout event.
                ExceptionHandler.Process(ex);
            }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            // Only resizes made while expanded and outside ApplySize are recorded. For example, if
            // the user drags an expanded panel to 200×150, collapses it and then expands it, it
            // returns to 200×150.
            if (!pCollapsed && !pApplyingSize)
            {
                pExpandedWidth = Width;
                pExpandedHeight = Height;
            }
        }

        #endregion

        #region Painting

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // Before the handle exists or during initialisation the layout manager's regions are
            // not ready, so nothing is drawn.
            if (pInitialising || !IsHandleCreated)
                return;

            try
            {
                Graphics graphics = e.Graphics;
                // When collapsed sideways only the header, its button and the outer border are
                // drawn. The header line, body and footer are skipped.
                bool rotate = IsCollapsedSideways;

                // Header.
                FillBand(graphics, pHeaderBrush, rotate ? pLayoutManager.HeaderBounds : pLayoutManager.HeaderBodyBounds, rotate);
                // The header border is drawn over the header fill but under the image, text and
                // button.
                DrawBorder(graphics, pHeaderBorderPen, pHeaderBorderWidth, pLayoutManager.HeaderBorderRectangle);
                if (pHeaderImage != null)
                    graphics.DrawImage(pHeaderImage, pLayoutManager.HeaderImageBounds);
                if (pHeaderText != "")
                    DrawHeaderText(graphics, rotate);
                DrawControlButton(graphics);

                if (!rotate)
                {
                    // A zero-height header line is skipped, as the setter allows 0.
                    if (pHeaderLineHeight > 0)
                        FillBand(graphics, pHeaderLineBrush, pLayoutManager.HeaderLineBounds, false);

                    // Body.
                    if (DrawingUtilities.Visible(pLayoutManager.BodyBounds))
                    {
                        FillBand(graphics, pBodyBrush, pLayoutManager.BodyBounds, false);
                        DrawBorder(graphics, pBodyBorderPen, pBodyBorderWidth, pLayoutManager.BodyBorderRectangle);
                        // Watermark, then labels and highlight, so the decorations lie on top of
                        // the watermark.
                        DrawWatermark(graphics, e.ClipRectangle);
                        DrawChildDecorations(graphics);
                    }

                    // Footer.
                    if (FooterVisible)
                    {
                        if (pFooterLineHeight > 0)
                            FillBand(graphics, pFooterLineBrush, pLayoutManager.FooterLineBounds, false);
                        FillBand(graphics, pFooterBrush, pLayoutManager.FooterBodyBounds, false);
                        DrawBorder(graphics, pFooterBorderPen, pFooterBorderWidth, pLayoutManager.FooterBorderRectangle);
                        if (pFooterImage != null)
                            graphics.DrawImage(pFooterImage, pLayoutManager.FooterImageBounds);
                        DrawFooterText(graphics);
                    }
                }

                // The outer border is drawn last so that no band paints over it.
                DrawBorder(graphics, pBorderPen, pBorderWidth, pLayoutManager.BorderRectangle);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private static void FillBand(Graphics graphics, BrushDefinition brushDefinition, Rectangle bounds, bool rotate)
        {
            // Rectangles that DrawingUtilities.Visible rejects are skipped without constructing a
            // brush.
            if (!DrawingUtilities.Visible(bounds))
                return;
            // The brush is built on every paint and disposed right after. If ConstructBrush
            // returns null, nothing is filled.
            using (Brush brush = brushDefinition.ConstructBrush(rotate))
            {
                if (brush != null)
                    graphics.FillRectangle(brush, bounds);
            }
        }

        private static void DrawBorder(Graphics graphics, PenDefinition penDefinition, int width, Rectangle rectangle)
        {
            // A zero width or an empty rectangle draws nothing and builds no pen.
            if (width <= 0 || rectangle.Width <= 0 || rectangle.Height <= 0)
                return;
            using (Pen pen = penDefinition.ConstructPen(width))
            {
                graphics.DrawRectangle(pen, rectangle);
            }
        }

        private void DrawHeaderText(Graphics graphics, bool rotate)
        {
            Rectangle bounds = pLayoutManager.HeaderTextBounds;
            if (!DrawingUtilities.Visible(bounds))
                return;

            using (Brush brush = new SolidBrush(ForeColor))
            using (StringFormat format = new StringFormat())
            {
                format.LineAlignment = StringAlignment.Center;
                if (!rotate)
                {
                    // Upright text is trimmed at a word with an ellipsis. It is centred only when
                    // there is a header image aligned to the centre, and otherwise it stays
                    // left-aligned.
                    format.Trimming = StringTrimming.EllipsisWord;
                    if (pHeaderImage != null && pHeaderImageAlign == HorizontalAlignment.Center)
                        format.Alignment = StringAlignment.Center;
                    graphics.DrawString(pHeaderText, pHeaderFont, brush, bounds, format);
                }
                else
                {
                    // One line running down, as GetVerticallyCollapsedHeaderTextStringFormat
                    // measures it, drawn by turning the graphics a quarter clockwise.
                    format.FormatFlags = StringFormatFlags.NoWrap;
                    format.Trimming = StringTrimming.EllipsisCharacter;
                    GraphicsState state = graphics.Save();
                    // The origin moves to the top-right corner and is turned 90° clockwise, so
                    // local x runs down and local y runs left. The layout rectangle therefore
                    // swaps width and height. Example: bounds (10,20,16,100) give origin (26,20),
                    // and the local rectangle 100×16 covers y 20–120 and x 26 down to 10.
                    graphics.TranslateTransform(bounds.Right, bounds.Top);
                    graphics.RotateTransform(90);
                    graphics.DrawString(pHeaderText, pHeaderFont, brush, new RectangleF(0, 0, bounds.Height, bounds.Width), format);
                    // Restoring the saved state undoes the transform, so everything drawn later is
                    // unrotated.
                    graphics.Restore(state);
                }
            }
        }

        private void DrawFooterText(Graphics graphics)
        {
            string text = CurrentFooterText;
            Rectangle bounds = pLayoutManager.FooterTextBounds;
            // Nothing is drawn for an empty text, which happens when FooterText and every fallback
            // are "".
            if (text == "" || !DrawingUtilities.Visible(bounds))
                return;

            using (Brush brush = new SolidBrush(ForeColor))
            using (StringFormat format = new StringFormat())
            {
                format.LineAlignment = StringAlignment.Center;
                format.Trimming = StringTrimming.EllipsisWord;
                graphics.DrawString(text, pFooterFont, brush, bounds, format);
            }
        }

        /// <summary>
        /// The footer shows FooterTextCollapsed while collapsed, the footer text of the child that
        /// has the focus, or else FooterText.
        /// </summary>
        private string CurrentFooterText
        {
            get
            {
                // Example: collapsed with FooterTextCollapsed "Closed" shows "Closed". Expanded
                // with the focus in a child whose footer text is "Enter name" shows that text.
                // Otherwise FooterText is shown.
                if (pCollapsed && pFooterTextCollapsed != "")
                    return pFooterTextCollapsed;
                Control focusedChild = FocusedChild;
                if (focusedChild != null)
                {
                    string text = GetTextOnFooter(focusedChild);
                    if (text != "")
                        return text;
                }
                return pFooterText;
            }
        }

        /// <summary>
        /// The child control that has or contains the focus, or null.
        /// </summary>
        private Control FocusedChild
        {
            get
            {
                foreach (Control child in Controls)
                {
                    // ContainsFocus also matches a child whose own descendant holds the focus. The
                    // first match in Controls order wins.
                    if (child.ContainsFocus)
                        return child;
                }
                return null;
            }
        }

        private void DrawControlButton(Graphics graphics)
        {
            Rectangle bounds = pLayoutManager.ControlBounds;
            // If neither a button nor a pin is shown, nothing is drawn. OnMouseMove and
            // OnMouseClick ignore the same region in that case.
            if (!(pShowExpandCollapseButton || pShowPin) || !DrawingUtilities.Visible(bounds))
                return;

            // The current SmoothingMode is saved, so any change the drawing helpers make is undone
            // at the end of this method.
            SmoothingMode smoothingMode = graphics.SmoothingMode;
            if (pControlButtonHot)
            {
                Rectangle hotBounds = bounds;
                // The hover background reaches 2 px past the button. SetControlButtonHot
                // invalidates 3 px out, so the whole background gets repainted.
                hotBounds.Inflate(2, 2);
                using (Brush brush = new SolidBrush(Color.FromArgb(90, Color.White)))
                    graphics.FillRectangle(brush, hotBounds);
            }

            if (pShowPin)
            {
                // The last argument is !pCollapsed, so the pin is drawn in its expanded state
                // while the panel is expanded.
                DrawingUtilities.DrawPin(graphics, bounds, ForeColor, !pCollapsed);
            }
            else
            {
                Orientation orientation;
                // The chevron points where the next click will move the panel. An expanded
                // vertical panel shows Top and a collapsed one Bottom. Horizontal panels show Left
                // and Right.
                if (pCollapseDirection == CollapseDirection.Vertical)
                    orientation = pCollapsed ? Orientation.Bottom : Orientation.Top;
                else
                    orientation = pCollapsed ? Orientation.Right : Orientation.Left;
                Rectangle chevronBounds = bounds;
                // The chevron is drawn 2 px inside the button on each side.
                chevronBounds.Inflate(-2, -2);
                DrawingUtilities.DrawChevron(graphics, chevronBounds, ForeColor, orientation);
            }
            graphics.SmoothingMode = smoothingMode;
        }

        private void DrawWatermark(Graphics graphics, Rectangle clipRectangle)
        {
            if (pWatermark == null || !DrawingUtilities.Visible(pWatermarkBounds))
                return;

            Region clip = graphics.Clip;
            // Clipping is intersected with the body, so a watermark larger than the body or partly
            // outside it does not spill onto the header or footer. The previous clip is restored
            // afterwards.
            graphics.SetClip(pBodyBounds, CombineMode.Intersect);
            // The effect's current opacity is clipped to a valid opacity before use, so a value
            // the fade leaves out of range does not reach the drawing.
            DrawingUtilities.DrawTransparentImage(ColorManagement.ClipOpacity(pWatermarkEffect.CurrentOpacity), clipRectangle, graphics, pWatermarkBounds, pWatermark);
            graphics.Clip = clip;
        }

        /// <summary>
        /// Labels above the child controls, and the highlight frame around the child with the
        /// focus.
        /// </summary>
        private void DrawChildDecorations(Graphics graphics)
        {
            using (Brush brush = new SolidBrush(ForeColor))
            {
                foreach (DictionaryEntry entry in pLabels)
                {
                    Control control = entry.Key as Control;
                    // Labels of children that are hidden, removed or not direct children are
                    // skipped. A hidden child therefore loses its label too, including while
                    // collapsed.
                    if (control == null || control.Parent != this || !control.Visible)
                        continue;
                    // The label sits one font height plus LabelSpacing above the child. Example: a
                    // font height of 13 and a child at Top 40 put the label's top at y = 26.
                    int height = (int)Math.Ceiling(pLabelFont.GetHeight(graphics));
                    graphics.DrawString((string)entry.Value, pLabelFont, brush, control.Left, control.Top - height - LabelSpacing);
                }
            }

            Control focusedChild = FocusedChild;
            // The frame is drawn only for a visible focused child that has no HideHighlight mark,
            // and only when DrawingUtilities.Visible accepts HighlightColor.
            if (focusedChild != null && focusedChild.Visible && DrawingUtilities.Visible(pHighlightColor) && !GetHideHighlight(focusedChild))
            {
                Rectangle frame = focusedChild.Bounds;
                // The 2 px frame is inflated by 2 px so it surrounds the child instead of being
                // hidden under it.
                frame.Inflate(2, 2);
                using (Pen pen = new Pen(pHighlightColor, 2))
                    graphics.DrawRectangle(pen, frame);
            }
        }

        #endregion

        #region Mouse and Focus

        public bool IsVisible
        {
            // A collapsed panel counts as not visible even while the control itself is shown.
            get { return Visible && !pCollapsed; }
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            base.OnMouseEnter(e);
            SetHot(true);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            // MouseLeave also fires when the pointer moves onto a child. CheckMouseLeft therefore
            // checks where the cursor really is before the panel goes cold.
            CheckMouseLeft();
            SetControlButtonHot(false);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            // Only the button region counts, and only while a button or pin is shown. Over it the
            // cursor becomes a hand.
            bool overButton = (pShowExpandCollapseButton || pShowPin) && pLayoutManager.ControlBounds.Contains(e.Location);
            SetControlButtonHot(overButton);
            Cursor = overButton ? Cursors.Hand : Cursors.Default;
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button == MouseButtons.Left && (pShowExpandCollapseButton || pShowPin) && pLayoutManager.ControlBounds.Contains(e.Location))
            {
                // The click goes through the Collapsed property, which calls Collapse or Expand
                // with all of their steps.
                Collapsed = !Collapsed;
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            // The handlers are hooked when a child is added and unhooked when it is removed.
            // Leaving a child can end the hot state, and focus moves repaint the footer text and
            // the highlight.
            e.Control.MouseLeave += OnChildMouseLeave;
            e.Control.Enter += OnChildFocusChanged;
            e.Control.Leave += OnChildFocusChanged;
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            e.Control.MouseLeave -= OnChildMouseLeave;
            e.Control.Enter -= OnChildFocusChanged;
            e.Control.Leave -= OnChildFocusChanged;
            // The removed child's extender entries are dropped, so a control re-added elsewhere
            // does not carry over its label, footer text, highlight or invisibility.
            pLabels.Remove(e.Control);
            pFooterTexts.Remove(e.Control);
            pHideHighlights.Remove(e.Control);
            pInvisibles.Remove(e.Control);
        }

        private void OnChildMouseLeave(object sender, EventArgs e)
        {
            // The pointer may have left a child for another child or for the panel itself, so
            // CheckMouseLeft decides whether the panel goes cold.
            CheckMouseLeft();
        }

        private void OnChildFocusChanged(object sender, EventArgs e)
        {
            // A focus change alters which footer text is current and which child is framed, so the
            // whole panel is repainted.
            Invalidate();
        }

        /// <summary>
        /// Leaving the panel for one of its children keeps it hot.
        /// </summary>
        private void CheckMouseLeft()
        {
            // The cursor is compared in client coordinates. If it is still inside the panel, for
            // example over a child, the panel stays hot.
            if (!ClientRectangle.Contains(PointToClient(Cursor.Position)))
                SetHot(false);
        }

        private void SetControlButtonHot(bool hot)
        {
            if (hot != pControlButtonHot)
            {
                pControlButtonHot = hot;
                Rectangle bounds = pLayoutManager.ControlBounds;
                // Only the button area is repainted, inflated 3 px so the 2 px hover background is
                // fully covered.
                bounds.Inflate(3, 3);
                Invalidate(bounds);
            }
        }

        /// <summary>
        /// The brushes fade to their hot colours while the mouse is over the panel, and the
        /// watermark to its hot opacity.
        /// </summary>
        private void SetHot(bool hot)
        {
            // Repeated calls with the same state are ignored, so fades are not restarted on every
            // enter or leave.
            if (hot == pHot)
                return;
            pHot = hot;

            // All five brushes fade together, in the same direction.
            foreach (BrushDefinition brush in new BrushDefinition[] { pHeaderBrush, pHeaderLineBrush, pBodyBrush, pFooterBrush, pFooterLineBrush })
            {
                if (hot)
                    brush.GoHot(true);
                else
                    brush.GoCold(true);
            }

            // The watermark effect is turned around toward its hot or cold opacity. Then an
            // animation over WatermarkBounds is queued, but only when there is a watermark to
            // draw.
            if (hot)
                pWatermarkEffect.ToEndOpacity();
            else
                pWatermarkEffect.ToStartOpacity();
            if (pWatermark != null)
                pAnimator.AddAnimationEffect(new GraphicsItemEffect(pWatermarkBounds, pWatermarkEffect));
        }

        #endregion

        #region Events

        /// <summary>
        /// Occurs when the body of the panel moves or changes size.
        /// </summary>
        [Category("Layout")]
        [Description("Occurs when the body of the panel moves or changes size.")]
        public event CollapsingGroupPanelBodyBoundsChangedEventHandler BodyBoundsChanged;

        #endregion
    }
}
