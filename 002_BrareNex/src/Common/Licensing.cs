using Syncfusion.Licensing;


namespace BrareNex.Common
{
    /// <summary>
    /// Responsible for Syncfusion licensing
    /// </summary>
    public static class Licensing
    {
        private const string SyncfusionVer = "18.1.0.36";
        private const string SyncfusionLic = "YOUR-SYNCFUSION-LICENSE-KEY";

        /// <summary>
        /// Registers the library to work without show stopping alerts.
        /// </summary>
        public static void Register() => SyncfusionLicenseProvider.RegisterLicense(SyncfusionLic);

        /// <summary>
        /// Gets the syncfusion key.
        /// </summary>
        /// <value>
        /// The syncfusion key.
        /// </value>
        public static string SyncfusionKey => SyncfusionLic;

        /// <summary>
        /// Gets the syncfusion version.
        /// </summary>
        /// <value>
        /// The syncfusion version.
        /// </value>
        public static string SyncfusionVersion => SyncfusionVer;
    }
}
