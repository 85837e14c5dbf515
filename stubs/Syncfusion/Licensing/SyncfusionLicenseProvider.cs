// Stand-in for Syncfusion.Licensing: takes the key the caller registers; it makes no key and does nothing else.
namespace Syncfusion.Licensing
{
    public static class SyncfusionLicenseProvider
    {
        private static string registeredKey;

        public static void RegisterLicense(string licenseKey) => registeredKey = licenseKey;
    }
}
