namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// The compass direction in which a gradient fades from Color to FadeColor. Up, BottomLeft and
    /// Middle are older names of N, SW and E (E is the angle 0 that an unnamed direction gets).
    /// </summary>
    public enum FadeDirection
    {
        N,
        NE,
        E,
        SE,
        S,
        SW,
        W,
        NW,
        Up = N,
        BottomLeft = SW,
        Middle = E
    }
}
