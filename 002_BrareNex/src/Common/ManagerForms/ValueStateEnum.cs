namespace BrareNex.Common.ManagerForms
{
    /// <summary>
    /// Normal is zero and therefore the default, even though Internal is listed first.
    /// </summary>
    public enum ValueStateEnum : short
    {
        Internal = 100,
        Normal = 0,
        Custom = 1,
        Hidden = 7,
        Denied = 20
    }
}
