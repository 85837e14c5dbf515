namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// The edge or corner handle used to resize a watermark at design time.
    /// </summary>
    internal enum SizeMode
    {
        Top,
        Bottom,
        Left,
        Right,
        TopLeft,
        TopRight,
        BottomLeft,
        BottomRight
    }
}
