namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A graphics item that does its own work when clicked, instead of selecting its item.
    /// </summary>
    internal interface IClickOperation
    {
        void Perform(Bar bar);
    }
}
