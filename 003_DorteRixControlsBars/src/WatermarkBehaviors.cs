/*
 * Design-time glyphs and a drag behavior that let a user move and resize a watermark rectangle on
 * a control in the designer. WatermarkSizeGlyph rebuilds eight 6x6 handles around the rectangle
 * each time its Bounds is read. It hit-tests those handles to choose a SizeMode on a shared
 * WatermarkSizeBehavior, and paints them while the pointer is over it. WatermarkMoveGlyph covers
 * the rectangle itself and draws nothing; it only supplies a cursor. The glyphs and the behavior
 * share one GlyphVisible: while its Visible is false, CurrentGlyph and CurrentGlyphCursor keep the
 * glyph that began the drag and its cursor. The behavior writes RectangleProperty.Value on each
 * mouse move and passes the start and end rectangles to SetWatermarkBounds on mouse up.
 */
using System;
using System.Drawing;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;

namespace DorteRix.Controls.Bars
{
  #region WatermarkSizeBehavior

  /// <summary>
  /// Drag state for resizing the watermark. Each move recomputes the rectangle from the rectangle
  /// captured at mouse down plus the total mouse offset, so the result never depends on earlier
  /// moves.
  /// </summary>
  class WatermarkSizeBehavior : Behavior
  {
    #region Private members

    /// <summary>
    /// Which edge or corner is dragged. WatermarkSizeGlyph.GetHitTest sets it while the pointer
    /// hovers over a handle, before the button goes down, and OnMouseMove reads it.
    /// </summary>
    SizeMode pSizeMode;
    public RectangleProperty pRectangleProperty;
    public bool pMouseDown;
    public Point pStartDrag;
    /// <summary>
    /// Rectangle captured at mouse down; every move computes from it, and OnMouseUp passes it as
    /// the starting value.
    /// </summary>
    public Rectangle pOriginalWatermarkRectangle;
    public Rectangle pNewWatermarkRectangle;
    GlyphVisible pGlyphVisible;
    IComponentChangeService pChangeService;

    #endregion

    #region Public Properties

    public SizeMode SizeMode
    {
      get { return this.pSizeMode; }
      set { this.pSizeMode = value; }
    }

    #endregion

    #region Constructors

    /// <summary>
    /// The GlyphVisible passed here must be the instance the glyphs hold, because hiding the
    /// handles and locking the cursor during a drag both go through it.
    /// </summary>
    public WatermarkSizeBehavior(GlyphVisible glyphVisible, RectangleProperty rectangleProperty, IComponentChangeService changeService)
    {
      this.pGlyphVisible = glyphVisible;
      this.pRectangleProperty = rectangleProperty;
      this.pChangeService = changeService;
    }

    #endregion

    #region Public members

    /// <summary>
    /// Starts the drag for any glyph, but only a size glyph hides the handles and captures the
    /// rectangle. Returning false leaves the mouse-down unclaimed by this behavior.
    /// </summary>
    public override bool OnMouseDown(Glyph g, MouseButtons button, Point mouseLoc)
    {
      pMouseDown = true;
      pStartDrag = mouseLoc;

      if (g is WatermarkSizeGlyph)
      {
        this.pGlyphVisible.Visible = false;
        Rectangle rect = this.pRectangleProperty.Value;
        pOriginalWatermarkRectangle = rect;
        pNewWatermarkRectangle = rect;
      }
      return false;
    }

