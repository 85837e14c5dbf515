namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Vertical collapses a panel up to its header; Horizontal collapses it sideways to a rotated
    /// header strip.
    /// </summary>
    public enum CollapseDirection
    {
        Vertical,
        Horizontal
    }
}
