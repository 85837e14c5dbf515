/*
 * Names each kind of data source as a byte value; no member takes 9.
 */
namespace BrareNex.Libraries
{
    public enum DataSourceTypeEnum : byte
    {
        SqlServer = 0,
        Excel = 1,
        Access = 2,
        OleDB = 3,
        ODBC = 4,
        Csv = 5,
        XML = 6,
        FixedText = 7,
        Json = 8,
        SqlScript = 10
    }
}
