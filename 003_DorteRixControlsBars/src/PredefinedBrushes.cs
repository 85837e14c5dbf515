/*
 * Builds the gradient brushes that the visualisers use to fill buttons, footers and headers. Every
 * factory inflates the given bounds by one pixel and creates a LinearGradientBrush from the first
 * colour to the second at a fixed or given angle. A Blend then shapes the ramp: each Factor says
 * how far toward the second colour the gradient is at the matching Position. The caller owns the
 * returned brush and must dispose it, as the visualisers do after each fill.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class PredefinedBrushes
    {
        public PredefinedBrushes()
        {
        }

        public static System.Drawing.Brush GetMacBrush(System.Drawing.Color start, 
                                                       System.Drawing.Color end,
                                                       System.Drawing.Rectangle bounds)
        {
            System.Drawing.Rectangle brushBounds = bounds;
            // Growing bounds (0,0,100,20) to (-1,-1,102,22) keeps the filled area inside the
            // gradient, so edge rows don't pick up the brush's tiled repeat. It also turns an
            // empty bounds into 2x2, since GDI+ rejects a gradient rectangle of zero width or
            // height.
            brushBounds.Inflate(1, 1);

            System.Drawing.Drawing2D.LinearGradientBrush linearBrush =
                         new System.Drawing.Drawing2D.LinearGradientBrush(brushBounds, start, end, 90f);

            Blend blend = new Blend();
            // With an angle of 90 degrees the start colour is at the top. Factor 0.4 at the top,
            // 0.8 at 45% and a jump to 1 at 46% give a sharp step just above the middle; the
            // bottom falls back to 0.1, almost the start colour.
            blend.Factors = new float[] { .4f, .8f, 1f, .1f };
            blend.Positions = new float[] { 0f, .45f, .46f, 1f };
            linearBrush.Blend = blend;

            return linearBrush;
        }

        public static System.Drawing.Brush GetModernBrush(System.Drawing.Color back, 
                                                          System.Drawing.Color fore,
                                                          System.Drawing.Rectangle bounds)
        {
            System.Drawing.Rectangle brushBounds = bounds;
            brushBounds.Inflate(1, 1);

            System.Drawing.Drawing2D.LinearGradientBrush linearBrush =
                         new System.Drawing.Drawing2D.LinearGradientBrush(brushBounds, back, fore, 90f);

            Blend blend = new Blend();
            // The ramp rises from back at the top to the full fore colour at 55%, climbing steeply
            // between 45% and 55%, and returns to back at the bottom.
            blend.Factors = new float[] { 0f, .33f, 1f, 0f };
            blend.Positions = new float[] { 0f, .45f, .55f, 1f };
            linearBrush.Blend = blend;

            return linearBrush;
        }

        public static System.Drawing.Brush GetOffice2007Brush(System.Drawing.Color back, 
                                                              System.Drawing.Color fore,
                                                              System.Drawing.Rectangle bounds)
        {
            System.Drawing.Rectangle brushBounds = bounds;
            brushBounds.Inflate(1, 1);

            System.Drawing.Drawing2D.LinearGradientBrush linearBrush =
                          new System.Drawing.Drawing2D.LinearGradientBrush(brushBounds, back, fore, 90f);

            Blend blend = new Blend();
            // Reaches the full fore colour at 52% after a steep rise from half at 48%, then eases
            // back to 0.75 at 80% and 0.2 at the bottom.
            blend.Factors = new float[] { 0f, .5f, 1f, .75f, .20f };
            blend.Positions = new float[] { 0f, .48f, .52f, .8f, 1f };
            linearBrush.Blend = blend;

            return linearBrush;
        }

        public static System.Drawing.Brush GetOutlook2003Brush(System.Drawing.Color back, 
                                                               System.Drawing.Color fore,
                                                               System.Drawing.Rectangle bounds, 
                                                               bool inverse)
        {
            float angle;
            System.Drawing.Rectangle brushBounds = bounds;
            brushBounds.Inflate(1, 1);

            // 270 degrees reverses the ramp, so back sits at the bottom and fore at the top; the
            // 2003 visualiser passes true for every state other than Normal and Hot.
            if (inverse == true)
            {
                angle = 270f;
            }
            else
            {
                angle = 90f;
            }

            System.Drawing.Drawing2D.LinearGradientBrush linearBrush =
                         new System.Drawing.Drawing2D.LinearGradientBrush(brushBounds, back, fore, angle);

            Blend blend = new Blend();
            blend.Factors = new float[] { 0f, .5f, 1f };
            // With back White and fore (0,0,200), the colour 40% of the way down has factor 0.5,
            // about (128,128,228), and pure fore appears only at the bottom.
            blend.Positions = new float[] { 0f, .4f, 1f };
            linearBrush.Blend = blend;

            return linearBrush;
        }

        public static System.Drawing.Brush GetOutlook2007Brush(System.Drawing.Color back, 
                                                               System.Drawing.Color fore,
                                                               System.Drawing.Rectangle bounds)
        {
            System.Drawing.Rectangle brushBounds = bounds;
            brushBounds.Inflate(1, 1);

            System.Drawing.Drawing2D.LinearGradientBrush linearBrush =
                         new System.Drawing.Drawing2D.LinearGradientBrush(brushBounds, back, fore, 90f);

            Blend blend = new Blend();
            blend.Factors = new float[] { .1f, .7f, .9f, .7f, .5f };
            // Two factors at position 0.36 make a hard edge there, jumping from 0.7 to 0.9; the
            // lower part then fades to 0.5 at the bottom.
            blend.Positions = new float[] { 0f, .36f, .36f, .85f, 1f };
            linearBrush.Blend = blend;

            return linearBrush;
        }

        public static System.Drawing.Brush GetRaisedServiceBrush(System.Drawing.Color lightColor,
                                                                  System.Drawing.Color darkColor, 
                                                                  System.Drawing.Rectangle bounds, 
                                                                  float direction)
        {
            System.Drawing.Rectangle brushBounds = bounds;
            brushBounds.Inflate(1, 1);

            System.Drawing.Drawing2D.LinearGradientBrush linearBrush =
                         new System.Drawing.Drawing2D.LinearGradientBrush(brushBounds,
                                                                          lightColor, 
                                                                          darkColor,
                                                                          direction);

            Blend blend = new Blend();
            // Factors climb to 0.45 within the first 7.5%, stay nearly flat until 92.5% and reach
            // 1 only at the far end, so most of the colour change happens near both edges along
            // the caller's direction.
            blend.Factors = new float[] { 0f, .45f, .55f, 1f };
            blend.Positions = new float[] { 0f, .075f, .925f, 1f };
            linearBrush.Blend = blend;

            return linearBrush;
        }
    }
}
