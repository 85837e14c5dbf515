/*
 * Holds plain data types for the bars library: a rectangle paired with an effect, an attribute
 * with no members, and a settings holder with a version string and two ArrayLists.
 */
namespace DorteRix.Controls.Bars
{

    #region GraphicsItemEffect class

    /// @exclude
    internal class GraphicsItemEffect
    {

        /// <summary>
        /// Bounds can be set after construction while the effect is fixed, so the area can move
        /// without replacing the effect.
        /// </summary>
        private System.Drawing.Rectangle pBounds;
        private IEffect pItemEffect;

        public System.Drawing.Rectangle Bounds
        {
            get { return pBounds; }
            set { pBounds = value; }
        }

        public IEffect ItemEffect
        {
            get { return pItemEffect; }
        }

        public GraphicsItemEffect(System.Drawing.Rectangle bounds, IEffect itemEffect)
        {
            pBounds = bounds;
            pItemEffect = itemEffect;
        }
    }
    #endregion


    #region StylePropertyAttribute class

    /// @exclude
    internal class StylePropertyAttribute : System.Attribute
    {

        /// <summary>
        /// Has no properties, so applying it carries no data beyond its presence.
        /// </summary>
        public StylePropertyAttribute()
        // NOP
        {
        }
    }
    #endregion

    #region ConfigurationInformation class

    /// @exclude
    public class ConfigurationInformation
    {

        private string pVersion;
        private System.Collections.ArrayList pBarItemsResetValue;
        private System.Collections.ArrayList pItems;

        public System.Collections.ArrayList BarItemsResetValue
        {
            get { return pBarItemsResetValue; }
            set { pBarItemsResetValue = value; }
        }

        public System.Collections.ArrayList Items
        {
            get { return pItems; }
            set { pItems = value; }
        }

        public string Version
        {
            get { return pVersion; }
            set { pVersion = value; }
        }

        public ConfigurationInformation()
        {
            // Only Items starts as an empty list, so callers can add to it without a null check;
            // BarItemsResetValue and Version stay null until assigned.
            pItems = new System.Collections.ArrayList();
        }
    }
    #endregion

}
