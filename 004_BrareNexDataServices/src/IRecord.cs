namespace BrareNex.DataServices
{
    /// <summary>
    /// Marks a class whose properties carry field attributes (Attributes namespace) that map them to
    /// the columns of a table; Database.Record reads and writes them.
    /// </summary>
    public interface IRecord
    {
    }
}
