namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Whether a bar is expanded, collapsed or on its way between the two.
    /// </summary>
    internal enum BarSizeState
    {
        Expanded,
        Expanding,
        Collapsed,
        Collapsing
    }
}
