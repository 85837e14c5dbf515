global using ControlSurfaceItemColorState = DorteRix.Controls.Bars.ControlSurfaceState;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// The state of a drawn surface. Normal is the resting state and the same value as Cold.
    /// </summary>
    internal enum ControlSurfaceState
    {
        Cold,
        Active,
        Hot,
        Pressed,
        Checked,
        Normal = Cold
    }
}
