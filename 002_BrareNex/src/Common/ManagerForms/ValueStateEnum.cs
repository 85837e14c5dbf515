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
        /// <summary>Visible value that the user can edit (IsVisible takes every state up to this one).</summary>
        UserEditable = 2,
        Hidden = 7,
        Denied = 20,

        // Names the shared controls use for the members above.
        Active = Normal,
        NoAccess = Denied
    }
}
