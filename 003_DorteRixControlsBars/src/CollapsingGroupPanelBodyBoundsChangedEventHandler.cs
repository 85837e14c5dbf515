namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Handles the BodyBoundsChanged event of a CollapsingGroupPanel.
    /// </summary>
    public delegate void CollapsingGroupPanelBodyBoundsChangedEventHandler(object sender, CollapsingGroupPanelBodyBoundsChangedEventArgs e);
}
