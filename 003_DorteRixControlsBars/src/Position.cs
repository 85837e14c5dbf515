namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// The side of an element where something (an arrow head, a sub item) is placed.
    /// </summary>
    internal enum Position
    {
        Top,
        Bottom,
        Left,
        Right
    }
}