    /// <summary>
    /// With no button held, the move goes to the base behavior; the resize code runs only between
    /// mouse down and mouse up.
    /// </summary>
    public override bool OnMouseMove(Glyph g, MouseButtons button, Point mouseLoc)
    {
      if (!pMouseDown)
      {
        return base.OnMouseMove(g, button, mouseLoc);
      }

      // Example for Top: original (10,20,100,50), start Y 40, mouse Y 30. Then Top = 20+30-40 = 10
      // and Height = 50+40-30 = 60, so the bottom edge stays at 70. Left, TopLeft and the other
      // cases follow the same pattern per axis: moving a near edge shifts the position and changes
      // the size by the opposite amount.
      if (g is WatermarkSizeGlyph)
      {
        switch (this.SizeMode)
        {
          case SizeMode.Top:
            pNewWatermarkRectangle = new Rectangle(pOriginalWatermarkRectangle.Left, pOriginalWatermarkRectangle.Top + mouseLoc.Y - pStartDrag.Y, pOriginalWatermarkRectangle.Width, pOriginalWatermarkRectangle.Height + pStartDrag.Y - mouseLoc.Y);
            break;

          case SizeMode.Bottom:
            pNewWatermarkRectangle = new Rectangle(pOriginalWatermarkRectangle.Left, pOriginalWatermarkRectangle.Top, pOriginalWatermarkRectangle.Width, pOriginalWatermarkRectangle.Height + mouseLoc.Y - pStartDrag.Y);
            break;

          case SizeMode.Left:
            pNewWatermarkRectangle = new Rectangle(pOriginalWatermarkRectangle.Left + mouseLoc.X - pStartDrag.X, pOriginalWatermarkRectangle.Top, pOriginalWatermarkRectangle.Width + pStartDrag.X - mouseLoc.X, pOriginalWatermarkRectangle.Height);
            break;

          case SizeMode.Right:
            pNewWatermarkRectangle = new Rectangle(pOriginalWatermarkRectangle.Left, pOriginalWatermarkRectangle.Top, pOriginalWatermarkRectangle.Width + mouseLoc.X - pStartDrag.X, pOriginalWatermarkRectangle.Height);
            break;

          case SizeMode.TopLeft:
            pNewWatermarkRectangle = new Rectangle(pOriginalWatermarkRectangle.Left + mouseLoc.X - pStartDrag.X, pOriginalWatermarkRectangle.Top + mouseLoc.Y - pStartDrag.Y, pOriginalWatermarkRectangle.Width + pStartDrag.X - mouseLoc.X, pOriginalWatermarkRectangle.Height + pStartDrag.Y - mouseLoc.Y);
            break;

          case SizeMode.TopRight:
            pNewWatermarkRectangle = new Rectangle(pOriginalWatermarkRectangle.Left, pOriginalWatermarkRectangle.Top + mouseLoc.Y - pStartDrag.Y, pOriginalWatermarkRectangle.Width + mouseLoc.X - pStartDrag.X, pOriginalWatermarkRectangle.Height + pStartDrag.Y - mouseLoc.Y);
            break;

          case SizeMode.BottomLeft:
            pNewWatermarkRectangle = new Rectangle(pOriginalWatermarkRectangle.Left + mouseLoc.X - pStartDrag.X, pOriginalWatermarkRectangle.Top, pOriginalWatermarkRectangle.Width + pStartDrag.X - mouseLoc.X, pOriginalWatermarkRectangle.Height + mouseLoc.Y - pStartDrag.Y);
            break;

          case SizeMode.BottomRight:
            pNewWatermarkRectangle = new Rectangle(pOriginalWatermarkRectangle.Left, pOriginalWatermarkRectangle.Top, pOriginalWatermarkRectangle.Width + mouseLoc.X - pStartDrag.X, pOriginalWatermarkRectangle.Height + mouseLoc.Y - pStartDrag.Y);
            break;
        }
        // Only Width and Height are raised to 5; the Left or Top computed above is kept. A Top
        // drag to mouse Y 100 in the example gives Top 80 and Height 5.
        if (pNewWatermarkRectangle.Width < 5)
        {
          pNewWatermarkRectangle.Width = 5;
        }
        if (pNewWatermarkRectangle.Height < 5)
        {
          pNewWatermarkRectangle.Height = 5;
        }
        // Writing Value on every move updates the watermark as the mouse moves. Both glyphs'
        // GetBounds read Value, so their bounds follow it.
        this.pRectangleProperty.Value = pNewWatermarkRectangle;
      }

      // Any move while the button is down reports itself handled, whichever glyph it came from.
      return true;
    }

    /// <summary>
    /// Without a preceding mouse down nothing is committed. Otherwise SetWatermarkBounds receives
    /// the start and final rectangles, and the handles are shown again if a size glyph ended the
    /// drag.
    /// </summary>
    public override bool OnMouseUp(Glyph g, MouseButtons button)
    {
      if (!pMouseDown)
      {
        return false;
      }

      pMouseDown = false;

      this.pRectangleProperty.SetWatermarkBounds(pOriginalWatermarkRectangle, pNewWatermarkRectangle);

      if (g is WatermarkSizeGlyph)
      {
        this.pGlyphVisible.Visible = true;
      }

      return true;
    }

