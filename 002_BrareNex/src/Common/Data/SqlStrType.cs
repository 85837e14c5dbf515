/*
 * Short-backed text kinds; no member is zero, so a default value matches no name.
 */
namespace BrareNex.Common.Data
{
    public enum SqlStrType : short
    {
        VarChar = 22,
        Text = 18,
        NVarChar = 12,
        NText = 11
    }
}
