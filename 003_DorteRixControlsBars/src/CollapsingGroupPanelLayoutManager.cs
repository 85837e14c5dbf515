/*
 * Computes the pixel rectangles of a collapsible group panel: outer border, header, header line,
 * body, footer line and footer, plus the image, text and button areas inside the header and
 * footer. LayoutCollapsingGroupPanel is the entry point. When the panel is collapsed horizontally
 * it lays out only a narrow strip header. Otherwise it runs header, header line, footer, footer
 * line, body and border in that order, because each later step reads rectangles stored by the
 * earlier ones. CalculateCollapseDimensions uses the expanded size to work out how much space the
 * header and footer reach into, stores those lengths and writes the collapsed width and height
 * back to the panel. Every result is cached in a private field and read through a property, and
 * all inputs are read from the panel given to the constructor.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;
namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Each instance serves only the panel passed to its constructor; the rectangle properties
	/// return whatever the most recent layout call stored, so reading them before any layout gives
	/// default rectangles.
	/// </summary>
	internal class CollapsingGroupPanelLayoutManager
	{

	#region Spacing

	#region Fields

	/// <summary>
	/// Gap between a border and the content inside it, applied on both sides; a header with a
	/// border width of 1 spends 1 + 4 + 4 + 1 = 10 pixels on frame and margins around its content.
	/// </summary>
	private int pBorderMargin = 4;

	/// <summary>
	/// Gap between neighbouring items, such as image and text or text and button, and between items
	/// stacked in the strip header.
	/// </summary>
	private int pInternalMargin = 2;

	/// <summary>
	/// Side of the square expand/collapse or pin button; it is also the minimum content height of
	/// the header and the minimum content width of the strip header.
	/// </summary>
	private int pControlDimension = 12;

	#endregion

	#region Private Methods

	/// <summary>
	/// Calculates the bottom of where we should show the header image.
	/// </summary>
	/// <param name="headerLeadingSpace">The header leading space.</param>
	/// <param name="headerHeight">Height of the header.</param>
	/// <returns>What the bottom of the header image should be.</returns>
	private int CalculateBottomOfHeaderImage(int headerLeadingSpace, int headerHeight)
		{
		// A missing image counts as height 0, so the layouts below collapse to positions inside
		// the header band.
		int imageHeight = pPanel.HeaderImage != null ? pPanel.HeaderImage.Height : 0;

		// Vertical middle of the header band measured from the panel top. With padding 0, leading
		// 0, border 1 and header height 20, it is 0 + 0 + 1 + 10 = 11.
		int topOfImageIfFilled = pPanel.Padding.Top + headerLeadingSpace + pPanel.BorderWidth
			+ headerHeight / 2;

		int bottomOfImage = 0;

		switch (pPanel.HeaderImageLayout)
			{
			case CollapsingGroupPanelImageLayout.Central:
				// The image is centred on the band middle, so its bottom is the middle plus half
				// the image height rounded up: a 30 pixel image with middle 11 ends at 11 + 15 =
				// 26.
				bottomOfImage = topOfImageIfFilled + (imageHeight + 1) / 2;
				break;

			case CollapsingGroupPanelImageLayout.ExtendAbove:
				// The image bottom lines up with the bottom of the header content area, which is
				// the header bottom minus the header border and margin; any extra height extends
				// upward into the leading space.
				bottomOfImage = pPanel.Padding.Top + headerLeadingSpace + pPanel.BorderWidth + headerHeight
					- (pPanel.HeaderBorderWidth + pBorderMargin);
				break;

			case CollapsingGroupPanelImageLayout.ExtendBelow:
				// The image top lines up with the top of the header content area, so the bottom is
				// that top plus the full image height and can go below the header.
				bottomOfImage = pPanel.Padding.Top + headerLeadingSpace + pPanel.BorderWidth
					+ pPanel.HeaderBorderWidth + pBorderMargin + imageHeight;
				break;

			case CollapsingGroupPanelImageLayout.SizeToImage:
				// Same formula as Central; here the header height has already grown to fit the
				// image, so the result stays within the header band.
				bottomOfImage = topOfImageIfFilled + (imageHeight + 1) / 2;
				break;
			}

		// An image layout outside the four cases leaves 0, which the Math.Max in
		// CalculateCollapseDimensions ignores.
		return (bottomOfImage);
		}

	/// <summary>
	/// Works from ExpandedHeight and ExpandedWidth, so the result does not depend on the panel's
	/// current size. For any direction other than Vertical, the panel keeps its expanded height and
	/// shrinks to the strip width. For Vertical, it keeps its width and shrinks to the header
	/// extent, plus the footer extent when the footer stays visible.
	/// </summary>
	public void CalculateCollapseDimensions()
		{
		// Calculate header leading space.
		int headerHeight = CalculateHeaderHeight();

		// Leading space is room above the header for an image that extends above it; it is zero
		// unless the image is larger than the header.
		int headerLeadingSpace = CalculateHeaderLeadingSpace();

		int footerTrailingSpace = CalculateFooterTrailingSpace();

		// Despite the name, this is the y of the bottom of the header line, counted from the panel
		// top.
		int topOfTotalHeader = pPanel.Padding.Top + headerLeadingSpace + pPanel.BorderWidth
			+ headerHeight + pPanel.HeaderLineHeight;

		int bottomOfHeaderImage = CalculateBottomOfHeaderImage(headerLeadingSpace, headerHeight);

		int footerHeight = CalculateFooterHeight();

		int topOfFooterImage = CalculateTopOfFooterImage(footerTrailingSpace, footerHeight);

		// Despite the name, this is the y of the top of the footer line, counted from the panel
		// top within the expanded height.
		int bottomOfTotalFooter = pPanel.ExpandedHeight - pPanel.Padding.Bottom
			- footerTrailingSpace - pPanel.BorderWidth - footerHeight - pPanel.FooterLineHeight;

		// The header reaches down to whichever is lower, the header line or the header image.
		pTotalHeaderLength = Math.Max(topOfTotalHeader, bottomOfHeaderImage);

		// The footer length is measured upward from the expanded bottom to whichever is higher,
		// the footer image top or the footer line top. With ExpandedHeight 200, image top 170 and
		// line top 175, the length is 30.
		pTotalFooterLength = pPanel.ExpandedHeight
			- Math.Min(topOfFooterImage, bottomOfTotalFooter);

		if (pPanel.CollapseDirection != CollapseDirection.Vertical)
			{
			pPanel.CollapsedWidth = CalculateCollapsedPanelWidth();
			pPanel.CollapsedHeight = pPanel.ExpandedHeight;
			}
		else // CollapseDirection = Vertical
			{
			if (!pPanel.ShowFooter || !pPanel.ShowFooterWhenCollapsed)
				{
				// Without a footer, the collapsed height covers one more border width below the
				// header line so the bottom border fits, unless the header image reaches further
				// down. Padding.Bottom is then added.
				int bottomOfCollapsedHeaderImageOrLine = bottomOfHeaderImage > topOfTotalHeader + pPanel.BorderWidth
					? bottomOfHeaderImage : topOfTotalHeader + pPanel.BorderWidth;
				pPanel.CollapsedHeight = bottomOfCollapsedHeaderImageOrLine + pPanel.Padding.Bottom;
				}
			else //  Show footer
				pPanel.CollapsedHeight = Math.Max(topOfTotalHeader, bottomOfHeaderImage)
					+ pPanel.ExpandedHeight - Math.Min(topOfFooterImage, bottomOfTotalFooter);

			pPanel.CollapsedWidth = pPanel.ExpandedWidth;
			}
		}

	private int CalculateCollapsedPanelWidth()
		{

		// Strip width is the vertical header width framed by the outer border and padding on both
		// sides.
		return (pPanel.Padding.Left + pPanel.BorderWidth + CalculateVerticalCollapsedHeaderWidth()
			+ pPanel.BorderWidth + pPanel.Padding.Right);
		}

	private int CalculateFooterHeight()
		{
		// The result stays 0 when FooterVisible is false or when there is neither an image nor any
		// measured footer text, so a hidden footer takes no height.
		int footerHeight = 0;

		if (pPanel.FooterVisible)
			{
			int maximumTextWidth = CalculateFooterMaximumTextWidth();

			// Level 1 starts the scan at this panel, so the measurement covers its own FooterText
			// and the FooterTexts of nested panels that do not show their own footer.
			int footerTextHeight = CalculateFooterTextHeight(1, 0, maximumTextWidth, pPanel);

			if (pPanel.FooterImage != null || footerTextHeight > 0)
				{
				int imageHeight = pPanel.FooterImage != null
					? pPanel.FooterImage.Height : 0;

				int totalChildHeight = footerTextHeight;

				// With no text, the content height falls back to half the image height: a 24 pixel
				// image gives 12.
				if (totalChildHeight == 0)
					{
					// Min.
					totalChildHeight = imageHeight / 2;
					}

				// SizeToImage makes the content tall enough for the whole image.
				if (pPanel.FooterImageLayout == CollapsingGroupPanelImageLayout.SizeToImage)
					{
					totalChildHeight = Math.Max(imageHeight, totalChildHeight);
					}

				// Example: footer border 1 and text height 15 give 1 + 4 + 15 + 4 + 1 = 25.
				footerHeight = pPanel.FooterBorderWidth + pBorderMargin + totalChildHeight
					+ pBorderMargin + pPanel.FooterBorderWidth;
				}
			}

		return (footerHeight);
		}

	private int CalculateFooterMaximumTextWidth()
		{
		// A centred image reserves no horizontal space next to the text.
		int imageWidth = pPanel.FooterImage != null && pPanel.FooterImageAlign
			!= HorizontalAlignment.Center ? pPanel.FooterImage.Width : 0;

		int extraWidth = (pPanel.BorderWidth) + (pPanel.FooterBorderWidth) + (pBorderMargin)
			+ imageWidth;

		// First space around the FooterImage.
		int firstInternalSpacing = 0;

		if (imageWidth > 0)
			{
			firstInternalSpacing = pInternalMargin;
			}

		int totalExtraWidth = extraWidth + firstInternalSpacing + (pPanel.FooterBorderWidth)
			+ (pPanel.BorderWidth) + pBorderMargin;

		// Example: ExpandedWidth 200, padding 0, border 1, footer border 1 and no side image: 200
		// − (1 + 1 + 4 + 0 + 0 + 1 + 1 + 4) = 188.
		return (pPanel.ExpandedWidth - pPanel.Padding.Horizontal - totalExtraWidth);
		}

	private int CalculateFooterTextHeight(int level, int maximumHeight,
		int maximumTextWidth, Control control)
		{
		// Walks the control tree recursively and returns the tallest footer text found, measured
		// with this panel's FooterFont at maximumTextWidth. Nested panels that show their own
		// footer are skipped below level 1, along with everything under them. Ordinary controls
		// are always walked into.
		CollapsingGroupPanel childPanel = control as CollapsingGroupPanel;

		if (childPanel != null)
			{
			if (level == 1 || !childPanel.ShowFooter)
				{
				Graphics g = Graphics.FromHwnd(control.Handle);

				// The panel's own FooterText is counted only at the top level; an empty string is
				// skipped.
				if (level == 1 && pPanel.FooterText != "")
					maximumHeight = Math.Max(maximumHeight,
						LayoutUtility.GetTextHeight(pPanel.FooterFont,
						maximumTextWidth, pPanel.FooterText, pPanel));

				foreach (DictionaryEntry pair in
					childPanel.FooterTexts)
					{
					// Each FooterTexts value is cast to string before it is measured.
					int textHeight = LayoutUtility.GetTextHeight(pPanel.FooterFont,
						maximumTextWidth, (string) pair.Value, pPanel);

					maximumHeight = Math.Max(maximumHeight, textHeight);
					}

				g.Dispose();
				}
			}

		// Descends into children for ordinary controls, for the top level and for nested panels
		// without their own footer.
		if (childPanel == null || (level == 1 || !childPanel.ShowFooter))
			{
			foreach (Control child in control.Controls)
				{
				// The running maximum is passed down and combined with each child's result, so the
				// order of the children does not matter.
				maximumHeight = Math.Max(maximumHeight,
					CalculateFooterTextHeight(level + 1, maximumHeight, maximumTextWidth,
					child));
				}
			}

		return (maximumHeight);
		}

	private int CalculateFooterTrailingSpace()
		{
		// Trailing space is room below the footer for an image that extends below it. It is
		// computed only when ShowFooter is set and there is an image or text.
		int footerTrailingSpace = 0;

		if (pPanel.ShowFooter)
			{
			if (pPanel.FooterImage != null || pPanel.FooterText != "")
				{
				int footerHeight = CalculateFooterHeight();

				int imageHeight = pPanel.FooterImage != null
					? pPanel.FooterImage.Height : 0;

				if (pPanel.FooterImageLayout == CollapsingGroupPanelImageLayout.ExtendBelow)
					{
					// The image starts at the footer content top, so the overflow is the image
					// height minus the part of the footer below that top, minus the outer border.
					// Image 40, border 1, footer 25, footer border 1: 40 − 1 − (25 − 1 − 4) = 19.
					footerTrailingSpace = imageHeight - pPanel.BorderWidth
						- (footerHeight - pPanel.FooterBorderWidth - pBorderMargin);
					}
				else if (pPanel.FooterImageLayout == CollapsingGroupPanelImageLayout.Central)
					{
					// Half of the overflow lies below a centred image. Integer division rounds
					// toward zero here, whereas the header version rounds up.
					footerTrailingSpace = (imageHeight - footerHeight) / 2 - pPanel.BorderWidth;
					}

				// An image that fits inside the footer yields a negative value, which is clamped
				// so no space is removed.
				if (footerTrailingSpace < 0)
					{
					footerTrailingSpace = 0;
					}
				}
			}

		return (footerTrailingSpace);
		}

	private int CalculateHeaderHeight()
		{
		// The base height fits the control button even with no text or image: with header border 1
		// it is 1 + 4 + 12 + 4 + 1 = 22.
		int headerHeight = pPanel.HeaderBorderWidth + pBorderMargin + pControlDimension + pBorderMargin
			+ pPanel.HeaderBorderWidth;

		if (pPanel.HeaderImage != null || pPanel.HeaderText != "")
			{
			int maximumTextWidth = CalculateHeaderMaximumTextWidth();

			int imageHeight = pPanel.HeaderImage != null
				? pPanel.HeaderImage.Height : 0;

			// Text height is measured at the width available after the image, button and margins.
			int childTotalHeight = LayoutUtility.GetTextHeight(pPanel.HeaderFont,
				maximumTextWidth, pPanel.HeaderText, pPanel);

			// Content is never shorter than the button, so short text still leaves room for it.
			if (childTotalHeight < pControlDimension)
				{
				childTotalHeight = pControlDimension;
				}

			// SizeToImage grows the header to hold the whole image; the other layouts let the
			// image extend beyond it.
			if (pPanel.HeaderImageLayout == CollapsingGroupPanelImageLayout.SizeToImage)
				{
				childTotalHeight = Math.Max(imageHeight, childTotalHeight);
				}

			headerHeight = pPanel.HeaderBorderWidth + pBorderMargin + childTotalHeight
				+ pBorderMargin + pPanel.HeaderBorderWidth;
			}

		return (headerHeight);
		}

	private int CalculateHeaderLeadingSpace()
		{
		int headerLeadingSpace = 0;

		if (pPanel.HeaderImage != null || pPanel.HeaderText != "")
			{
			int headerHeight = CalculateHeaderHeight();

			int imageHeight = pPanel.HeaderImage != null
				? pPanel.HeaderImage.Height : 0;

			if (pPanel.HeaderImageLayout == CollapsingGroupPanelImageLayout.ExtendAbove)
				{
				// Overflow above the header content bottom, minus the outer border. Image 40,
				// header 22, header border 1, border 1: 40 − 1 − (22 − 1 − 4) = 22.
				headerLeadingSpace = imageHeight - pPanel.BorderWidth
					- (headerHeight - pPanel.HeaderBorderWidth - pBorderMargin);
				}
			else if (pPanel.HeaderImageLayout == CollapsingGroupPanelImageLayout.Central)
				{
				// Half the overflow, rounded up, lies above a centred image. Image 31, header 22,
				// border 1: (31 − 22 + 1) / 2 − 1 = 4.
				headerLeadingSpace = (imageHeight - headerHeight + 1) / 2
					- pPanel.BorderWidth;
				}

			// An image no taller than the header gives a negative value, clamped to 0.
			if (headerLeadingSpace < 0)
				{
				headerLeadingSpace = 0;
				}
			}

		return (headerLeadingSpace);
		}

	private int CalculateHeaderMaximumTextWidth()
		{
		// As in the footer, a centred image reserves no width beside the text.
		int imageWidth = (pPanel.HeaderImage != null && pPanel.HeaderImageAlign
			!= HorizontalAlignment.Center) ? pPanel.HeaderImage.Width : 0;

		// One button slot is reserved when either the expand/collapse button or the pin is shown.
		int expandCollapseButtonWidth = ((pPanel.ShowExpandCollapseButton
			|| pPanel.ShowPin) ? pControlDimension : 0);

		int extraWidth = (pPanel.BorderWidth) + (pPanel.HeaderBorderWidth) + (pBorderMargin)
			+ imageWidth;

		// First space around the HeaderImage.
		int firstInternalSpacing = 0;

		if (imageWidth > 0)
			{
			firstInternalSpacing = pInternalMargin;
			}

		// Second space if expand button is shown.
		int secondInternalSpacing = 0;

		if (expandCollapseButtonWidth > 0)
			{
			secondInternalSpacing = pInternalMargin;
			}

		int totalExtraWidth = extraWidth + firstInternalSpacing + secondInternalSpacing
			+ (expandCollapseButtonWidth) + (pBorderMargin) + (pPanel.HeaderBorderWidth)
			+ (pPanel.BorderWidth);

		// Example: ExpandedWidth 200, padding 0, border 1, header border 1, left image 16 and
		// button: extra is 1 + 1 + 4 + 16 = 22, total is 22 + 2 + 2 + 12 + 4 + 1 + 1 = 44, leaving
		// 156.
		return (pPanel.ExpandedWidth - pPanel.Padding.Horizontal - totalExtraWidth);
		}

	private void CalculateLeadings(out int headerLeading, out int footerTrailing)
		{
		headerLeading = 0;
		footerTrailing = 0;

		// Both spaces stay 0 when the panel is collapsed in a direction other than Vertical.
		if (!pPanel.Collapsed || pPanel.CollapseDirection == CollapseDirection.Vertical)
			{
			headerLeading = CalculateHeaderLeadingSpace();

			footerTrailing = CalculateFooterTrailingSpace();
			}
		}

	private int CalculateTopOfFooterImage(int footerTrailingSpace,
		int footerHeight)
		{
		int imageHeight = pPanel.FooterImage != null ? pPanel.FooterImage.Height : 0;

		// Vertical middle of the footer band counted from the top of the expanded height; half the
		// footer height is rounded up before subtracting.
		int topOfImageIfFilled = pPanel.ExpandedHeight - pPanel.Padding.Bottom
			- footerTrailingSpace - pPanel.BorderWidth - (footerHeight + 1) / 2;

		int topOfImage = 0;

		switch (pPanel.FooterImageLayout)
			{
			case CollapsingGroupPanelImageLayout.Central:
				// A centred image starts half its height above the band middle.
				topOfImage = topOfImageIfFilled - (imageHeight / 2);
				break;

			case CollapsingGroupPanelImageLayout.ExtendAbove:
				// This branch and ExtendBelow measure from ExpandedHeight, like the other
				// branches, so the result does not depend on the collapsed state.
				topOfImage = pPanel.ExpandedHeight - pPanel.Padding.Bottom - footerTrailingSpace
					- pPanel.BorderWidth - pPanel.FooterBorderWidth - pBorderMargin
					- imageHeight;
				break;

			case CollapsingGroupPanelImageLayout.ExtendBelow:
				// The image top lines up with the footer content top, which is the footer top plus
				// border and margin; the rest hangs below into the trailing space.
				topOfImage = pPanel.ExpandedHeight - pPanel.Padding.Bottom - footerTrailingSpace
					- pPanel.BorderWidth - footerHeight + pPanel.FooterBorderWidth
					+ pBorderMargin;
				break;

			case CollapsingGroupPanelImageLayout.SizeToImage:
				// Same formula as Central; the footer height has already been grown to fit the
				// image.
				topOfImage = topOfImageIfFilled - (imageHeight / 2);
				break;
			}

		return (topOfImage);
		}

	private int CalculateVerticalCollapsedHeaderWidth()
		{
		// The strip header's content width is the wider of image and rotated text, but never less
		// than the button size.
		int imageWidth = (pPanel.HeaderImage == null) ? 0
			: pPanel.HeaderImage.Width;

		int textWidth = 0;

		if (pPanel.HeaderText != "")
			{
			int verticalTextTop;

			int verticalTextHeight;

			// Only the returned height is used, as the length limit for measuring the text.
			CalculateVerticallyCollapsedHeaderTextTopAndHeight(out verticalTextTop,
				out verticalTextHeight);

			Graphics g = Graphics.FromHwnd(pPanel.Handle);

			StringFormat stringFormat = CollapsingGroupPanel
				.GetVerticallyCollapsedHeaderTextStringFormat();

			// verticalTextHeight is passed as the layout width; the measured Width is rounded up
			// to whole pixels.
			SizeF textSpace = g.MeasureString(pPanel.HeaderText, pPanel.HeaderFont,
				verticalTextHeight, stringFormat);

			textWidth = (int) Math.Ceiling(textSpace.Width);
			}

		int maximumWidth = Math.Max(imageWidth, textWidth);

		// Minimum width.
		if (maximumWidth < pControlDimension)
			{
			maximumWidth = pControlDimension;
			}

		// Example: content width 12 with header border 1 gives 1 + 4 + 12 + 4 + 1 = 22.
		int totalWidth = pPanel.HeaderBorderWidth + pBorderMargin + maximumWidth
			+ pBorderMargin + pPanel.HeaderBorderWidth;

		return (totalWidth);
		}

	private void CalculateVerticallyCollapsedHeaderTextTopAndHeight(out int top, out int height)
		{
		top = 0;
		height = 0;

		int imageHeight = pPanel.HeaderImage != null
			? pPanel.HeaderImage.Height : 0;

		// Text in the strip header starts below the outer border, the header border and the
		// margin. It moves further down past the button and then past the image, adding one gap
		// after each.
		top = pPanel.Padding.Top + pPanel.BorderWidth + pPanel.HeaderBorderWidth +
			pBorderMargin;

		if (pPanel.ShowExpandCollapseButton || pPanel.ShowPin)
			top += pControlDimension + pInternalMargin;

		if (imageHeight > 0)
			top += imageHeight + pInternalMargin;

		// Height runs to the matching bottom margin within ExpandedHeight. Padding 0, border 1,
		// header border 1, button shown, image 16: top is 6 + 14 + 18 = 38, and with
		// ExpandedHeight 200 the height is 200 − 6 − 38 = 156.
		height = pPanel.ExpandedHeight - (pPanel.Padding.Bottom + pPanel.BorderWidth
			+ pPanel.HeaderBorderWidth + pBorderMargin) - top;
		}

	/// <summary>
	/// Gets the minimum width.
	/// </summary>
	/// <returns>The minimum width for the collapsing group panel.</returns>
	public int GetMinimumWidth()
		{
		// Image.
		int imageWidth;

		// Width needed to show the header text on one unwrapped line next to the image and button,
		// with padding, border, header border and margin on each side.
		if (pPanel.HeaderImage != null)
			{
			imageWidth = pPanel.HeaderImage.Size.Width;
			}
		else
			{
			imageWidth = 0;
			}

		// Text.
		Size textSize = LayoutUtility.GetTextSize(pPanel.HeaderFont,
			pPanel.HeaderText, pPanel);

		int headerTextWidth = textSize.Width;

		// Expand/collapse border to text.
		bool showExpandCollapse = pPanel.ShowExpandCollapseButton ||
			pPanel.ShowPin;

		// Total.
		int minimumWidth = 0;

		minimumWidth += pPanel.Padding.Left + pPanel.BorderWidth + pPanel.HeaderBorderWidth +
			pBorderMargin;

		// Text inside border.
		if (pPanel.HeaderImageAlign != HorizontalAlignment.Center)
			{
			// A side-aligned image sits beside the text, so both widths add up, with one gap
			// between image and text and one before the button. Image 16, text 50 and button give
			// 16 + 50 + 12 + 2 + 2 = 82, plus 6 on each side with border 1: 94.
			minimumWidth += (imageWidth + headerTextWidth)
				+ (showExpandCollapse ? pControlDimension : 0);

			// Inter-padding of expand-border-text.
			if (imageWidth > 0 && headerTextWidth > 0)
				minimumWidth += pInternalMargin;

			if ((imageWidth > 0 || headerTextWidth > 0) && showExpandCollapse)
				minimumWidth += pInternalMargin;
			}
		else
			{
			// A centred image does not sit beside the text, so only the wider of the two counts.
			int textLineWidth = Math.Max(imageWidth, headerTextWidth);

			minimumWidth += textLineWidth + (showExpandCollapse ? pControlDimension : 0);

			if (textLineWidth > 0
				&& showExpandCollapse)
				minimumWidth += pInternalMargin;
			}

		minimumWidth += pBorderMargin + pPanel.HeaderBorderWidth + pPanel.BorderWidth
			+ pPanel.Padding.Right;

		return minimumWidth;
		}

	/// <summary>
	/// Must run after LayoutHeaderLine and LayoutFooterLine, since the body fills the gap between
	/// those two lines. It produces three nested rectangles: the full body, a border rectangle
	/// inset by half the body border, and the inner area inset by the full body border.
	/// </summary>
	private void LayoutBody()
		{
		// Body.
		int x = pPanel.Padding.Left + pPanel.BorderWidth;

		int width = pPanel.Width - pPanel.Padding.Horizontal
			- 2 * pPanel.BorderWidth;

		int top = HeaderLineBounds.Bottom;

		int bottom = FooterLineBounds.Top;

		int height = bottom - HeaderLineBounds.Bottom;

		int halfBorderWidth = pPanel.BodyBorderWidth / 2;

		int borderWidth = pPanel.BodyBorderWidth;

		int doubleBorderWidth = 2 * pPanel.BodyBorderWidth;

		// Header and footer can overlap when the panel is shorter than they need, so a negative
		// height is clamped to 0.
		if (height < 0)
			height = 0;

		pBodyBounds = new Rectangle(x, top, width, height);

		// Border area.
		int borderX = x + halfBorderWidth;

		int borderY = top + halfBorderWidth;

		int borderWidth1 = width - borderWidth;

		int borderHeight1;
		if (height > borderWidth)
			borderHeight1 = height - borderWidth;
		else
			borderHeight1 = 0;

		pBodyBorderRectangle = new Rectangle(borderX, borderY, borderWidth1, borderHeight1);

		// Body area.
		int bodyX = x + borderWidth;
		int bodyY = top + borderWidth;
		int bodyWidth = width - doubleBorderWidth;

		int bodyHeight;
		if (height > doubleBorderWidth)
			bodyHeight = height - doubleBorderWidth;
		else
			bodyHeight = 0;

		Rectangle bodyBounds = new Rectangle(bodyX, bodyY, bodyWidth, bodyHeight);

		// The event fires only when the inner body rectangle actually changes, so repeating a
		// layout at the same size raises nothing.
		if (bodyBounds != pBodyBodyBounds)
			{
			pBodyBodyBounds = bodyBounds;

			pPanel.RaiseBodyBoundsChangedEvent(bodyBounds);
			}
		}

	private void LayoutBorder()
		{
		// Inset by half the outer border width; with x using BorderWidth / 2 and top using
		// (BorderWidth + 1) / 2, a width of 3 gives offsets of 1 and 2.
		int x = pPanel.Padding.Left + pPanel.BorderWidth / 2;

		int top = HeaderBounds.Top - (pPanel.BorderWidth + 1) / 2;

		int width = pPanel.Width - pPanel.Padding.Horizontal
			- pPanel.BorderWidth;

		// Spans from the header top to the footer bottom, so it relies on LayoutHeader and
		// LayoutFooter having run.
		int height = FooterBounds.Bottom - HeaderBounds.Top + pPanel.BorderWidth;

		pBorderRectangle = new Rectangle(x, top, width, height);
		}

	/// <summary>
	/// Layouts the collapsing group panel.
	/// </summary>
	public void LayoutCollapsingGroupPanel()
		{
		int headerLeading = 0;

		int footerTrailing = 0;

		int panelX = pPanel.Padding.Left;

		int panelY = pPanel.Padding.Top;

		// Layout uses the current Width and Height, while CalculateCollapseDimensions uses the
		// expanded size.
		int panelWidth = pPanel.Width - pPanel.Padding.Horizontal;

		int panelHeight = pPanel.Height - pPanel.Padding.Vertical;

		pPanelBounds = new Rectangle(panelX, panelY, panelWidth, panelHeight);

		// In the strip layout only the border, header and header contents are recomputed; body and
		// footer rectangles keep their earlier values.
		if (pPanel.Collapsed && pPanel.CollapseDirection == CollapseDirection.Horizontal)
			{
			LayoutVerticalCollapsedHeader();

			return;
			}

		// Calculate leading and filling space.
		CalculateLeadings(out headerLeading, out footerTrailing);

		// Layout header.
		LayoutHeader(headerLeading);

		LayoutHeaderLine();

		// Layout footer.
		LayoutFooter(footerTrailing);

		// LayoutFooterLine reads FooterBounds, LayoutBody needs both lines, and LayoutBorder needs
		// HeaderBounds and FooterBounds, so this order must be kept.
		LayoutFooterLine();

		// Layout body.
		LayoutBody();

		// Layout border.
		LayoutBorder();
		}

	/// <summary>
	/// Layouts the footer.
	/// </summary>
	/// <param name="footerTrailing">The footer trailing.</param>
	private void LayoutFooter(int footerTrailing)
		{
		int footerHeight = CalculateFooterHeight();

		// Layout footer.
		int footerX = pPanel.Padding.Left + pPanel.BorderWidth;

		// The footer is anchored to the panel bottom: Height 200, padding 0, trailing 0, border 1
		// and footer height 25 put its top at 174.
		int footerY = pPanel.Height - (pPanel.Padding.Bottom + footerTrailing + pPanel.BorderWidth
			+ footerHeight);

		int footerWidth = pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth;

		// footerBounds holds half the footer border width and footerBodyWidth holds twice it; they
		// inset the border rectangle and the body, as in the header.
		int footerBounds = pPanel.FooterBorderWidth / 2;

		int footerBorder = pPanel.FooterBorderWidth;

		int footerBodyWidth = 2 * pPanel.FooterBorderWidth;

		pFooterBounds = new Rectangle(footerX, footerY,
			footerWidth, footerHeight);

		int footerBorderX = footerX + footerBounds;

		int footerBorderY = footerY + footerBounds;

		int footerBorderWidth = footerWidth - footerBorder;

		int footerBorderHeight;
		// A zero-height footer gets zero-height border and body rectangles instead of negative
		// ones.
		if (footerHeight > 0)
			footerBorderHeight = footerHeight - footerBorder;
		else
			footerBorderHeight = 0;

		pFooterBorderRectangle = new Rectangle(footerBorderX, footerBorderY,
			footerBorderWidth, footerBorderHeight);

		int footerBodyX = footerX + footerBorder;

		int footerBodyY = footerY + footerBorder;

		int footerBodyBoundsWidth = footerWidth - footerBodyWidth;

		int footerBodyBoundsHeight;
		if (footerHeight > 0)
			footerBodyBoundsHeight = footerHeight - footerBodyWidth;
		else
			footerBodyBoundsHeight = 0;

		pFooterBodyBounds = new Rectangle(footerBodyX, footerBodyY, footerBodyBoundsWidth,
			footerBodyBoundsHeight);

		// Footer image and text.
		Rectangle footerBody = new Rectangle(FooterBodyBounds.Left + pBorderMargin, FooterBodyBounds.Top +
			pBorderMargin, FooterBodyBounds.Width - 2 * pBorderMargin,
			FooterBodyBounds.Height > 0 ? FooterBodyBounds.Height - 2 * pBorderMargin : 0);

		// The footer content area is the body inset by the margin on every side; its height is 0
		// when the body has no height.
		LayoutFooterImage(footerBody);

		LayoutFooterText(footerBody);
		}

	/// <summary>
	/// Chooses the image y from the image layout and the x from the alignment; with no image the
	/// rectangle is 0 by 0 at the chosen spot.
	/// </summary>
	private void LayoutFooterImage(Rectangle footerBody)
		{
		int imageWidth = pPanel.FooterImage != null ? pPanel.FooterImage.Width : 0;

		int imageHeight = pPanel.FooterImage != null ? pPanel.FooterImage.Height : 0;

		int y = 0;

		switch (pPanel.FooterImageLayout)
			{
			case CollapsingGroupPanelImageLayout.Central:
				y = (footerBody.Top + footerBody.Bottom) / 2 - imageHeight / 2;
				break;

			case CollapsingGroupPanelImageLayout.ExtendAbove:
				// The image bottom lines up with the content bottom, so a tall image extends
				// upward out of the footer.
				y = footerBody.Bottom - imageHeight;
				break;

			case CollapsingGroupPanelImageLayout.ExtendBelow:
				// The image top lines up with the content top, so a tall image extends downward
				// into the trailing space.
				y = footerBody.Top;
				break;

			case CollapsingGroupPanelImageLayout.SizeToImage:
				// Centred within the content height; for SizeToImage the footer was sized to the
				// image, so this offset is usually 0.
				y = footerBody.Top + (footerBody.Height - imageHeight) / 2;
				break;
			}

		switch (pPanel.FooterImageAlign)
			{
			case HorizontalAlignment.Left:
				pFooterImageBounds = new Rectangle(footerBody.Left, y, imageWidth, imageHeight);
				break;

			case HorizontalAlignment.Right:
				pFooterImageBounds = new Rectangle(footerBody.Right - imageWidth, y, imageWidth, imageHeight);
				break;

			case HorizontalAlignment.Center:
				pFooterImageBounds = new Rectangle(footerBody.Left + (footerBody.Width - imageWidth) / 2, y, imageWidth, imageHeight);
				break;
			}
		}

	private void LayoutFooterLine()
		{
		int lineX = pPanel.Padding.Left + pPanel.BorderWidth;

		int lineWidth = pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth;

		// The footer line sits directly above FooterBounds and has FooterLineHeight pixels.
		pFooterLineBounds = new Rectangle(lineX, FooterBounds.Top - pPanel.FooterLineHeight, lineWidth, pPanel.FooterLineHeight);
		}

	private void LayoutFooterText(Rectangle footerBody)
		{
		// Width comes from ExpandedWidth, not from the current Width.
		int maximumTextWidth = CalculateFooterMaximumTextWidth();

		// Right or center.
		int x = footerBody.Left;

		if (pPanel.FooterImageAlign == HorizontalAlignment.Left)
			{
			// After a left image the text starts past the image and one gap; a zero-width image
			// adds no gap.
			x = FooterImageBounds.Right + (FooterImageBounds.Width > 0
				? pInternalMargin : 0);
			}

		pFooterTextBounds = new Rectangle(x, footerBody.Top, maximumTextWidth, footerBody.Height);
		}

	/// <summary>
	/// Layouts the header.
	/// </summary>
	/// <param name="headerLeading">The header leading.</param>
	private void LayoutHeader(int headerLeading)
		{
		int headerHeight = CalculateHeaderHeight();

		// Layout header.
		int headerY = pPanel.Padding.Top + headerLeading
			+ pPanel.BorderWidth;

		int headerX = pPanel.Padding.Left + pPanel.BorderWidth;

		int headerBounds = pPanel.HeaderBorderWidth / 2;

		int headerBorder = pPanel.HeaderBorderWidth;

		// headerBounds holds half the header border width and headerBody holds twice it, giving
		// the border rectangle inset and the body inset.
		int headerBody = 2 * pPanel.HeaderBorderWidth;

		int headerWidth = pPanel.Width - pPanel.Padding.Horizontal
			- 2 * pPanel.BorderWidth;

		pHeaderBounds = new Rectangle(headerX, headerY, headerWidth, headerHeight);

		pHeaderBorderRectangle = new Rectangle(HeaderBounds.Left + headerBounds, HeaderBounds.Top + headerBounds, HeaderBounds.Width - headerBorder,
			HeaderBounds.Height - headerBorder);

		pHeaderBodyBounds = new Rectangle(HeaderBounds.Left + headerBorder, HeaderBounds.Top + headerBorder,
			HeaderBounds.Width - headerBody, HeaderBounds.Height - headerBody);

		// Header image.
		Rectangle headerClientBounds = new Rectangle(HeaderBounds.Left + pPanel.HeaderBorderWidth + pBorderMargin,
			HeaderBounds.Top + pPanel.HeaderBorderWidth + pBorderMargin,
			HeaderBounds.Width - (2 * pPanel.HeaderBorderWidth) - (2 * pBorderMargin),
			HeaderBounds.Height - (2 * pPanel.HeaderBorderWidth) - (2 * pBorderMargin));

		// The button is centred vertically in the header content area.
		int controlButtonY = headerClientBounds.Top + (headerClientBounds.Height -
			pControlDimension) / 2;

		if (pPanel.ShowExpandCollapseButton || pPanel.ShowPin)
			{
			pControlBounds = new Rectangle(headerClientBounds.Right - pControlDimension, controlButtonY,
				pControlDimension, pControlDimension);
			}
		else
			{
			// With no button a zero-width rectangle stays at the right edge, so a right-aligned
			// image in LayoutHeaderImage moves left by nothing.
			pControlBounds = new Rectangle(headerClientBounds.Right, controlButtonY, 0, pControlDimension);
			}

		// Must follow the button placement, because right-aligned images are positioned from
		// pControlBounds.
		LayoutHeaderImage(headerClientBounds);

		// With empty text, pHeaderTextBounds keeps the value from an earlier layout.
		if (pPanel.HeaderText != "")
			LayoutHeaderText(headerClientBounds);
		}

	private void LayoutHeaderImage(Rectangle headerClientBounds)
		{
		int imageWidth = pPanel.HeaderImage != null ? pPanel.HeaderImage.Width : 0;

		int imageHeight = pPanel.HeaderImage != null ? pPanel.HeaderImage.Height : 0;

		int y = 0;

		switch (pPanel.HeaderImageLayout)
			{
			case CollapsingGroupPanelImageLayout.Central:
				y = (headerClientBounds.Top + headerClientBounds.Bottom) / 2 - imageHeight / 2;
				break;

			case CollapsingGroupPanelImageLayout.ExtendAbove:
				// Bottom-aligned to the content area, so a tall image extends above the header
				// into the leading space.
				y = headerClientBounds.Bottom - imageHeight;
				break;

			case CollapsingGroupPanelImageLayout.ExtendBelow:
				// Top-aligned to the content area, so a tall image extends below the header.
				y = headerClientBounds.Top;
				break;

			case CollapsingGroupPanelImageLayout.SizeToImage:
				y = headerClientBounds.Top + (headerClientBounds.Height - imageHeight) / 2;
				break;
			}

		switch (pPanel.HeaderImageAlign)
			{
			case HorizontalAlignment.Left:
				pHeaderImageBounds = new Rectangle(headerClientBounds.Left, y, imageWidth, imageHeight);
				break;

			case HorizontalAlignment.Right:
				// A right-aligned image sits just left of the button, with a gap only when the
				// button has width.
				int x = pControlBounds.Left - imageWidth;

				if (pControlBounds.Width > 0)
					x -= pInternalMargin;

				pHeaderImageBounds = new Rectangle(x, y, imageWidth, imageHeight);
				break;

			case HorizontalAlignment.Center:
				pHeaderImageBounds = new Rectangle(headerClientBounds.Left + (headerClientBounds.Width - imageWidth) / 2, y, imageWidth, imageHeight);
				break;
			}
		}

	private void LayoutHeaderLine()
		{
		int lineX = pPanel.Padding.Left + pPanel.BorderWidth;

		int lineWidth = pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth;

		// The header line sits directly below HeaderBounds, which LayoutHeader must have set.
		pHeaderLineBounds = new Rectangle(lineX, HeaderBounds.Bottom, lineWidth, pPanel.HeaderLineHeight);
		}

	private void LayoutHeaderText(Rectangle headerClientBounds)
		{
		int x = headerClientBounds.Left;

		int maximumTextWidth = CalculateHeaderMaximumTextWidth();

		if (pPanel.HeaderImageAlign == HorizontalAlignment.Left)
			{
			// After a left image the text starts past the image and one gap.
			x += HeaderImageBounds.Width > 0 ? HeaderImageBounds.Width + pInternalMargin : 0;
			}

		pHeaderTextBounds = new Rectangle(x, headerClientBounds.Top, maximumTextWidth,
			headerClientBounds.Height);
		}

	/// <summary>
	/// Layouts the vertical collapsed header.
	/// </summary>
	private void LayoutVerticalCollapsedHeader()
		{
		// In the strip layout the header fills the panel inside padding and border. The button,
		// image and text are stacked top to bottom, each centred horizontally, and currentY tracks
		// the next free row.
		int currentY = 0;

		// BorderRectangle.
		int borderX = pPanel.Padding.Left + pPanel.BorderWidth / 2;

		int borderY = pPanel.Padding.Top + pPanel.BorderWidth / 2;

		int borderWidth = pPanel.Width - pPanel.Padding.Horizontal - pPanel.BorderWidth;

		int borderHeight = pPanel.Height - pPanel.Padding.Vertical - pPanel.BorderWidth;

		pBorderRectangle = new Rectangle(borderX, borderY, borderWidth, borderHeight);

		// HeaderBounds.
		int headerX = pPanel.Padding.Left + pPanel.BorderWidth;

		int headerY = pPanel.Padding.Top + pPanel.BorderWidth;

		int headerWidth = pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth;

		int headerHeight = pPanel.Height - pPanel.Padding.Vertical - 2 * pPanel.BorderWidth;

		pHeaderBounds = new Rectangle(headerX, headerY, headerWidth, headerHeight);

		// HeaderBorderRectangle and HeaderBodyBounds.
		int headerBorderX = HeaderBounds.Left + pPanel.HeaderBorderWidth / 2;

		int headerBorderY = HeaderBounds.Top + pPanel.HeaderBorderWidth / 2;

		int headerBorderWidth = HeaderBounds.Width - pPanel.HeaderBorderWidth;

		pHeaderBorderRectangle = new Rectangle(headerBorderX, headerBorderY, headerBorderWidth,
			HeaderBounds.Height - pPanel.HeaderBorderWidth);

		int headerBodyX = HeaderBounds.Left + pPanel.HeaderBorderWidth;

		int headerBodyY = HeaderBounds.Top + pPanel.HeaderBorderWidth;

		int headerBodyWidth = HeaderBounds.Width - 2 * pPanel.HeaderBorderWidth;

		pHeaderBodyBounds = new Rectangle(headerBodyX, headerBodyY, headerBodyWidth,
			HeaderBounds.Height - 2 * pPanel.HeaderBorderWidth);

		// Header image.
		Rectangle headerClientBounds = new Rectangle(HeaderBodyBounds.Left + pBorderMargin,
			HeaderBodyBounds.Top + pBorderMargin, HeaderBodyBounds.Width - 2 * pBorderMargin,
			HeaderBodyBounds.Height - 2 * pBorderMargin);

		// Layout header.
		currentY = headerClientBounds.Top;

		// Expand/collapse button.
		if (pPanel.ShowExpandCollapseButton || pPanel.ShowPin)
			{
			pControlBounds = new Rectangle(headerClientBounds.Left
				+ (headerClientBounds.Width - pControlDimension) / 2,
				currentY, pControlDimension, pControlDimension);

			currentY += pControlDimension + pInternalMargin;
			}
		else
			{
			// No button in the strip layout gives an empty rectangle, unlike the zero-width one in
			// the normal header.
			pControlBounds = Rectangle.Empty;
			}

		// Image.
		if (pPanel.HeaderImage != null)
			{
			pHeaderImageBounds = new Rectangle(headerClientBounds.Left + (headerClientBounds.Width -
				pPanel.HeaderImage.Width) / 2,
				currentY, pPanel.HeaderImage.Width, pPanel.HeaderImage.Height);

			// From currentY the text takes the rest of the content height. When HeaderText is
			// empty, pHeaderTextBounds keeps its earlier value.
			currentY += pPanel.HeaderImage.Height + pInternalMargin;
			}

		// Text.
		if (pPanel.HeaderText != "")
			pHeaderTextBounds = new Rectangle(headerClientBounds.Left, currentY,
				headerClientBounds.Width, headerClientBounds.Height - (currentY
					- headerClientBounds.Top));
		}

	#endregion

	#endregion
	// Methods

	#region Fields

	private Rectangle

	pPanelBounds, pBorderRectangle, pHeaderBounds, pHeaderBodyBounds,
	pHeaderBorderRectangle, pHeaderTextBounds, pHeaderImageBounds,
	pHeaderLineBounds,
	pBodyBounds, pBodyBorderRectangle, pBodyBodyBounds,
	pFooterLineBounds, pFooterBounds, pFooterBodyBounds,
	pFooterBorderRectangle, pFooterImageBounds, pFooterTextBounds;

	private Rectangle pControlBounds;

	/// <summary>
	/// Set only by CalculateCollapseDimensions and 0 until it runs.
	/// </summary>
	private int pTotalHeaderLength, pTotalFooterLength;


	private CollapsingGroupPanel pPanel;

	#endregion
	// Fields

	#region Public Properties

	/// <summary>
	/// Gets the bounds for the body rectangle.
	/// </summary>
	public Rectangle BodyBodyBounds
		{
		get
			{
			// A change to this rectangle during LayoutBody also raises the panel's body-bounds
			// event.
			return (pBodyBodyBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the area around the border.
	/// </summary>
	public Rectangle BodyBorderRectangle
		{
		get
			{
			return (pBodyBorderRectangle);
			}
		}

	/// <summary>
	/// Gets the bounds of the body area.
	/// </summary>
	public Rectangle BodyBounds
		{
		get
			{
			return (pBodyBounds);
			}
		}

	/// <summary>
	/// Gets the bounds around of the whole panel.
	/// </summary>
	public Rectangle BorderRectangle
		{
		get
			{
			return (pBorderRectangle);
			}
		}

	/// <summary>
	/// Gets the bounds for the control button.
	/// </summary>
	public Rectangle ControlBounds
		{
		get
			{
			// In the normal layout this is a zero-width rectangle when no button is shown; in the
			// strip layout it is Rectangle.Empty.
			return (pControlBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the footer's body area.
	/// </summary>
	public Rectangle FooterBodyBounds
		{
		get
			{
			return (pFooterBodyBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the area around the footer's border.
	/// </summary>
	public Rectangle FooterBorderRectangle
		{
		get
			{
			return (pFooterBorderRectangle);
			}
		}

	/// <summary>
	/// Gets the footer bounds.
	/// </summary>
	public Rectangle FooterBounds
		{
		get
			{
			return (pFooterBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the footer image.
	/// </summary>
	public Rectangle FooterImageBounds
		{
		get
			{
			return (pFooterImageBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the line above the footer.
	/// </summary>
	public Rectangle FooterLineBounds
		{
		get
			{
			return (pFooterLineBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the footer text.
	/// </summary>
	public Rectangle FooterTextBounds
		{
		get
			{
			return (pFooterTextBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the header's body area.
	/// </summary>
	public Rectangle HeaderBodyBounds
		{
		get
			{
			return (pHeaderBodyBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the area around the header's border.
	/// </summary>
	public Rectangle HeaderBorderRectangle
		{
		get
			{
			return (pHeaderBorderRectangle);
			}
		}

	/// <summary>
	/// Gets the header bounds.
	/// </summary>
	public Rectangle HeaderBounds
		{
		get
			{
			return (pHeaderBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the header image.
	/// </summary>
	public Rectangle HeaderImageBounds
		{
		get
			{
			return (pHeaderImageBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the line under the header body.
	/// </summary>
	public Rectangle HeaderLineBounds
		{
		get
			{
			return (pHeaderLineBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the header text.
	/// </summary>
	public Rectangle HeaderTextBounds
		{
		get
			{
			return (pHeaderTextBounds);
			}
		}

	/// <summary>
	/// Gets the bounds for the whole panel.
	/// </summary>
	public Rectangle PanelBounds
		{
		get
			{
			return (pPanelBounds);
			}
		}

	/// <summary>
	/// Gets the length of the total footer.
	/// </summary>
	public int TotalFooterLength
		{
		get
			{
			return pTotalFooterLength;
			}
		}

	/// <summary>
	/// Gets the length of the total header.
	/// </summary>
	public int TotalHeaderLength
		{
		get
			{
			return pTotalHeaderLength;
			}
		}

	#endregion
	// Public Properties

	#region Constructors

	public CollapsingGroupPanelLayoutManager(CollapsingGroupPanel panel)
		{
		// No layout happens here; one of the layout or calculation methods must be called before
		// the properties hold results.
		pPanel = panel;
		}

	#endregion
	}
}
