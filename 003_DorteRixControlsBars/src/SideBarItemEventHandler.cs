namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Handles SideBar events that concern one item.
    /// </summary>
    public delegate void SideBarItemEventHandler(object sender, SideBarItemEventArgs e);
}
