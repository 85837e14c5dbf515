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
        Specialised = 5
    }
}
