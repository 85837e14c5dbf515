using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// This class is used to calculate the correct position and size for watermarks displayed by various ITWinControl descendants
    /// </summary>
    internal class WatermarkLocator
    {
        #region Enums
        internal enum ImageType
        {
            Animation = 0,
            Image = 1,
            Watermark = 2
        }
        #endregion

        #region Private Variables
        private System.Drawing.Rectangle pDisplayArea = System.Drawing.Rectangle.Empty;
        private System.Drawing.Rectangle pOriginalImageBounds;
        private System.Drawing.Rectangle pOriginalDisplayBounds;
        private float pRelativeWidth;
        private float pRelativeHeight;
        private float pAspectRatio;
        private int pDistanceFromTop;
        private int pDistanceFromLeft;
        private int pDistanceFromRight;
        private int pDistanceFromBottom;
        private bool pInitialised;
        private bool pUpdatingWatermarkBounds;
        #endregion

        #region Constructors - Destructor
        /// <summary>
        /// The default constructor for the WatermarkLocator class
        /// </summary>
        public WatermarkLocator()
        {

        }
        #endregion

        #region Properties
        public System.Drawing.Rectangle DisplayArea
        {
            get { return pDisplayArea;  }
        }

        public bool Initialised
        {
            get { return pInitialised; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Calculate the new watermark position and size for the specified display area, using the relative scaling information
        /// derived by calling the 'InitialiseBounds' method.
        /// </summary>
        /// <param name="displayArea">The display area on which the image will be displayed</param>
        /// <returns>The new position and size to display the image</returns>
        public System.Drawing.Rectangle CalculateNewBounds(System.Drawing.Rectangle displayArea)
        {
            int top;

            // Size is taken from the bounds captured by InitialiseBounds; before that call these
            // are all zero and the result is an empty rectangle at the origin.
            int width = pOriginalImageBounds.Width;
            int height = pOriginalImageBounds.Height;
            
            pDisplayArea = displayArea;

            // The image keeps its original size and stays anchored to whichever horizontal edge it
            // was nearer to; a tie anchors it to the right. E.g. left 300, right 20, width 80, new
            // Right 500 gives left = 500 - 20 - 80 = 400.
            int left = pDistanceFromLeft >= pDistanceFromRight ? displayArea.Right - pDistanceFromRight - width : displayArea.Left + pDistanceFromLeft;
            // The same rule applies vertically: the nearer edge wins, and a tie anchors to the
            // bottom.
            top = pDistanceFromTop >= pDistanceFromBottom ? displayArea.Bottom - pDistanceFromBottom - height : displayArea.Top + pDistanceFromTop;

            return new System.Drawing.Rectangle(left, top, width, height);
        }

        /// <summary>
        /// Calculate the correct bounds for an image to be displayed on the specified display area
        /// The image will be scaled to approximately 1/2 of the display area and be placed at the
        /// bottom right of the display area.
        /// </summary>
        /// <param name="image">The image being displayed</param>
        /// <param name="displayArea">The area on which the image will be displayed</param>
        /// <returns>Returns the correct bounds for an image to be displayed on the specified display area</returns>
        public System.Drawing.Rectangle CreateNewBounds(System.Drawing.Image image, System.Drawing.Rectangle displayArea)
        {
            return CreateNewBounds(WatermarkLocator.ImageType.Watermark, image, displayArea);
        }

        public System.Drawing.Rectangle CreateNewBounds(WatermarkLocator.ImageType imageType, System.Drawing.Image image, System.Drawing.Rectangle displayArea)
        {
            System.Drawing.Rectangle imageBounds = System.Drawing.Rectangle.Empty;

            // With a null image the result is Rectangle.Empty and the stored display area is left
            // unchanged.
            if (image != null)
            {
                int imageWidth = 0;
                int imageHeight = 0;

                pDisplayArea = displayArea;

                if (imageType == WatermarkLocator.ImageType.Watermark)
                {
                    // Default, is located in bottom right corner
                    float scaleFactor = displayArea.Height >= displayArea.Width ?
                                displayArea.Width / 2.0F / image.Width :
                                displayArea.Height / 2.0F / image.Height;

                    imageWidth = (int)(scaleFactor * image.Width);
                    imageHeight = (int)(scaleFactor * image.Height);

                    // A fixed 10-pixel margin is kept from the right and bottom edges.
                    imageBounds = new System.Drawing.Rectangle(displayArea.Right - imageWidth - 10, displayArea.Bottom - imageHeight - 10,
                        imageWidth, imageHeight);
                }
                else if (imageType == WatermarkLocator.ImageType.Image)
                {
                    // Default, is located in top left corner
                    float scaleFactor = displayArea.Height >= displayArea.Width ?
                                displayArea.Width / 4.0F / image.Width :
                                displayArea.Height / 4.0F / image.Height;

                    imageWidth = (int)(scaleFactor * image.Width);
                    imageHeight = (int)(scaleFactor * image.Height);

                    imageBounds = new System.Drawing.Rectangle(displayArea.Left + 10, displayArea.Top + 10,
                        imageWidth, imageHeight);
                }
                else
                {
                    // Default, is located in bottom left corner
                    float scaleFactor = displayArea.Height >= displayArea.Width ?
                                displayArea.Width / 3.0F / image.Width :
                                displayArea.Height / 3.0F / image.Height;

                    imageWidth = (int)(scaleFactor * image.Width);
                    imageHeight = (int)(scaleFactor * image.Height);

                    imageBounds = new System.Drawing.Rectangle(displayArea.Left + 10, displayArea.Bottom - 10 - imageHeight,
                        imageWidth, imageHeight);
                }
            }

            return imageBounds;
        }

        /// <summary>
        /// This method is called in the 'HandleDisplayAreaChanged' method of the ITWinControl base class to calculate updated relative
        /// positions and sizes for a watermark being displayed by it.  This method is called in handler of the 'BoundsChanged' event, where
        /// the context of the associated ITWinControl is most productive.
        /// </summary>
        /// <param name="imageBounds">The bounds of the watermark or other image prior to the display area changing</param>
        /// <param name="displayArea">The display area prior to change</param>
        public void InitialiseBounds(
            System.Drawing.Rectangle imageBounds,
            System.Drawing.Rectangle displayArea)
        {
            // While UpdateControlWatermarkBounds is writing the property, any re-entrant call
            // caused by that write is ignored, so the anchors are not recaptured from the bounds
            // being set.
            if (!pUpdatingWatermarkBounds && DrawingUtilities.Visible(imageBounds) && DrawingUtilities.Visible(displayArea))
            {
                pOriginalImageBounds = imageBounds;
                pOriginalDisplayBounds = displayArea;
                pDisplayArea = displayArea;
                pRelativeWidth = (float)imageBounds.Width / (float)displayArea.Width;
                pRelativeHeight = (float)imageBounds.Height / (float)displayArea.Height;
                pAspectRatio = (float)imageBounds.Width / (float)imageBounds.Height;
                // Top and Left are stored as offsets from displayArea.Top and Left, so they act as
                // distances wherever the display area starts.
                pDistanceFromTop = imageBounds.Top - displayArea.Top;
                pDistanceFromLeft = imageBounds.Left - displayArea.Left;
                pDistanceFromRight = displayArea.Right - imageBounds.Right;
                pDistanceFromBottom = displayArea.Bottom - imageBounds.Bottom;
                pInitialised = true;
            }
        }

        public void Reset()
        {
            // A reset triggered during the bounds update is ignored, so the captured anchors
            // survive the write.
            if (!pUpdatingWatermarkBounds)
            {
                pInitialised = false;
            }
        }

        /// <summary>
        /// Update position and size information for a 'watermark' associated with the specified WinForms control
        /// </summary>
        /// <param name="designMode">Indicates whether or not the control is in design mode</param>
        /// <param name="control">The WinForms control to which the watermark will be associated</param>
        /// <param name="watermarkBoundsPropertyName">The name of the property to retrieve and update</param>
        /// <param name="displayArea">The area over which the watermark will be displayed</param>
        public void UpdateControlWatermarkBounds(bool designMode, System.Windows.Forms.Control control, string watermarkBoundsPropertyName,
            System.Drawing.Rectangle displayArea)
        {
            System.Drawing.Rectangle newBounds;
            System.Drawing.Rectangle currentBounds;

            try
            {
                // This flag is set before the property is read or written so that handlers fired
                // by the change skip InitialiseBounds and Reset. The finally block clears it even
                // if the reflective call throws.
                pUpdatingWatermarkBounds = true;

                newBounds = this.CalculateNewBounds(displayArea);
                currentBounds = (System.Drawing.Rectangle)PropertyUtilities.GetPropertyValue(control, watermarkBoundsPropertyName, System.Drawing.Rectangle.Empty);

                // The property is written only for a visible display area and only when the value
                // actually changes, which avoids needless change notifications.
                if (DrawingUtilities.Visible(displayArea) && newBounds != currentBounds)
                {
                    if (!designMode)
                    {
                        PropertyUtilities.SetPropertyValue(control, watermarkBoundsPropertyName, newBounds);
                    }
                    else
                    {
                        // In design mode the value is written through a separate design-time path.
                        PropertyUtilities.SetDesignTimePropertyValue(control, watermarkBoundsPropertyName, newBounds);
                    }
                }
            }
            finally
            {
                pUpdatingWatermarkBounds = false;
            }
        }
        #endregion
    }
}
