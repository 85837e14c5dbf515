/*
 * Static GDI+ helpers for the bar controls that draw arrow heads, chevrons, pins, drop-location
 * markers, stripes, three-line bevel edges, tooltip backgrounds and dimmed or translucent images,
 * and that build square or rounded outline paths with an optional open side. Each helper works
 * only on the Graphics, rectangles, pens and colours passed in, and keeps no state between calls.
 * Outline helpers shrink width and height by one because a drawn line covers the right and bottom
 * pixel that a fill of the same rectangle would not. Pens and brushes created inside a drawing
 * method are disposed before it returns, while the paths from the rounded-rectangle builders go
 * back to the caller.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace DorteRix.Controls.Bars
{
	internal class DrawingUtilities
	{
		#region Static Fields

		/// <summary>
		/// Width in pixels of the marker DrawDropLocationIndicator draws: when start.X equals
		/// end.X, its vertical form spans start.X - 1 through start.X + 2, which is four columns.
		/// </summary>
		public static int DropLocationIndicatorWidth => 4;

		#endregion

		#region Construction

		public DrawingUtilities()
		{
		}

		#endregion

		#region Methods

		/// <summary>
		/// Grows width and height by one, undoing FillToBorderRectangle, so a rectangle used as a
		/// DrawRectangle outline becomes the area a fill must cover to reach the same outer pixels.
		/// </summary>
		public static Rectangle BorderToFillRectangle(Rectangle rectangle)
		{
			return new Rectangle(rectangle.Left, rectangle.Top, rectangle.Width + 1, rectangle.Height + 1);
		}

		public static Rectangle DrawArrowHead(Graphics graphics, Rectangle bounds, Color color, Position position, Size offset)
		{
			// Calculate points for arrow head
			GraphicsPath arrowPath = new GraphicsPath();
			// The arrow is a triangle 2 * arrowSize wide along its base and arrowSize deep, so Top
			// and Bottom arrows are 6 by 3 and Left and Right arrows are 3 by 6.
			int arrowSize = 3;
			int xSize = (position == Position.Left || position == Position.Right) ? arrowSize : 2 * arrowSize;
			int ySize = (position == Position.Top || position == Position.Bottom) ? arrowSize : 2 * arrowSize;
			// Centres the triangle in bounds and then shifts it by offset; for example, bounds
			// (0,0,20,20) with Top gives x = (0+20-6)/2 = 7 and y = (0+20-3)/2 = 8, so the points
			// are (7,11), (10,8) and (13,11).
			int x = (bounds.Left + bounds.Right - xSize) / 2 + offset.Width;
			int y = (bounds.Top + bounds.Bottom - ySize) / 2 + offset.Height;
			Rectangle boundsPath = Rectangle.Empty;
			switch (position)
			{
				case Position.Top:
					arrowPath.AddLine(x, y + arrowSize, x + arrowSize, y);
					arrowPath.AddLine(x + arrowSize, y, x + 2 * arrowSize, y + arrowSize);
					arrowPath.AddLine(x + 2 * arrowSize, y + arrowSize, x, y + arrowSize);
					// The box reaches one arrowSize beyond the triangle on each side, for example
					// (4,5,13,10) in the Top example above.
					boundsPath = new Rectangle(x - arrowSize, y - arrowSize, 4 * arrowSize + 1, 3 * arrowSize + 1);
					break;

				case Position.Bottom:
					arrowPath.AddLine(x, y, x + 2 * arrowSize, y);
					arrowPath.AddLine(x + 2 * arrowSize, y, x + arrowSize, y + arrowSize);
					arrowPath.AddLine(x + arrowSize, y + arrowSize, x, y);
					boundsPath = new Rectangle(x - arrowSize, y - arrowSize, 4 * arrowSize + 1, 3 * arrowSize + 1);
					break;

				case Position.Left:
					arrowPath.AddLine(x + arrowSize, y, x, y + arrowSize);
					arrowPath.AddLine(x, y + arrowSize, x + arrowSize, y + 2 * arrowSize);
					arrowPath.AddLine(x + arrowSize, y + 2 * arrowSize, x + arrowSize, y);
					boundsPath = new Rectangle(x - arrowSize, y - arrowSize, 3 * arrowSize + 1, 4 * arrowSize + 1);
					break;

				case Position.Right:
					arrowPath.AddLine(x, y, x + arrowSize, y + arrowSize);
					arrowPath.AddLine(x + arrowSize, y + arrowSize, x, y + 2 * arrowSize);
					arrowPath.AddLine(x, y + 2 * arrowSize, x, y);
					boundsPath = new Rectangle(x - arrowSize, y - arrowSize, 3 * arrowSize + 1, 4 * arrowSize + 1);
					break;
			}

			// Create pen and brush to draw arrow head
			Pen arrowPen = new Pen(color);
			Brush arrowBrush = new SolidBrush(color);

			// Draw arrow head
			graphics.DrawPath(arrowPen, arrowPath);
			graphics.FillPath(arrowBrush, arrowPath);

			// Release resources
			arrowPen.Dispose();
			arrowBrush.Dispose();

			// Returns the padding box inset by one pixel on every side, so the Top example yields
			// (5,6,11,8); the arrow itself is not clipped to this box.
			return new Rectangle(boundsPath.Left + 1, boundsPath.Top + 1, boundsPath.Width - 2, boundsPath.Height - 2);
		}

		/// <summary>
		/// Draws three horizontal lines on rows bounds.Bottom - 1, - 2 and - 3, with shorter ends
		/// that leave room for rounded corners. Pass extendedSide as Left or Right to run the lines
		/// flush to that side; for example, rounding 3 with no extension draws the outer line from
		/// Left+3 to Right-3, the middle from Left+2 to Right-2 and the inner from Left+1 to
		/// Right-3.
		/// </summary>
		private static void DrawBottomEdge(Graphics graphics,
											int rounding,
											Pen veryBottomPen, Pen bottomPen, Pen slightlyBottomPen,
											Rectangle bounds,
											int extendedSide)
		{
			int singleOffset = rounding;
			int doubleOffset = rounding - 1;
			int tripleOffset = 1;
			int opticalOffsetStart = rounding + 0;
			int opticalOffsetEnd = 2;
			int widerOpticalOffsetEnd = 3;
			if (extendedSide == RectangleEdge.Left)
			{
				singleOffset = 0;
				doubleOffset = 0;
				tripleOffset = 0;
			}
			else if (extendedSide == RectangleEdge.Right)
			{
				opticalOffsetEnd = 0;
				widerOpticalOffsetEnd = 0;
				opticalOffsetStart = 0;
			}

			graphics.DrawLine(veryBottomPen,
							  bounds.Left + singleOffset, bounds.Bottom - 1,
							  bounds.Right - opticalOffsetStart, bounds.Bottom - 1);
			graphics.DrawLine(bottomPen,
							  bounds.Left + doubleOffset, bounds.Bottom - 2,
							  bounds.Right - opticalOffsetEnd, bounds.Bottom - 2);
			graphics.DrawLine(slightlyBottomPen,
							  bounds.Left + tripleOffset, bounds.Bottom - 3,
							  bounds.Right - widerOpticalOffsetEnd, bounds.Bottom - 3);
		}

		/// <summary>
		/// Draws two parallel V shapes (a double chevron) that point to the given side: one from
		/// the edge midpoints to the pointing edge, and a second that is shifted half the bounds
		/// back. The call sets SmoothingMode to AntiAlias on the caller's Graphics and leaves it
		/// set.
		/// </summary>
		public static void DrawChevron(Graphics graphics, Rectangle bounds, Color color, Orientation orientation)
		{
			int left = bounds.Left;
			int top = bounds.Top;
			int middleHorizontal = bounds.Left + bounds.Width / 2;
			int middleVertical = bounds.Top + bounds.Height / 2;
			int right = bounds.Right;
			int bottom = bounds.Bottom;

			Pen chevronPen = new Pen(color, 1.0F);

			graphics.SmoothingMode = SmoothingMode.AntiAlias;

			if (orientation == Orientation.Top)
			{
				graphics.DrawLine(chevronPen, left, middleVertical, middleHorizontal, top);
				graphics.DrawLine(chevronPen, middleHorizontal, top, right, middleVertical);
				graphics.DrawLine(chevronPen, left, bottom, middleHorizontal, middleVertical);
				graphics.DrawLine(chevronPen, middleHorizontal, middleVertical, right, bottom);
			}
			else if (orientation == Orientation.Bottom)
			{
				graphics.DrawLine(chevronPen, left, top, middleHorizontal, middleVertical);
				graphics.DrawLine(chevronPen, middleHorizontal, middleVertical, right, top);
				graphics.DrawLine(chevronPen, left, middleVertical, middleHorizontal, bottom);
				graphics.DrawLine(chevronPen, middleHorizontal, bottom, right, middleVertical);
			}
			else if (orientation == Orientation.Left)
			{
				graphics.DrawLine(chevronPen, middleHorizontal, top, left, middleVertical);
				graphics.DrawLine(chevronPen, left, middleVertical, middleHorizontal, bottom);
				graphics.DrawLine(chevronPen, right, top, middleHorizontal, middleVertical);
				graphics.DrawLine(chevronPen, middleHorizontal, middleVertical, right, bottom);
			}
			else if (orientation == Orientation.Right)
			{
				graphics.DrawLine(chevronPen, left, top, middleHorizontal, middleVertical);
				graphics.DrawLine(chevronPen, middleHorizontal, middleVertical, left, bottom);
				graphics.DrawLine(chevronPen, middleHorizontal, top, right, middleVertical);
				graphics.DrawLine(chevronPen, right, middleVertical, middleHorizontal, bottom);
			}

			chevronPen.Dispose();
		}

		public static void DrawDisabledImage(int opacity, Rectangle clipRectangle, Graphics graphics, Rectangle imageBounds, Image image)
		{
			// Does nothing when the image lies wholly outside the clip rectangle.
			if (clipRectangle.IntersectsWith(imageBounds))
			{
				ImageAttributes attributes = new ImageAttributes();
				// Each output colour channel becomes 0.28 * (R + G + B), which turns the image
				// grey and slightly dims it; for example, white gives 0.84 in every channel. Alpha
				// is scaled by opacity / 255.
				float[][] colorMatrixElements = {
												new float[] {0.28f, 0.28f, 0.28f, 0, 0},
												new float[] {0.28f, 0.28f, 0.28f, 0, 0},
												new float[] {0.28f, 0.28f, 0.28f, 0, 0},
												new float[] {0,			0,			0,			opacity / 255f, 0},
												new float[] {0,			0,			0,			0, 1}
											};
				attributes.SetColorMatrix(new ColorMatrix(colorMatrixElements));
				graphics.DrawImage(
					image,
					imageBounds,
					0,
					0,
					image.Width,
					image.Height,
					GraphicsUnit.Pixel,
					attributes);
			}
		}

		/// <summary>
		/// Draws a bevelled marker between start and end: black lines on the bottom and right,
		/// white lines on the left and top, and two inner lines in the back colour scaled by
		/// ModifyIntensity(0.85). It is vertical when the Y values differ; otherwise it is
		/// horizontal on rows start.Y - 1 through start.Y + 2.
		/// </summary>
		public static void DrawDropLocationIndicator(Graphics graphics, Color backColor, Point start, Point end)
		{
			Pen intensivePen = new Pen(ColorManagement.ModifyIntensity(backColor, 0.85F));
			// Simple vertical line
			if (start.Y != end.Y)
			{
				// Draw dark drop line
				graphics.DrawLine(Pens.Black, start.X - 1, end.Y, end.X + 2, end.Y);
				graphics.DrawLine(Pens.Black, end.X + 2, end.Y, end.X + 2, start.Y);

				//Draw bright drop line
				graphics.DrawLine(Pens.White, start.X - 1, end.Y, start.X - 1, start.Y);
				graphics.DrawLine(Pens.White, start.X - 1, start.Y, end.X + 2, start.Y);

				//Draw icon drop line
				graphics.DrawLine(intensivePen, start.X, start.Y + 1, start.X, end.Y - 1);
				graphics.DrawLine(intensivePen, start.X + 1, start.Y + 1, start.X + 1, end.Y - 1);

			}

			// Simple horizontal line
			else
			{
				// Draw dark drop line
				graphics.DrawLine(Pens.Black, start.X, start.Y + 2, end.X, start.Y + 2);
				graphics.DrawLine(Pens.Black, end.X, start.Y + 2, end.X, start.Y - 1);

				// Draw bright drop line
				graphics.DrawLine(Pens.White, start.X, start.Y + 2, start.X, start.Y - 1);
				graphics.DrawLine(Pens.White, start.X, start.Y - 1, end.X, start.Y - 1);

				// Draw icon drop line
				graphics.DrawLine(intensivePen, start.X + 1, start.Y, end.X - 1, start.Y);
				graphics.DrawLine(intensivePen, start.X + 1, start.Y + 1, end.X - 1, start.Y + 1);
			}

			intensivePen.Dispose();
		}

		/// <summary>
		/// Draws a three-line bevel inside bounds, using light pens on the top and left and dark
		/// pens on the bottom and right, with the two sets swapped when depressed. The excluded
		/// side is skipped, and it is passed on as extendedSide so that the neighbouring edges run
		/// all the way to the open side.
		/// </summary>
		public static void DrawEdgeLightEffect(Graphics graphics,
											   int opacity,
											   bool depressed,
											   Rectangle bounds,
											   int rounding,
											   int excludedSide)
		{
			// Calculate the pens to use
			Pen veryLeftPen, leftPen, slightlyLeftPen,
				   veryRightPen, rightPen, slightlyRightPen;
			GetPens(opacity, depressed,
					out veryLeftPen, out leftPen, out slightlyLeftPen,
					out veryRightPen, out rightPen, out slightlyRightPen);

			// Shrinks by one so that Right and Bottom name the last pixel inside bounds, which the
			// edge helpers then step inward from.
			Rectangle wideBounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1);

			// Draw top part
			if (excludedSide != RectangleEdge.Top)
				DrawTopEdge(graphics, rounding, veryLeftPen, leftPen, slightlyLeftPen, wideBounds, excludedSide);

			// Draw bottom part
			if (excludedSide != RectangleEdge.Bottom)
				DrawBottomEdge(graphics, rounding, veryRightPen, rightPen, slightlyRightPen, wideBounds, excludedSide);

			// Draw left part
			if (excludedSide != RectangleEdge.Left)
				DrawLeftEdge(graphics, rounding, veryLeftPen, leftPen, slightlyLeftPen, wideBounds, excludedSide);

			// Draw right part
			if (excludedSide != RectangleEdge.Right)
				DrawRightEdge(graphics, rounding, veryRightPen, rightPen, slightlyRightPen, wideBounds, excludedSide);

			// Release resources
			veryLeftPen.Dispose();
			leftPen.Dispose();
			slightlyLeftPen.Dispose();
			veryRightPen.Dispose();
			rightPen.Dispose();
			slightlyRightPen.Dispose();
		}

		/// <summary>
		/// Paints a tooltip as a solid colour, then a top-to-bottom gradient from translucent white
		/// to translucent black, then a one-pixel border, with the text drawn last so it stays on
		/// top. The drawing uses origin (0,0) with the size of e.Bounds.
		/// </summary>
		public static void DrawGradientTip(DrawToolTipEventArgs e, Pen borderPen, Color color)
		{
			Brush glassBrush = new System.Drawing.Drawing2D.LinearGradientBrush(
				e.Bounds,
				Color.FromArgb(150, Color.White),
				Color.FromArgb(80, Color.Black),
				90.0F);

			Brush backBrush = new SolidBrush(color);
			e.Graphics.FillRectangle(backBrush, new Rectangle(0, 0, e.Bounds.Width, e.Bounds.Height));

			e.Graphics.FillRectangle(glassBrush, new Rectangle(0, 0, e.Bounds.Width, e.Bounds.Height));
			e.Graphics.DrawRectangle(borderPen, new Rectangle(0, 0, e.Bounds.Width - 1, e.Bounds.Height - 1));
			e.DrawText();

			glassBrush.Dispose();
			backBrush.Dispose();
		}

		/// <summary>
		/// Draws three vertical lines at bounds.Left + 1, + 2 and + 3. Top as extendedSide zeroes
		/// the top insets, and Bottom zeroes the bottom insets, so the lines run flush into that
		/// side.
		/// </summary>
		private static void DrawLeftEdge(Graphics graphics,
										 int rounding,
										 Pen veryLeftPen, Pen leftPen, Pen slightlyLeftPen,
										 Rectangle bounds,
										 int extendedSide)
		{
			int singleOffset = rounding;
			int doubleOffset = 3;
			int tripleOffset = 4;
			int opticalOffsetStart = rounding;
			int opticalOffsetEnd = rounding - 1;
			int widerOpticalOffsetEnd = 1;
			if (extendedSide == RectangleEdge.Top)
			{
				singleOffset = 0;
				doubleOffset = 0;
				tripleOffset = 0;
			}
			else if (extendedSide == RectangleEdge.Bottom)
			{
				opticalOffsetEnd = 0;
				opticalOffsetStart = 0;
				widerOpticalOffsetEnd = 0;
			}

			graphics.DrawLine(veryLeftPen,
							  bounds.Left + 1, bounds.Top + singleOffset,
							  bounds.Left + 1, bounds.Bottom - opticalOffsetStart);
			graphics.DrawLine(leftPen,
							  bounds.Left + 2, bounds.Top + doubleOffset,
							  bounds.Left + 2, bounds.Bottom - opticalOffsetEnd);
			graphics.DrawLine(slightlyLeftPen,
							  bounds.Left + 3, bounds.Top + tripleOffset,
							  bounds.Left + 3, bounds.Bottom - widerOpticalOffsetEnd);
		}

		/// <summary>
		/// Splits bounds into thirds and halves. For bounds (0,0,12,12), the thirds fall at 4 and 8
		/// and the half at 6.
		/// </summary>
		public static void DrawPin(Graphics graphics, Rectangle bounds, Color color, bool down)
		{
			Pen pen = new Pen(color);

			int top = bounds.Top;
			int left = bounds.Left;
			int oneThirdX = bounds.Left + bounds.Width / 3;
			int oneThirdY = bounds.Top + bounds.Height / 3;
			int halfX = bounds.Left + bounds.Width / 2;
			int halfY = bounds.Top + bounds.Height / 2;
			int twoThirdX = bounds.Left + bounds.Width * 2 / 3;
			int twoThirdY = bounds.Top + bounds.Height * 2 / 3;
			int bottom = bounds.Top + bounds.Height;
			int right = bounds.Left + bounds.Width;

			// Pin not pressed: a horizontal needle from the left edge to the first third at half
			// height, a short cross bar, and a body rectangle to the right.
			if (!down)
			{
				graphics.DrawLine(pen, left, halfY, oneThirdX, halfY);
				graphics.DrawLine(pen, oneThirdX, oneThirdY - 1, oneThirdX, twoThirdY + 1);
				graphics.DrawRectangle(pen, new Rectangle(oneThirdX, oneThirdY, bounds.Width * 2 / 3, twoThirdY - oneThirdY));

				graphics.DrawLine(pen, oneThirdX, twoThirdY - 1, right, twoThirdY - 1);
			}
			else
			{
				// Pin pressed: the body stands upright from the top, with a cross bar at two
				// thirds of the height and a needle from there down to the bottom at the
				// horizontal centre.
				graphics.DrawRectangle(pen, new Rectangle(oneThirdX, top, bounds.Width / 3, twoThirdY - top));

				graphics.DrawLine(pen, twoThirdX - 1, top, twoThirdX - 1, twoThirdY);
				graphics.DrawLine(pen, oneThirdX - 1, twoThirdY, twoThirdX + 1, twoThirdY);
				graphics.DrawLine(pen, halfX, twoThirdY, halfX, bottom);
			}

			pen.Dispose();
		}

		/// <summary>
		/// Shrinks by one because Graphics.DrawRectangle covers width + 1 pixels; a 10 by 10
		/// rectangle at the origin is then outlined on pixels 0 through 9.
		/// </summary>
		public static void DrawRectangle(Graphics graphics, Pen pen, Rectangle rectangle)
		{
			Rectangle boundsOutline = new Rectangle(rectangle.Left, rectangle.Top, rectangle.Width - 1, rectangle.Height - 1);
			graphics.DrawRectangle(pen, boundsOutline);
		}

		private static void DrawRightEdge(Graphics graphics,
										  int rounding,
										  Pen veryRightPen, Pen rightPen, Pen slightlyRightPen,
										  Rectangle bounds,
										  int extendedSide)
		{
			int singleOffset = rounding;
			int doubleOffset = rounding - 1;
			int tripleOffset = 1;
			int opticalOffsetStart = rounding;
			int opticalOffsetEnd = 3;
			int widerOpticalOffsetEnd = 4;
			if (extendedSide == RectangleEdge.Top)
			{
				singleOffset = 0;
				doubleOffset = 0;
				tripleOffset = 0;
			}
			else if (extendedSide == RectangleEdge.Bottom)
			{
				opticalOffsetEnd = 0;
				opticalOffsetStart = 0;
				widerOpticalOffsetEnd = 0;
			}

			graphics.DrawLine(veryRightPen,
							  bounds.Right - 1, bounds.Top + singleOffset,
							  bounds.Right - 1, bounds.Bottom - opticalOffsetStart);
			graphics.DrawLine(rightPen,
							  bounds.Right - 2, bounds.Top + doubleOffset,
							  bounds.Right - 2, bounds.Bottom - opticalOffsetEnd);
			graphics.DrawLine(slightlyRightPen,
							  bounds.Right - 3, bounds.Top + tripleOffset,
							  bounds.Right - 3, bounds.Bottom - widerOpticalOffsetEnd);
		}

		/// <summary>
		/// sides is a bit mask of RectangleSide flags, and each set flag draws that side on the
		/// one-pixel-smaller outline. A value of zero draws nothing.
		/// </summary>
		public static void DrawSidesOfRectangle(Graphics graphics, Pen pen, Rectangle rectangle, int sides)
		{
			Rectangle boundsOutline = new Rectangle(rectangle.Left, rectangle.Top, rectangle.Width - 1, rectangle.Height - 1);
			if ((sides & RectangleSide.Top) != 0)
				graphics.DrawLine(pen, boundsOutline.Left, boundsOutline.Top, boundsOutline.Right, boundsOutline.Top);
			if ((sides & RectangleSide.Right) != 0)
				graphics.DrawLine(pen, boundsOutline.Right, boundsOutline.Top, boundsOutline.Right, boundsOutline.Bottom);
			if ((sides & RectangleSide.Bottom) != 0)
				graphics.DrawLine(pen, boundsOutline.Right, boundsOutline.Bottom, boundsOutline.Left, boundsOutline.Bottom);
			if ((sides & RectangleSide.Left) != 0)
				graphics.DrawLine(pen, boundsOutline.Left, boundsOutline.Bottom, boundsOutline.Left, boundsOutline.Top);
		}

		/// <summary>
		/// Repeats a four-line pattern down bounds: one white line, then a half-opacity black line,
		/// a black line and another half-opacity black line. Starting at Top 0, the rows are white
		/// at 0, separator at 1, dark at 2, separator at 3 and white at 4. The loop checks the
		/// bound only at the start of each band, so a dark band can draw up to two rows below
		/// bounds.Bottom.
		/// </summary>
		public static void DrawStripes(Graphics graphics, int whiteOpacity, int blackOpacity, Rectangle bounds)
		{
			int plainBandY = 1;
			int darkBandY = 1;
			int separateBandY = 1;
			Pen plainPen = new Pen(Color.FromArgb(whiteOpacity, Color.White), plainBandY);
			Pen darkPen = new Pen(Color.FromArgb(blackOpacity, Color.Black), darkBandY);
			Pen separatingPen = new Pen(Color.FromArgb(blackOpacity / 2, Color.Black), separateBandY);
			bool plain = true;
			for (int y = bounds.Top; y < bounds.Bottom; )
			{
				if (plain)
				{
					graphics.DrawLine(plainPen, bounds.Left, y, bounds.Right, y);
					y += plainBandY;
				}
				else
				{
					graphics.DrawLine(separatingPen, bounds.Left, y, bounds.Right, y);
					y += separateBandY;

					graphics.DrawLine(darkPen, bounds.Left, y, bounds.Right, y);
					y += darkBandY;

					graphics.DrawLine(separatingPen, bounds.Left, y, bounds.Right, y);
					y += separateBandY;
				}

				plain = !plain;
			}

			plainPen.Dispose();
			darkPen.Dispose();
			separatingPen.Dispose();
		}

		/// <summary>
		/// Uses the mask returned by RectangleEdge.ExcludeSide with the same bit tests and drawing
		/// order as DrawSidesOfRectangle.
		/// </summary>
		public static void DrawThreeSidesOfRectangle(Graphics graphics, Pen pen, Rectangle rectangle, int exludedSide)
		{
			Rectangle boundsOutline = new Rectangle(rectangle.Left, rectangle.Top, rectangle.Width - 1, rectangle.Height - 1);

			int includedSides = RectangleEdge.ExcludeSide(exludedSide);
			if ((includedSides & RectangleSide.Top) != 0)
				graphics.DrawLine(pen, boundsOutline.Left, boundsOutline.Top, boundsOutline.Right, boundsOutline.Top);
			if ((includedSides & RectangleSide.Right) != 0)
				graphics.DrawLine(pen, boundsOutline.Right, boundsOutline.Top, boundsOutline.Right, boundsOutline.Bottom);
			if ((includedSides & RectangleSide.Bottom) != 0)
				graphics.DrawLine(pen, boundsOutline.Right, boundsOutline.Bottom, boundsOutline.Left, boundsOutline.Bottom);
			if ((includedSides & RectangleSide.Left) != 0)
				graphics.DrawLine(pen, boundsOutline.Left, boundsOutline.Bottom, boundsOutline.Left, boundsOutline.Top);
		}

		/// <summary>
		/// Draws three horizontal lines on rows bounds.Top + 1, + 2 and + 3. Left as extendedSide
		/// zeroes the left insets, and Right zeroes the right insets.
		/// </summary>
		private static void DrawTopEdge(Graphics graphics,
										int rounding,
										Pen veryTopPen, Pen topPen, Pen slightlyTopPen,
										Rectangle bounds,
										int extendedSide)
		{
			int singleOffset = rounding;
			int doubleOffset = 2;
			int tripleOffset = 3;
			int opticalOffsetStart = rounding;
			int opticalOffsetEnd = rounding - 1;
			int widerOpticalOffsetEnd = 1;
			if (extendedSide == RectangleEdge.Left)
			{
				singleOffset = 0;
				doubleOffset = 0;
				tripleOffset = 0;
			}
			else if (extendedSide == RectangleEdge.Right)
			{
				opticalOffsetEnd = 0;
				opticalOffsetStart = 0;
				widerOpticalOffsetEnd = 0;
			}

			graphics.DrawLine(veryTopPen,
							  bounds.Left + singleOffset, bounds.Top + 1,
							  bounds.Right - opticalOffsetStart, bounds.Top + 1);
			graphics.DrawLine(topPen,
							  bounds.Left + doubleOffset, bounds.Top + 2,
							  bounds.Right - opticalOffsetEnd, bounds.Top + 2);
			graphics.DrawLine(slightlyTopPen,
							  bounds.Left + tripleOffset, bounds.Top + 3,
							  bounds.Right - widerOpticalOffsetEnd, bounds.Top + 3);
		}

		public static void DrawTransparentImage(int opacity, Rectangle clipRectangle, Graphics graphics, Rectangle imageBounds, Image image)
		{
			if (clipRectangle.IntersectsWith(imageBounds))
			{
				// At full opacity the image is drawn directly, without a colour matrix.
				if (opacity == 255)
				{
					graphics.DrawImage(image, imageBounds);
				}
				else
				{
					// Keeps the colours and multiplies alpha by opacity / 255; for example, 128
					// gives about 0.502. The matrix is applied only to the Bitmap adjustment type.
					float[][] colorMatrixElements ={	new float[] {1,0,0,0,0},
													   new float[] {0,1,0,0,0},
													   new float[] {0,0,1,0,0},
													   new float[] {0,0,0,opacity / 255f,0},
													   new float[] {0,0,0,0,1}};
					ColorMatrix colorMatrix = new System.Drawing.Imaging.ColorMatrix(colorMatrixElements);
					ImageAttributes imageAttributes = new System.Drawing.Imaging.ImageAttributes();
					imageAttributes.SetColorMatrix(colorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
					graphics.DrawImage(image, imageBounds, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imageAttributes);
				}
			}
		}

		/// <summary>
		/// Fills exactly the given rectangle, without the minus-one adjustment the outline helpers
		/// apply.
		/// </summary>
		public static void FillRectangle(Graphics graphics, Brush brush, Rectangle rectangle)
		{
			graphics.FillRectangle(brush, rectangle);
		}

		/// <summary>
		/// Shrinks width and height by one, undoing BorderToFillRectangle.
		/// </summary>
		public static Rectangle FillToBorderRectangle(Rectangle rectangle)
		{
			return new Rectangle(rectangle.Left, rectangle.Top, rectangle.Width - 1, rectangle.Height - 1);
		}

		private static void GetPens(int opacity,
									   bool depressed,
									   out Pen veryLeftPen, out Pen leftPen, out Pen slightlyLeftPen,
									   out Pen veryRightPen, out Pen rightPen, out Pen slightlyRightPen)
		{
			// Each alpha is a base value scaled by opacity / 255 in integer arithmetic; opacity
			// 128 gives 140 * 128 / 255 = 70. Opacity is expected to be in 0–255, as ClipOpacity
			// produces, because any alpha outside 0–255 makes Color.FromArgb throw.
			Pen penWhite130 = new Pen(Color.FromArgb(140 * opacity / 255, Color.White));
			Pen penWhite100 = new Pen(Color.FromArgb(100 * opacity / 255, Color.White));
			Pen penWhite60 = new Pen(Color.FromArgb(60 * opacity / 255, Color.White));
			Pen penBlack75 = new Pen(Color.FromArgb(75 * opacity / 255, Color.Black));
			Pen penBlack50 = new Pen(Color.FromArgb(50 * opacity / 255, Color.Black));
			Pen penBlack25 = new Pen(Color.FromArgb(25 * opacity / 255, Color.Black));

			veryLeftPen = depressed ? penBlack75 : penWhite130;
			leftPen = depressed ? penBlack50 : penWhite100;
			slightlyLeftPen = depressed ? penBlack25 : penWhite60;
			veryRightPen = depressed ? penWhite130 : penBlack75;
			rightPen = depressed ? penWhite100 : penBlack50;
			slightlyRightPen = depressed ? penWhite60 : penBlack25;
		}

		/// <summary>
		/// Uses the same radius for all four corners.
		/// </summary>
		public static GraphicsPath RoundedRectangle(bool forFilling, Rectangle bounds, int rounding)
		{
			return RoundedRectangle(forFilling, bounds, rounding, rounding, rounding, rounding);
		}

		/// <summary>
		/// Traces the outline clockwise, starting with the left edge going up. Each corner arc has
		/// a diameter of twice its rounding, and a rounding of 0 skips the arc so that the corner
		/// stays square. When the path is not for filling, the bounds shrink by one so that a pen
		/// stroke lands inside the original rectangle; for example, (0,0,20,10) with rounding 3
		/// uses Right 19 and Bottom 9, and its top-left arc sits in the box (0,0,6,6).
		/// </summary>
		public static GraphicsPath RoundedRectangle(bool forFilling, Rectangle bounds, int topLeftRounding, int topRightRounding, int bottomRightRounding, int bottomLeftRounding)
		{
			GraphicsPath path = new GraphicsPath();
			if (!forFilling)
			{
				bounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1);
			}
			path.AddLine(new Point(bounds.Left, bounds.Bottom - bottomLeftRounding), new Point(bounds.Left, bounds.Top + topLeftRounding));
			if (topLeftRounding > 0)
				path.AddArc(bounds.Left, bounds.Top, 2 * topLeftRounding, 2 * topLeftRounding, 180, 90);
			path.AddLine(new Point(bounds.Left + topLeftRounding, bounds.Top), new Point(bounds.Right - topRightRounding, bounds.Top));
			if (topRightRounding > 0)
				path.AddArc(bounds.Right - 2 * topRightRounding, bounds.Top, 2 * topRightRounding, 2 * topRightRounding, 270, 90);
			path.AddLine(new Point(bounds.Right, bounds.Top + topRightRounding), new Point(bounds.Right, bounds.Bottom - bottomRightRounding));
			if (bottomRightRounding > 0)
				path.AddArc(bounds.Right - 2 * bottomRightRounding, bounds.Bottom - 2 * bottomRightRounding, 2 * bottomRightRounding, 2 * bottomRightRounding, 0, 90);
			path.AddLine(new Point(bounds.Right - bottomRightRounding, bounds.Bottom), new Point(bounds.Left + bottomLeftRounding, bounds.Bottom));
			if (bottomLeftRounding > 0)
				path.AddArc(bounds.Left, bounds.Bottom - 2 * bottomLeftRounding, 2 * bottomLeftRounding, 2 * bottomLeftRounding, 90, 90);
			path.CloseFigure();
			return path;
		}

		/// <summary>
		/// An odd height gives the extra row to the top part; for example, a height of 9 splits
		/// into a top of 5 and a bottom of 4 that starts 5 rows down.
		/// </summary>
		public static void SplitRectangleNorthSouth(Rectangle rectangle, out Rectangle topRectangle, out Rectangle bottomRectangle)
		{
			int height = (rectangle.Height + 1) / 2;

			topRectangle = new Rectangle(rectangle.Left, rectangle.Top, rectangle.Width, height);
			bottomRectangle = new Rectangle(rectangle.Left, rectangle.Top + height, rectangle.Width, rectangle.Height / 2);
		}

		/// <summary>
		/// Uses the same radius for all four corners.
		/// </summary>
		public static GraphicsPath ThreeSidedRoundedRectangle(bool forFilling, Rectangle bounds, int rounding, int excludedSide)
		{
			return ThreeSidedRoundedRectangle(forFilling, bounds, rounding, rounding, rounding, rounding, excludedSide);
		}

		public static GraphicsPath ThreeSidedRoundedRectangle(bool forFilling, Rectangle bounds, int topLeftRounding, int topRightRounding, int bottomRightRounding, int bottomLeftRounding, int excludedSide)
		{
			GraphicsPath path = new GraphicsPath();
			// The value -1 is skipped here because RoundedRectangle shrinks the bounds itself, and
			// doing both would shrink the outline twice.
			if (!forFilling && excludedSide != -1)
			{
				bounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1);
			}

			// -1 gives a closed rounded rectangle, and 0 and 3 give an empty path. The remaining
			// cases build an open path without CloseFigure that starts at one end of the excluded
			// side and goes around to the other end; the two corners next to that side stay
			// square.
			switch (excludedSide)
			{
				case -1: return RoundedRectangle(forFilling, bounds, topLeftRounding, topRightRounding, bottomRightRounding, bottomLeftRounding);
				case 0:
				case 3: return path;
				case RectangleEdge.Top:
					path.AddLine(new Point(bounds.Right, bounds.Top), new Point(bounds.Right, bounds.Bottom - bottomRightRounding));
					if (bottomRightRounding > 0)
						path.AddArc(bounds.Right - 2 * bottomRightRounding, bounds.Bottom - 2 * bottomRightRounding, 2 * bottomRightRounding, 2 * bottomRightRounding, 0, 90);
					path.AddLine(new Point(bounds.Right - bottomRightRounding, bounds.Bottom), new Point(bounds.Left + bottomLeftRounding, bounds.Bottom));
					if (bottomLeftRounding > 0)
						path.AddArc(bounds.Left, bounds.Bottom - 2 * bottomLeftRounding, 2 * bottomLeftRounding, 2 * bottomLeftRounding, 90, 90);
					path.AddLine(new Point(bounds.Left, bounds.Bottom - bottomLeftRounding), new Point(bounds.Left, bounds.Top));
					return path;
				case RectangleEdge.Bottom:
					path.AddLine(new Point(bounds.Left, bounds.Bottom), new Point(bounds.Left, bounds.Top + topLeftRounding));
					if (topLeftRounding > 0)
						path.AddArc(bounds.Left, bounds.Top, 2 * topLeftRounding, 2 * topLeftRounding, 180, 90);
					path.AddLine(new Point(bounds.Left + topLeftRounding, bounds.Top), new Point(bounds.Right - topRightRounding, bounds.Top));
					if (topRightRounding > 0)
						path.AddArc(bounds.Right - 2 * topRightRounding, bounds.Top, 2 * topRightRounding, 2 * topRightRounding, 270, 90);
					path.AddLine(new Point(bounds.Right, bounds.Top + topRightRounding), new Point(bounds.Right, bounds.Bottom));
					return path;
				case RectangleEdge.Left:
					path.AddLine(new Point(bounds.Left, bounds.Top), new Point(bounds.Right - topRightRounding, bounds.Top));
					if (topRightRounding > 0)
						path.AddArc(bounds.Right - 2 * topRightRounding, bounds.Top, 2 * topRightRounding, 2 * topRightRounding, 270, 90);
					path.AddLine(new Point(bounds.Right, bounds.Top + topRightRounding), new Point(bounds.Right, bounds.Bottom - bottomRightRounding));
					if (bottomRightRounding > 0)
						path.AddArc(bounds.Right - 2 * bottomRightRounding, bounds.Bottom - 2 * bottomRightRounding, 2 * bottomRightRounding, 2 * bottomRightRounding, 0, 90);
					path.AddLine(new Point(bounds.Right - bottomRightRounding, bounds.Bottom), new Point(bounds.Left, bounds.Bottom));
					return path;
				default:
					// Any other value of excludedSide, apart from Right, falls through and returns
					// an empty path.
					if (excludedSide == RectangleEdge.Right)
					{
						path.AddLine(new Point(bounds.Right, bounds.Bottom), new Point(bounds.Left + bottomLeftRounding, bounds.Bottom));
						if (bottomLeftRounding > 0)
							path.AddArc(bounds.Left, bounds.Bottom - 2 * bottomLeftRounding, 2 * bottomLeftRounding, 2 * bottomLeftRounding, 90, 90);
						path.AddLine(new Point(bounds.Left, bounds.Bottom - bottomLeftRounding), new Point(bounds.Left, bounds.Top + topLeftRounding));
						if (topLeftRounding > 0)
							path.AddArc(bounds.Left, bounds.Top, 2 * topLeftRounding, 2 * topLeftRounding, 180, 90);
						path.AddLine(new Point(bounds.Left + topLeftRounding, bounds.Top), new Point(bounds.Right, bounds.Top));
						return path;
					}

					return path;
			}
		}

		/// <summary>
		/// A rectangle with zero or negative width or height counts as not visible.
		/// </summary>
		public static bool Visible(Rectangle itemRectangle)
		{
			// Check for elements with no visible size
			if (itemRectangle.Width <= 0) return false;
			if (itemRectangle.Height <= 0) return false;
			return true;
		}

		public static bool Visible(Rectangle clipRectangle, Rectangle itemRectangle)
		{
			// The item must have a positive size and also overlap the clip rectangle.
			if (!Visible(itemRectangle))
				return false;

			if (!clipRectangle.IntersectsWith(itemRectangle))
				return false;

			return true;
		}

		/// <summary>
		/// Both Color.Empty and any colour with an alpha of 0 count as invisible.
		/// </summary>
		public static bool Visible(Color color)
		{
			// Never shown!
			if (color == Color.Empty)
				return false;

			return color.A != 0;
		}

		#endregion
	}
}
