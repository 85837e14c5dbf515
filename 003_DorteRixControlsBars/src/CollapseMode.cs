namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// How a CollapsingGroupPanel collapses. Fixed: only through its header button (or Collapsed).
    /// </summary>
    public enum CollapseMode
    {
        Fixed
    }
}
