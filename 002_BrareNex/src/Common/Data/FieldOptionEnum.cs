namespace BrareNex.Common.Data
{
    /// <summary>
    /// Numbered in groups; keep the existing values when adding more.
    /// </summary>
    public enum FieldOptionEnum : byte
    {
        Allow_Null = 0,
        Primary_Key = 5,
        Read_Only = 6,
        Insert_Only = 7,
        Generate_New_Value = 8,
        Importable = 10,
        Hidden = 20,
        FilterEngine_Expanded = 30,
        FilterEngine_Required = 31,
        FilterEngine_Secure = 32,
        Value_Filter_Allowed = 100,
        Value_Filter_Required = 101,

        // Names the callers use for the members above.
        IsPrimaryKey = Primary_Key,
        GenerateNewValueOnInsert = Generate_New_Value,
        DoNOTDisplay = Hidden,
        HasSecurity = FilterEngine_Secure,

        // Filter engine: -1 stands for "no value" when nothing is checked; values are checked for access; shown by default.
        Standard_AllowNull_NotChecked = 33,
        Standard_ValueAccessCheck = 34,
        In = 35
    }
}
