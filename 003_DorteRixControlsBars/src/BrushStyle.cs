namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// How a BrushDefinition combines Color and FadeColor. None is the older name of the default,
    /// Solid.
    /// </summary>
    public enum BrushStyle
    {
        Solid,
        Linear,
        Vista,
        Modern,
        StreakyQuarter,
        Exterior,
        Streaky3Quarters,
        Edge,
        Office2007,
        None = Solid
    }
}
