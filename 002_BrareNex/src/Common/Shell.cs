/*
 * Reports whether Windows is a server edition by calling shlwapi's IsOS export, ordinal 437, with
 * the any-server flag.
 */
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace BrareNex.Common
{
    public static class Shell
    {
        [DllImport("shlwapi.dll", SetLastError = true, EntryPoint = "#437")] private static extern bool IsOS(int os);
        private const int OS_ANYSERVER = 29;
        public static bool IsWindowsServer()
        {
            return IsOS(OS_ANYSERVER);
        }
    }
}