    #endregion
  }

  #endregion

  #region WatermarkMoveGlyph

  /// <summary>
  /// Hit area over the watermark rectangle itself, used for moving; it reports a cursor but paints
  /// nothing.
  /// </summary>
  class WatermarkMoveGlyph : Glyph
  {
    #region Private members

    RectangleProperty pRectangleProperty;
    BehaviorService pBehaviorService;
    GlyphVisible pGlyphVisible;

    #endregion

    #region Public Properties

    /// <summary>
    /// Bounds is empty while the rectangle is locked or any modifier key is held, so the
    /// Bounds.Contains test in GetHitTest cannot match.
    /// </summary>
    public override Rectangle Bounds
    {
      get
      {
        if (this.RectangleProperty.Locked || Control.ModifierKeys != Keys.None)
        {
          return Rectangle.Empty;
        }
        else
        {
          return GetBounds();
        }
      }
    }

    public RectangleProperty RectangleProperty
    {
      get { return this.pRectangleProperty; }
    }

    #endregion

    #region Constructors

    public WatermarkMoveGlyph(RectangleProperty rectangleProperty, Behavior behavior, BehaviorService behaviorService, GlyphVisible glyphVisible)
      : base(behavior)
    {
      this.pRectangleProperty = rectangleProperty;
      this.pBehaviorService = behaviorService;
      this.pGlyphVisible = glyphVisible;
    }

    #endregion

    #region Private members

    /// <summary>
    /// Empty when there is no image. Otherwise the control-relative Value is shifted by the
    /// control's position in the adorner window. Example: control at (50,30) and Value
    /// (10,20,100,40) give (60,50,100,40).
    /// </summary>
    private Rectangle GetBounds()
    {
      if (this.pRectangleProperty.Image == null)
      {
        return Rectangle.Empty;
      }
      else
      {
        Point loc = this.pBehaviorService.ControlToAdornerWindow(this.pRectangleProperty.Control);
        Rectangle rect = this.RectangleProperty.Value;
        return new Rectangle(loc.X + rect.Left, loc.Y + rect.Top, rect.Width, rect.Height);
      }
    }

    #endregion

    #region Public members

    /// <summary>
    /// Checks run in order: a hidden control gives no cursor; a drag held by another glyph gives
    /// none; a drag held by this glyph returns the stored cursor; a pointer inside claims
    /// CurrentGlyph. The stored cursor is Hand while the cursor returned here is SizeAll, so a drag
    /// started from this glyph shows Hand.
    /// </summary>
    public override Cursor GetHitTest(Point p)
    {
      Cursor cursor = null;

      try
      {
        // When the control implements IVisible, IsVisible decides; Control.Visible is used only
        // otherwise.
        IVisible visible = this.pRectangleProperty.Control as IVisible;
        if ((visible != null && !visible.IsVisible) || ((visible == null) && !this.pRectangleProperty.Control.Visible))
        {
          cursor = null;
        }
        else if (!this.pGlyphVisible.Visible && (this.pGlyphVisible.CurrentGlyph != this))
        {
          cursor = null;
        }
        else if (!this.pGlyphVisible.Visible && (this.pGlyphVisible.CurrentGlyph == this))
        {
          cursor = (Cursor)this.pGlyphVisible.CurrentGlyphCursor;
        }
        else if (this.Bounds.Contains(p))
        {
          this.pGlyphVisible.CurrentGlyph = this;
          this.pGlyphVisible.CurrentGlyphCursor = Cursors.Hand;
          cursor = Cursors.SizeAll;
        }
      }
      catch (Exception ex)
      {
        // Any exception goes to ExceptionHandler.Process, and the cursor chosen so far (null
        // unless it was set) is returned.
        ExceptionHandler.Process(ex);
      }

      return cursor;
    }

    /// <summary>
    /// Draws nothing; the resize handles are painted by WatermarkSizeGlyph.
    /// </summary>
    public override void Paint(PaintEventArgs pe)
    {
    }

    #endregion
  }

  #endregion

  #region WatermarkSizeGlyph

