/*
 * Int-backed text-match operators numbered 0 to 4, starting at Equals.
 */
namespace BrareNex.Common.ManagerForms
{
    public enum FilterOperatorEnum
    {
        Equals = 0,
        Starts_With = 1,
        Contains = 2,
        Ends_With = 3,
        Equals_with_Wildcards = 4
    }
}
