namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// The direction a chevron or expand/collapse arrow points.
    /// </summary>
    internal enum Orientation
    {
        Top,
        Bottom,
        Left,
        Right
    }
}