  /// <summary>
  /// Resize glyph: eight handles at the corners and edge midpoints of the watermark rectangle. It
  /// shares SizeMode with its WatermarkSizeBehavior and hover state with the adorner.
  /// </summary>
  class WatermarkSizeGlyph : Glyph
  {
    #region Private members

    /// <summary>
    /// Handles are 2*3 = 6 pixels square, centered on their point.
    /// </summary>
    const int SizeHandleRadius = 3;
    RectangleProperty pRectangleProperty;
    /// <summary>
    /// Cached handle rectangles in adorner-window coordinates. Only GetBounds refreshes them, so
    /// GetHitTest and Paint both read Bounds before using them.
    /// </summary>
    Rectangle pTopHeightRect;
    Rectangle pBottomHeightRect;
    Rectangle pLeftWidthRect;
    Rectangle pRightWidthRect;
    Rectangle pTopLeftRect;
    Rectangle pTopRightRect;
    Rectangle pBottomLeftRect;
    Rectangle pBottomRightRect;
    BehaviorService pBehaviorService;
    GlyphVisible pGlyphVisible;
    WatermarkSizeBehavior pSizeBehavior;
    /// <summary>
    /// True while the pointer is inside Bounds. GetHitTest invalidates the adorner only when it
    /// changes, and Paint draws the handles only while it is true.
    /// </summary>
    bool pDrawGlyph;
    Adorner pAdorner;

    #endregion

    #region Public Properties

    public override Rectangle Bounds
    {
      get
      {
        if (this.RectangleProperty.Locked || Control.ModifierKeys != Keys.None)
        {
          return Rectangle.Empty;
        }
        else
        {
          return GetBounds();
        }
      }
    }

    public RectangleProperty RectangleProperty
    {
      get { return this.pRectangleProperty; }
    }

    #endregion

    #region Constructors

    public WatermarkSizeGlyph(RectangleProperty rectangleProperty, WatermarkSizeBehavior sizeBehavior, BehaviorService behaviorService, GlyphVisible glyphVisible, Adorner adorner)
      : base(sizeBehavior)
    {
      this.pRectangleProperty = rectangleProperty;
      this.pBehaviorService = behaviorService;
      this.pGlyphVisible = glyphVisible;
      this.pSizeBehavior = sizeBehavior;
      this.pAdorner = adorner;
    }

    #endregion

    #region Private members

    /// <summary>
    /// Handle centered on the midpoint of a side. Example: (10,20) to (110,20) has center (60,20)
    /// and gives (57,17,6,6).
    /// </summary>
    private Rectangle CreateSizeHandleRectangle(int x1, int y1, int x2, int y2)
    {
      int cx = (x1 + x2) / 2;
      int cy = (y1 + y2) / 2;

      return new Rectangle(cx - SizeHandleRadius, cy - SizeHandleRadius, 2 * SizeHandleRadius, 2 * SizeHandleRadius);
    }

    private Rectangle CreateSizeHandleRectangle(int x, int y)
    {
      return new Rectangle(x - SizeHandleRadius, y - SizeHandleRadius, 2 * SizeHandleRadius, 2 * SizeHandleRadius);
    }

    private Rectangle GetBounds()
    {
      if (this.pRectangleProperty.Image == null)
      {
        return Rectangle.Empty;
      }
      else
      {
        // Same control-to-adorner conversion as WatermarkMoveGlyph.GetBounds, so both glyphs cover
        // the same rectangle.
        Point loc = this.pBehaviorService.ControlToAdornerWindow(this.pRectangleProperty.Control);
        Rectangle rect = this.pRectangleProperty.Value;
        Rectangle rc = new Rectangle(loc.X + rect.Left, loc.Y + rect.Top, rect.Width, rect.Height);
        
        this.pTopHeightRect = CreateSizeHandleRectangle(rc.Left, rc.Top, rc.Right, rc.Top);
        this.pBottomHeightRect = CreateSizeHandleRectangle(rc.Left, rc.Bottom, rc.Right, rc.Bottom);
        this.pLeftWidthRect = CreateSizeHandleRectangle(rc.Left, rc.Top, rc.Left, rc.Bottom);
        this.pRightWidthRect = CreateSizeHandleRectangle(rc.Right, rc.Top, rc.Right, rc.Bottom);

        this.pTopLeftRect = CreateSizeHandleRectangle(rc.Left, rc.Top);
        this.pTopRightRect = CreateSizeHandleRectangle(rc.Right, rc.Top);
        this.pBottomLeftRect = CreateSizeHandleRectangle(rc.Left, rc.Bottom);
        this.pBottomRightRect = CreateSizeHandleRectangle(rc.Right, rc.Bottom);

        // Inflate grows each side by 12, then Offset moves the result up-left by 6. The margin is
        // 18 on the left and top and 6 on the right and bottom, and both exceed the 3-pixel reach
        // of the handles. Example: (60,50,100,40) becomes (48,38,124,64) and then (42,32,124,64).
        rc.Inflate(SizeHandleRadius * 4, SizeHandleRadius * 4);
        rc.Offset(-SizeHandleRadius * 2, -SizeHandleRadius * 2);
        return rc;
      }
    }
    #endregion

