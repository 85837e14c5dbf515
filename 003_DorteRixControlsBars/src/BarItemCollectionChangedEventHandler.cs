namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Handles a change of a bar's item collection.
    /// </summary>
    internal delegate void BarItemCollectionChangedEventHandler(object sender, BarItemCollectionChangedEventArgs args);
}
