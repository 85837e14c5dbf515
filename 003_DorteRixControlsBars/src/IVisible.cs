namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A control that decides itself whether its watermark area is showing.
    /// </summary>
    internal interface IVisible
    {
        bool IsVisible { get; }
    }
}
