namespace BrareNex.Common.ManagerForms
{
    /// <summary>
    /// No zero member, so a default value matches no named option.
    /// </summary>
    public enum FilterTypeEnum : byte
    {
        Standard_Checkbox = 1,
        Input_Control = 2,
        Advanced = 3,
        /// <summary>Text filter on the description field of a lookup.</summary>
        Descriptive = 4,
        Specialised = 5,

        // Names the server handler and the shared controls use for the members above.
        ColumnPair = Standard_Checkbox,
        StandardLookup = Standard_Checkbox,
        AdvancedLookup = Advanced,
        Custom = Specialised
    }
}
