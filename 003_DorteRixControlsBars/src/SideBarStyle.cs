namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// The visual styles of a SideBar, each drawn by its own visualiser.
    /// </summary>
    public enum SideBarStyle
    {
        Flat,
        Office2003,
        Office2007,
        Mac,
        Modern,
        Vista
    }
}