    #region Public members

    /// <summary>
    /// Besides choosing the cursor, this updates the hover flag that controls painting. It also
    /// sets SizeMode on the behavior that the next mouse down will use.
    /// </summary>
    public override Cursor GetHitTest(Point p)
    {
      Cursor cursor = null;

      try
      {
        IVisible visible = this.pRectangleProperty.Control as IVisible;
        if ((visible != null) && visible.IsVisible == false)
        {
          // Control is not visible.
        }
        else if ((visible == null) && !this.pRectangleProperty.Control.Visible)
        {
          // Control is not visible.
        }
        else
        {
          // Reading Bounds here also rebuilds the handle rectangles that the tests below use.
          // Invalidating only on a change repaints the adorner once when the pointer enters or
          // leaves, not on every move.
          if (this.Bounds.Contains(p) == false)
          {
            if (this.pDrawGlyph == true)
            {
              this.pAdorner.Invalidate();
            }
            this.pDrawGlyph = false;
          }
          else
          {
            if (this.pDrawGlyph == false)
            {
              this.pAdorner.Invalidate();
            }
            this.pDrawGlyph = true;
          }
          // Same drag lock as the move glyph: while the handles are hidden, only the glyph holding
          // the drag returns a cursor, and it returns the one it stored.
          if (!this.pGlyphVisible.Visible && (this.pGlyphVisible.CurrentGlyph != this))
          {
            cursor = null;
          }
          else if (!this.pGlyphVisible.Visible && (this.pGlyphVisible.CurrentGlyph == this))
          {
            cursor = (Cursor)this.pGlyphVisible.CurrentGlyphCursor;
          }
          else if (this.pTopHeightRect.Contains(p))
          {
            // SizeMode is fixed here at hover time. OnMouseDown keeps whatever handle was last
            // hovered when the button is pressed.
            this.pSizeBehavior.SizeMode = SizeMode.Top;
            this.pGlyphVisible.CurrentGlyph = this;
            this.pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNS;
            cursor = Cursors.SizeNS;
          }
          else if (this.pBottomHeightRect.Contains(p))
          {
            this.pSizeBehavior.SizeMode = SizeMode.Bottom;
            this.pGlyphVisible.CurrentGlyph = this;
            this.pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNS;
            cursor = Cursors.SizeNS;
          }
          else if (this.pLeftWidthRect.Contains(p))
          {
            this.pSizeBehavior.SizeMode = SizeMode.Left;
            this.pGlyphVisible.CurrentGlyph = this;
            this.pGlyphVisible.CurrentGlyphCursor = Cursors.SizeWE;
            cursor = Cursors.SizeWE;
          }
          else if (this.pRightWidthRect.Contains(p))
          {
            this.pSizeBehavior.SizeMode = SizeMode.Right;
            this.pGlyphVisible.CurrentGlyph = this;
            this.pGlyphVisible.CurrentGlyphCursor = Cursors.SizeWE;
            cursor = Cursors.SizeWE;
          }
          else if (this.pTopLeftRect.Contains(p))
          {
            this.pSizeBehavior.SizeMode = SizeMode.TopLeft;
            this.pGlyphVisible.CurrentGlyph = this;
            this.pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNWSE;
            cursor = Cursors.SizeNWSE;
          }
          else if (this.pTopRightRect.Contains(p))
          {
            this.pSizeBehavior.SizeMode = SizeMode.TopRight;
            this.pGlyphVisible.CurrentGlyph = this;
            this.pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNESW;
            cursor = Cursors.SizeNESW;
          }
          else if (this.pBottomLeftRect.Contains(p))
          {
            this.pSizeBehavior.SizeMode = SizeMode.BottomLeft;
            this.pGlyphVisible.CurrentGlyph = this;
            this.pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNESW;
            cursor = Cursors.SizeNESW;
          }
          else if (this.pBottomRightRect.Contains(p))
          {
            this.pSizeBehavior.SizeMode = SizeMode.BottomRight;
            this.pGlyphVisible.CurrentGlyph = this;
            this.pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNWSE;
            cursor = Cursors.SizeNWSE;
          }
        }
      }
      catch (Exception ex)
      {
        ExceptionHandler.Process(ex);
      }

      return cursor;
    }

