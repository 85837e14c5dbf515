/*
 * Describes a two-state (cold and hot) background fill and builds GDI+ brushes from it. Each
 * colour pair (Color/HotColor, FadeColor/HotFadeColor) and its opacities is mirrored into one of
 * two colour transition effects, and the property setters keep those effects in step.
 * ConstructBrush paints with the effects' current colours, so a brush built mid-transition shows
 * the in-between colour. GoHot and GoCold queue the effects on the Animator given to
 * InitialiseAnimationSupport. The constructors pass null there, so the owner must call it again
 * with a real animator before setting Bounds or switching state.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Represents the way a brush is constructed from holder graphical information.
    /// </summary>
    [Serializable, TypeConverter(typeof(BrushDefinitionTypeConverter))]
    public class BrushDefinition : INotifyPropertyChanged
    {
        private BrushStyle pBrushStyle;
        private Color pColor;
        /// <summary>
        /// Opacities are stored here and copied into the effects' StartOpacity/EndOpacity;
        /// ConstructBrush itself reads only the effects' CurrentColor.
        /// </summary>
        private int pColorOpacity;
        private Color pFadeColor;
        private int pFadeColorOpacity;
        private FadeDirection pFadeDirection;
        private Color pHotColor;
        private int pHotColorOpacity = 255;
        private Color pHotFadeColor;
        private int pHotFadeColorOpacity = 255;

        /// <summary>
        /// Area the brush covers; it sets the gradient rectangle in ConstructBrush and the pixel
        /// lengths in CalculateEdgeDimension.
        /// </summary>
        private Rectangle pBounds;

        /// <summary>
        /// The effects and animator are not serialized, so after deserialization they are null
        /// until InitialiseAnimationSupport runs again.
        /// </summary>
        [NonSerialized]
        private SimpleColorTransitionEffect pColorEffect;

        [NonSerialized]
        private SimpleColorTransitionEffect pFadeColorEffect;

        /// <summary>
        /// Supplied through InitialiseAnimationSupport; Bounds and GoHot/GoCold dereference it.
        /// </summary>
        [NonSerialized]
        private Animator pAnimator;

        /// <summary>
        /// Internal because the owning item sets it to its own rectangle when laid out, rather than
        /// the user in the designer.
        /// </summary>
        internal Rectangle Bounds
        {
            get
            {
                return pBounds;
            }

            set
            {
                // The field is stored first so the animator and later ConstructBrush calls see the
                // same rectangle; both effects are updated because either may be running.
                pBounds = value;
                pAnimator.UpdateAnimationEffectBounds(pColorEffect, value);
                pAnimator.UpdateAnimationEffectBounds(pFadeColorEffect, value);
            }
        }

        /// <summary>
        /// Gets or sets the style of the brush.
        /// </summary>
        [DefaultValue(BrushStyle.Solid), Description("Sets how Color and FadeColor combine to produce the background.")]
        public BrushStyle BrushStyle
        {
            get { return pBrushStyle; }
            set
            {
                pBrushStyle = value;
                RaisePropertyChanged("BrushStyle");
            }
        }

        /// <summary>
        /// Gets or sets the colour.
        /// </summary>
        [DefaultValue(typeof(Color), "null"), Description("The colour of the background.")]
        public Color Color
        {
            get { return pColor; }
            set
            {
                pColor = value;
                // Keeping the effect's start colour in step lets the next cold transition use the
                // new value; without it, animations would run to the colour set at initialisation.
                pColorEffect.StartColor = pColor;
                RaisePropertyChanged("Color");
            }
        }

        /// <summary>
        /// Gets or sets the opacity of the colour.
        /// </summary>
        [DefaultValue(255), Description("The opacity of the Color.")]
        public int ColorOpacity
        {
            get { return pColorOpacity; }
            set
            {
                // Clipped here, and the effect receives the clipped value, not the raw input.
                pColorOpacity = ColorManagement.ClipOpacity(value);
                pColorEffect.StartOpacity = pColorOpacity;
                RaisePropertyChanged("ColorOpacity");
            }
        }

        /// <summary>
        /// Gets or sets the colour to fade to.
        /// </summary>
        [DefaultValue(typeof(Color), "null"), Description("The second colour for two-tone backgrounds.")]
        public Color FadeColor
        {
            get { return pFadeColor; }
            set
            {
                pFadeColor = value;
                pFadeColorEffect.StartColor = pFadeColor;
                RaisePropertyChanged("FadeColor");
            }
        }

        /// <summary>
        /// Gets or sets the opacity of the fade colour.
        /// </summary>
        [DefaultValue(255), Description("The opacity of the FadeColor.")]
        public int FadeColorOpacity
        {
            get { return pFadeColorOpacity; }
            set
            {
                pFadeColorOpacity = ColorManagement.ClipOpacity(value);
                pFadeColorEffect.StartOpacity = pFadeColorOpacity;
                RaisePropertyChanged("FadeColorOpacity");
            }
        }

        /// <summary>
        /// Gets or sets the direction of the fade (when the BrushStyle requires it).
        /// </summary>
        [DefaultValue(FadeDirection.N), Description("The direction of the fade from Color to FadeColor."), Editor(typeof(FadeDirectionTypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public FadeDirection FadeDirection
        {
            get { return pFadeDirection; }
            set
            {
                pFadeDirection = value;
                RaisePropertyChanged("FadeDirection");
            }
        }

        /// <summary>
        /// Gets or sets the colour when hot.
        /// </summary>
        [DefaultValue(typeof(Color), "null"), Description("The colour of the background when the item is hot.")]
        public Color HotColor
        {
            get { return pHotColor; }
            set
            {
                pHotColor = value;
                // Hot values feed the effects' End side, cold values their Start side; GoHot and
                // GoCold move between these two ends.
                pColorEffect.EndColor = pHotColor;
                RaisePropertyChanged("HotColor");
            }
        }

        /// <summary>
        /// Gets or sets the hot opacity.
        /// </summary>
        [DefaultValue(255), Description("The opacity of the HotColor.")]
        public int HotColorOpacity
        {
            get { return pHotColorOpacity; }
            set
            {
                pHotColorOpacity = value;
                pColorEffect.EndOpacity = pHotColorOpacity;
                RaisePropertyChanged("HotColorOpacity");
            }
        }

        /// <summary>
        /// Gets or sets the colour of the fade when hot.
        /// </summary>
        [DefaultValue(typeof(Color), "null"), Description("The second colour for two-tone backgrounds, when the item is hot.")]
        public Color HotFadeColor
        {
            get { return pHotFadeColor; }
            set
            {
                pHotFadeColor = value;
                pFadeColorEffect.EndColor = pHotFadeColor;
                RaisePropertyChanged("HotFadeColor");
            }
        }

        /// <summary>
        /// Gets or sets the hot opacity of the fade colour.
        /// </summary>
        [DefaultValue(255), Description("The opacity of the HotFadeColor.")]
        public int HotFadeColorOpacity
        {
            get { return pHotFadeColorOpacity; }
            set
            {
                pHotFadeColorOpacity = value;
                pFadeColorEffect.EndOpacity = pHotFadeColorOpacity;
                RaisePropertyChanged("HotFadeColorOpacity");
            }
        }

        /// <summary>
        /// Creates a new, uninitialised instance of BrushDefinition.
        /// </summary>
        internal BrushDefinition()
        {
            // Colours start empty, which GoCold and GoHot read as "not set" and skip that effect.
            pBrushStyle = BrushStyle.Solid;
            pColor = Color.Empty;
            pColorOpacity = 255;
            pFadeDirection = FadeDirection.N;
            pFadeColor = Color.Empty;
            pFadeColorOpacity = 255;
            pFadeDirection = FadeDirection.N;
            pHotColor = Color.Empty;
            pHotColorOpacity = 255;
            pHotFadeColor = Color.Empty;
            pHotFadeColorOpacity = 255;
            // Effects are created here with no animator; the owner must supply one later by
            // calling InitialiseAnimationSupport again.
            InitialiseAnimationSupport(null);
        }

        /// <summary>
        /// Creates a new instance of BrushDefinition with the specified values.
        /// </summary>
        /// <param name="brushStyle">The brush style.</param>
        /// <param name="color">The colour.</param>
        /// <param name="colorOpacity">The colour opacity.</param>
        /// <param name="fadeColor">The fade colour.</param>
        /// <param name="fadeColorOpacity">The fade colour opacity.</param>
        /// <param name="fadeDirection">The fade direction.</param>
        /// <param name="hotColor">The hot colour.</param>
        /// <param name="hotColorOpacity">The hot opacity</param>
        /// <param name="hotFadeColor">The hot fade colour.</param>
        /// <param name="hotFadeColorOpacity">The hot fade colour opacity.</param>
        public BrushDefinition(BrushStyle brushStyle, Color color, int colorOpacity, Color fadeColor, int fadeColorOpacity, FadeDirection fadeDirection, Color hotColor, int hotColorOpacity, Color hotFadeColor, int hotFadeColorOpacity)
        {
            pBrushStyle = brushStyle;
            pColor = color;
            pColorOpacity = colorOpacity;
            pFadeColor = fadeColor;
            pFadeColorOpacity = fadeColorOpacity;
            pFadeDirection = fadeDirection;
            pHotColor = hotColor;
            pHotColorOpacity = hotColorOpacity;
            pHotFadeColor = hotFadeColor;
            pHotFadeColorOpacity = hotFadeColorOpacity;
            // Runs after all fields are assigned, because it copies the field values into the new
            // effects.
            InitialiseAnimationSupport(null);
        }

        /// <summary>
        /// Returns the fraction of the gradient's length that 8 pixels occupy, used by the Exterior
        /// and Edge blends. The length is measured along the fade axis: height for N/S, width for
        /// E/W, and width plus height for the diagonals.
        /// </summary>
        private float CalculateEdgeDimension(bool rotate)
        {
            var edgeLength = 0;
            if (rotate == false)
            {
                if (FadeDirection == FadeDirection.N || FadeDirection == FadeDirection.S)
                {
                    edgeLength = Bounds.Height;
                }
                else if (FadeDirection == FadeDirection.E || FadeDirection == FadeDirection.W)
                {
                    edgeLength = Bounds.Width;
                }
                else
                {
                    // For diagonal fades, width plus height is used as the gradient length.
                    edgeLength = Bounds.Width + Bounds.Height;
                }
            }
            else
            {
                // When rotated, ConstructBrush turns the fade by 90 degrees, so the axes swap: N/S
                // now runs across the width and E/W across the height.
                if (FadeDirection == FadeDirection.N || FadeDirection == FadeDirection.S)
                {
                    edgeLength = Bounds.Width;
                }
                else if (FadeDirection == FadeDirection.E || FadeDirection == FadeDirection.W)
                {
                    edgeLength = Bounds.Height;
                }
                else
                {
                    edgeLength = Bounds.Width + Bounds.Height;
                }
            }
            // Example: N fade, height 40 gives 8/40 = 0.2. At 16 pixels or less, 0.5 is used
            // instead, so Exterior's positions (edge, 1 - edge) never cross and Edge's 1 - edge
            // never drops below 0.5.
            return edgeLength <= 16 ? 0.5f : 8.0f / edgeLength;
        }

        /// <summary>
        /// Constructs a brush according with the properties being set.
        /// </summary>
        /// <param name="rotate">Whether to rotate the background when a vertical text flow is being used.</param>
        internal Brush ConstructBrush(bool rotate)
        {
            // Chooses the blend pattern from BrushStyle. Blend factors are the share of FadeColor
            // at each position along the gradient: 0 is pure Color and 1 is pure FadeColor. Each
            // call returns a new GDI+ brush that the caller owns and must dispose.
            Brush brush = null;
            Blend blend = null;
            var edge = CalculateEdgeDimension(rotate);
            var bounds = Bounds;
            // Grows the gradient rectangle by one pixel on each side, so the gradient's ends sit
            // just outside the painted area. This keeps the wrapped-around colour of the tiled
            // gradient off the item's visible edge.
            bounds.Inflate(1, 1);
            var fadeAngle = GetFadeAngle();
            if (rotate)
            {
                // Example: N gives 270, and rotated it becomes 360, the same as E, so the vertical
                // fade turns horizontal.
                fadeAngle += 90.0f;
            }
            switch (BrushStyle)
            {
                // Solid ignores FadeColor, FadeDirection and Bounds.
                case BrushStyle.Solid:
                {
                    brush = new SolidBrush(pColorEffect.CurrentColor);
                    break;
                }

                case BrushStyle.Linear:
                {
                    // Plain two-colour gradient with no blend, an even ramp from Color to
                    // FadeColor.
                    brush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, fadeAngle);
                    break;
                }

                case BrushStyle.Vista:
                {
                    var gradientBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, fadeAngle);
                    blend = new Blend();
                    // Ramps to 60% FadeColor at 40% of the length, then jumps to full FadeColor at
                    // 41%, giving a hard band. It eases back to half at 85% and to pure Color at
                    // the far end.
                    blend.Factors = new float[] { 0.00f, 0.60f, 1.00f, 0.50f, 0.00f };
                    blend.Positions = new float[] { 0.00f, 0.40f, 0.41f, 0.85f, 1.00f };
                    gradientBrush.Blend = blend;
                    brush = gradientBrush;
                    break;
                }

                case BrushStyle.Modern:
                {
                    var gradientBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, fadeAngle);
                    blend = new Blend();
                    // Two hard steps, at 33-34% and at 60-61%. FadeColor then peaks at 85% and
                    // drops sharply back to Color at the end.
                    blend.Factors = new float[] { 0.0f, 0.4f, 0.5f, 0.5f, 0.9f, 1.0f, 0.0f };
                    blend.Positions = new float[] { 0.0f, 0.33f, 0.34f, 0.6f, 0.61f, 0.85f, 1.0f };
                    gradientBrush.Blend = blend;
                    brush = gradientBrush;
                    break;
                }

                case BrushStyle.StreakyQuarter:
                {
                    var gradientBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, fadeAngle);
                    blend = new Blend();
                    // Full FadeColor between 20% and 40%, then a long fade back to Color over the
                    // remaining 60%.
                    blend.Factors = new float[] { 0.00f, 1.00f, 1.00f, 0.00f };
                    blend.Positions = new float[] { 0.00f, 0.20f, 0.40f, 1.00f };
                    gradientBrush.Blend = blend;
                    brush = gradientBrush;
                    break;
                }

                case BrushStyle.Exterior:
                {
                    var gradientBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, fadeAngle);
                    blend = new Blend();
                    blend.Factors = new float[] { 0.00f, 1.00f, 1.00f, 0.00f };
                    // Ramps of 8 pixels at both ends (see CalculateEdgeDimension) with solid
                    // FadeColor between. Example: edge 0.2 gives positions 0, 0.2, 0.8, 1.
                    blend.Positions = new float[] { 0.00f, edge, 1.00f - edge, 1.00f };
                    gradientBrush.Blend = blend;
                    brush = gradientBrush;
                    break;
                }

                case BrushStyle.Streaky3Quarters:
                {
                    var gradientBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, fadeAngle);
                    blend = new Blend();
                    blend.Factors = new float[] { 0.00f, 1.00f, 1.00f, 0.00f };
                    // Long ramp to FadeColor at 70%, held to 80%, then back to Color at the end.
                    blend.Positions = new float[] { 0.00f, 0.70f, 0.80f, 1.00f };
                    gradientBrush.Blend = blend;
                    brush = gradientBrush;
                    break;
                }

                case BrushStyle.Edge:
                {
                    var gradientBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, fadeAngle);
                    blend = new Blend();
                    blend.Factors = new float[] { 0.00f, 0.00f, 1.00f };
                    // Pure Color over most of the area, turning to FadeColor only in the last 8
                    // pixels along the fade direction.
                    blend.Positions = new float[] { 0.00f, 1.00f - edge, 1.00f };
                    gradientBrush.Blend = blend;
                    brush = gradientBrush;
                    break;
                }

                case BrushStyle.Office2007:
                {
                    var gradientBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, fadeAngle);
                    blend = new Blend();
                    // FadeColor peaks at the midpoint, with Color at both ends.
                    blend.Factors = new float[] { 0.00f, 1.00f, 0.00f };
                    blend.Positions = new float[] { 0.00f, .50f, 1.00f };
                    gradientBrush.Blend = blend;
                    brush = gradientBrush;
                    break;
                }
            }
            // Null if BrushStyle matches none of the cases above.
            return brush;
        }

        /// <summary>
        /// Converts the compass direction into a GDI+ gradient angle, measured clockwise from the
        /// positive x axis with y pointing down. So 90 is downward and 270 is upward. A value not
        /// listed keeps 0, the same as E.
        /// </summary>
        private float GetFadeAngle()
        {
            var fadeAngle = 00.0f;
            switch (FadeDirection)
            {
                case FadeDirection.N:
                {
                    // N at 270 points up, so Color sits at the bottom and FadeColor at the top.
                    fadeAngle = 270.0f;
                    break;
                }

                case FadeDirection.NE:
                {
                    fadeAngle = 315.0f;
                    break;
                }

                case FadeDirection.E:
                {
                    fadeAngle = 000.0f;
                    break;
                }

                case FadeDirection.SE:
                {
                    fadeAngle = 45.0f;
                    break;
                }

                case FadeDirection.S:
                {
                    fadeAngle = 90.0f;
                    break;
                }

                case FadeDirection.SW:
                {
                    fadeAngle = 135.0f;
                    break;
                }

                case FadeDirection.W:
                {
                    fadeAngle = 180.0f;
                    break;
                }

                case FadeDirection.NW:
                {
                    fadeAngle = 225.0f;
                    break;
                }
            }
            return fadeAngle;
        }

        /// <summary>
        /// Handles each effect independently; an effect whose cold colour is empty is neither moved
        /// nor queued. Example: a brush with only Color set moves just the main colour and leaves
        /// the fade effect untouched. With animate false, End is called on the effect before it is
        /// queued.
        /// </summary>
        internal void GoCold(bool animate)
        {
            if (Color != Color.Empty)
            {
                pColorEffect.ToStartColor();
                if (animate == false)
                {
                    pColorEffect.End();
                }
                // Queued with the current Bounds, so Bounds should be set before switching state.
                pAnimator.AddAnimationEffect(new GraphicsItemEffect(Bounds, pColorEffect));
            }
            if (FadeColor != Color.Empty)
            {
                pFadeColorEffect.ToStartColor();
                if (animate == false)
                {
                    pFadeColorEffect.End();
                }
                pAnimator.AddAnimationEffect(new GraphicsItemEffect(Bounds, pFadeColorEffect));
            }
        }

        /// <summary>
        /// Mirrors GoCold, but a hot colour must be set for its effect to run. So a brush with no
        /// HotColor keeps its cold colour when hot.
        /// </summary>
        internal void GoHot(bool animate)
        {
            if (HotColor != Color.Empty)
            {
                pColorEffect.ToEndColor();
                if (animate == false)
                {
                    pColorEffect.End();
                }
                pAnimator.AddAnimationEffect(new GraphicsItemEffect(Bounds, pColorEffect));
            }
            if (HotFadeColor != Color.Empty)
            {
                pFadeColorEffect.ToEndColor();
                if (animate == false)
                {
                    pFadeColorEffect.End();
                }
                pAnimator.AddAnimationEffect(new GraphicsItemEffect(Bounds, pFadeColorEffect));
            }
        }

        /// <summary>
        /// Replaces both effects with new ones seeded from the current property values, so any
        /// transition in progress on the old effects is dropped. Must run after deserialization and
        /// whenever the animator changes.
        /// </summary>
        internal void InitialiseAnimationSupport(Animator animator)
        {
            pAnimator = animator;
            // Both effects are given the same argument, so the main colour and the fade colour
            // transition together.
            pColorEffect = new SimpleColorTransitionEffect(20);
            pFadeColorEffect = new SimpleColorTransitionEffect(20);
            pColorEffect.StartColor = Color;
            pColorEffect.EndColor = HotColor;
            pColorEffect.StartOpacity = ColorOpacity;
            pColorEffect.EndOpacity = HotColorOpacity;
            pFadeColorEffect.StartColor = FadeColor;
            pFadeColorEffect.EndColor = HotFadeColor;
            pFadeColorEffect.StartOpacity = FadeColorOpacity;
            pFadeColorEffect.EndOpacity = HotFadeColorOpacity;
        }

        /// <summary>
        /// Called by every public setter after the new value is stored, so handlers read the
        /// updated value; with no subscribers nothing is raised.
        /// </summary>
        private void RaisePropertyChanged(string name)
        {
            if (PropertyChanged != null)
            {
                var e = new PropertyChangedEventArgs(name);
                PropertyChanged(this, e);
            }
        }

        /// <summary>
        /// Occurs when a BrushDefinition property is set.
        /// </summary>
        [Description("Occurs when a BrushDefinition property is set.")]
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
