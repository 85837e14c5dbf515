using System;
using System.ComponentModel;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Describes a pen's formatting information.
    /// </summary>
    [Serializable, TypeConverter(typeof(PenDefinitionTypeConverter))]
    public class PenDefinition : INotifyPropertyChanged
    {
        private Color pColor;
        private int pOpacity = 255;

        /// <summary>
        /// Gets or sets the colour.
        /// </summary>
        public Color Color
        {
            get { return pColor; }
            set
            {
                pColor = value;
                RaisePropertyChanged("Color");
            }
        }

        /// <summary>
        /// Gets or sets the opacity.
        /// </summary>
        [DefaultValue(255)]
        public int Opacity
        {
            get { return pOpacity; }
            set
            {
                // The clipped value is what gets stored and raised, so reading Opacity back may
                // differ from the value assigned.
                pOpacity = ColorManagement.ClipOpacity(value);
                RaisePropertyChanged("Opacity");
            }
        }

        /// <summary>
        /// Creates a new instance of PenDefinition.
        /// </summary>
        public PenDefinition()
        {
            pColor = Color.Empty;
            pOpacity = 255;
        }

        /// <summary>
        /// Creates a new instance of PenDefinition with the specified values.
        /// </summary>
        /// <param name="color">The colour.</param>
        /// <param name="opacity">The opacity.</param>
        public PenDefinition(Color color, int opacity)
        {
            pColor = color;
            pOpacity = opacity;
        }

        /// <summary>
        /// Constructs a pen from the properties.
        /// </summary>
        /// <param name="width">The width of the pen.</param>
        public Pen ConstructPen(int width)
        {
            // Opacity scales the colour's own alpha rather than replacing it. For example, alpha
            // 128 with Opacity 128 gives 128 * 128 / 255 = 64, with integer division truncating.
            // Color.Empty has alpha 0, so a default definition yields a fully transparent pen.
            return new Pen(Color.FromArgb(Opacity * Color.A / 255, Color), width);
        }

        private void RaisePropertyChanged(string name)
        {
            // Raised with the property's own name so bound editors refresh only that value.
            if (PropertyChanged != null)
            {
                var e = new PropertyChangedEventArgs(name);
                PropertyChanged(this, e);
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