    private bool MouseInGlyphBounds(Point point)
    {
      Rectangle bounds = GetBounds();
      Rectangle mouseTopRect = new Rectangle(bounds.Left, bounds.Top - 5, bounds.Right, bounds.Top + 15);

      return mouseTopRect.Contains(point);
    }

    /// <summary>
    /// Handles are drawn only when no drag is running (Visible true) and the pointer is over the
    /// glyph. Each is a white square with a black outline, skipped when DrawingUtilities.Visible
    /// returns false for it.
    /// </summary>
    public override void Paint(PaintEventArgs pe)
    {
      try
      {
        Rectangle rect = this.pRectangleProperty.Value;
        if (this.pGlyphVisible.Visible == true && this.pDrawGlyph == true)
        {
          // Reading Bounds rebuilds the cached handle rectangles from the current Value before
          // they are drawn. When locked or a modifier key is held, Bounds returns empty without
          // rebuilding them, and the previous handles are drawn.
          Rectangle r = this.Bounds;

          if (DrawingUtilities.Visible(this.pTopHeightRect))
          {
            pe.Graphics.FillRectangle(Brushes.White, this.pTopHeightRect);
            pe.Graphics.DrawRectangle(Pens.Black, this.pTopHeightRect);
          }
          if (DrawingUtilities.Visible(this.pBottomHeightRect))
          {
            pe.Graphics.FillRectangle(Brushes.White, this.pBottomHeightRect);
            pe.Graphics.DrawRectangle(Pens.Black, this.pBottomHeightRect);
          }
          if (DrawingUtilities.Visible(this.pLeftWidthRect))
          {
            pe.Graphics.FillRectangle(Brushes.White, this.pLeftWidthRect);
            pe.Graphics.DrawRectangle(Pens.Black, this.pLeftWidthRect);
          }
          if (DrawingUtilities.Visible(this.pRightWidthRect))
          {
            pe.Graphics.FillRectangle(Brushes.White, this.pRightWidthRect);
            pe.Graphics.DrawRectangle(Pens.Black, this.pRightWidthRect);
          }
          if (DrawingUtilities.Visible(this.pTopLeftRect))
          {
            pe.Graphics.FillRectangle(Brushes.White, this.pTopLeftRect);
            pe.Graphics.DrawRectangle(Pens.Black, this.pTopLeftRect);
          }
          if (DrawingUtilities.Visible(this.pTopRightRect))
          {
            pe.Graphics.FillRectangle(Brushes.White, this.pTopRightRect);
            pe.Graphics.DrawRectangle(Pens.Black, this.pTopRightRect);
          }
          if (DrawingUtilities.Visible(this.pBottomLeftRect))
          {
            pe.Graphics.FillRectangle(Brushes.White, this.pBottomLeftRect);
            pe.Graphics.DrawRectangle(Pens.Black, this.pBottomLeftRect);
          }
          if (DrawingUtilities.Visible(this.pBottomRightRect))
          {
            pe.Graphics.FillRectangle(Brushes.White, this.pBottomRightRect);
            pe.Graphics.DrawRectangle(Pens.Black, this.pBottomRightRect);
          }
        }
      }
      catch (Exception ex)
      {
        ExceptionHandler.Process(ex);
      }
    }

    #endregion
  }
  #endregion
}
