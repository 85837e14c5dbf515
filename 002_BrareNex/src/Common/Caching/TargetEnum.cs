/*
 * Chooses the store Cache gives its provider: memory, disk, or none, which keeps nothing.
 */
namespace BrareNex.Common.Caching
{
    public enum TargetEnum : byte
    {
        None = 0,
        Memory = 1,
        Disk = 2
    }
}
