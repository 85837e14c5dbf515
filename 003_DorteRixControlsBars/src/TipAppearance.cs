namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// How a CollapsingGroupPanel shows tips for its child controls. None: no tips.
    /// </summary>
    public enum TipAppearance
    {
        None
    }
}
