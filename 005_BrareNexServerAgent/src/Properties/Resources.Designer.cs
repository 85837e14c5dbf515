namespace BrareNex.ServerAgent.Properties {
    using System;

    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("BrareNex.ServerAgent.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static System.Drawing.Icon SqlBackup {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("SqlBackup", resourceCulture); }
        }

        internal static System.Drawing.Icon ExecuteSql {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("ExecuteSql", resourceCulture); }
        }

        internal static System.Drawing.Icon ExecuteFile {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("ExecuteFile", resourceCulture); }
        }

        internal static System.Drawing.Icon DownloadFile {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("DownloadFile", resourceCulture); }
        }

        internal static System.Drawing.Icon FtpUpload {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("FtpUpload", resourceCulture); }
        }

        internal static System.Drawing.Icon CompressToZip {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("CompressToZip", resourceCulture); }
        }

        internal static System.Drawing.Icon ExtractZip {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("ExtractZip", resourceCulture); }
        }

        internal static System.Drawing.Icon DeleteFiles {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("DeleteFiles", resourceCulture); }
        }
    }
}
