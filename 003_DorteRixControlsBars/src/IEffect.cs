namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// An animation stepped by the Animator. Step moves one tick and returns true while anything
    /// is still changing; End jumps to the target; FastForward skips ahead.
    /// </summary>
    internal interface IEffect
    {
        bool IsFinished { get; }
        bool Step();
        void End();
        void FastForward();
    }
}
