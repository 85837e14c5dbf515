namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A graphics item whose colours follow the surface state (cold, hot, pressed, checked).
    /// </summary>
    internal interface IControlSurfaceItemContainer
    {
        ControlSurfaceItemColor[] ControlSurfaceItemColors { get; }
    }
}
