namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// How a header or footer image sits against its band: centred on it, reaching above or
    /// below it, or sizing the band to the image.
    /// </summary>
    public enum CollapsingGroupPanelImageLayout
    {
        Central,
        ExtendAbove,
        ExtendBelow,
        SizeToImage
    }
}
