using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using BrareNex.Common.Extensions;
using Application = System.Windows.Forms.Application;
using Environment = System.Environment;

namespace BrareNex.Common.Helpers
{
    /// <summary>
    /// Resolves every file path as base folder, then company, then product, then an optional
    /// section subfolder, creating the folders on demand so that saves never fail on a missing
    /// directory.
    /// </summary>
    public class AppDataStorage
    {
        #region Enumerator

        public enum FolderEnum : byte
        {
            /// <summary>
            ///     ApplicationData Folder under the Username using the application
            /// </summary>
            Roaming = 0,

            /// <summary>
            ///     Local Application Data Folder under the Username using the application
            /// </summary>
            Local_User = 1,

            /// <summary>
            ///     Local Application Data Folder for all Users
            /// </summary>
            Common = 2,

            /// <summary>
            ///     Folder in where the application is run from "AppData" subfolder.
            /// </summary>
            Application_Folder = 10
        }

        #endregion

        /// <summary>
        /// These defaults are always overwritten by the constructor, so null passed there reaches
        /// Path.Combine and throws when a path is first built.
        /// </summary>
        private string _CompanyName = "Northwind Consulting";
        private string _ProductName = "Application";

        /// <summary>
        ///     Initializes a new instance of the AppDataStorage class
        /// </summary>
        /// <param name="Company">The Company Name used for the Data Folder</param>
        /// <param name="Product">The Product/Application Name used for the Data Folder.</param>
        /// <param name="Location">The Local where the AppData folder will reside. Default is [Roaming]</param>
        public AppDataStorage(string Company, string Product, FolderEnum Location = FolderEnum.Roaming)
        {
            _CompanyName = Company;
            _ProductName = Product;
            // Location can be changed after construction; every path is computed fresh on each
            // call, so later reads and saves follow the new location.
            this.Location = Location;
        }

        /// <summary>
        ///     Gets the Company Name used for the Data Folder
        /// </summary>
        public virtual string CompanyName => _CompanyName;

        /// <summary>
        ///     Gets the Product/Application Name used for the Data Folder.
        /// </summary>
        public virtual string ProductName => _ProductName;

        /// <summary>
        ///     Gets or Set the Folder Enum Option (Default: Roaming)
        /// </summary>
        public FolderEnum Location { get; set; } = FolderEnum.Roaming;

        #region Folder & File Methods

        /// <summary>
        ///     Gets the Sectional SubFolder Path in the Application Data folder.
        /// </summary>
        /// <param name="Section"></param>
        /// <returns></returns>
        public string GetFolderName(string Section = "")
        {
            // Order sets the path layout; for example Roaming with "Acme", "Tool" and "Temp"
            // yields the roaming folder, then Acme, then Tool, then Temp.
            var Folders = new List<string> {GetAppDataFolder(), CompanyName, ProductName};

            // An empty Section adds no level, so files land directly in the product folder.
            if (!Section.IsEmpty())
            {
                Folders.Add(Section);
            }

            var ret = Path.Combine(Folders.ToArray());

            // Creates the whole chain of missing folders, including the "AppData" subfolder under
            // the startup path for Application_Folder.
            if (!Directory.Exists(ret))
            {
                Directory.CreateDirectory(ret);
            }

            return ret;
        }

        /// <summary>
        ///     Gets the Filename and Path combined for the specified filename.
        /// </summary>
        /// <param name="Filename">The name of the file.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        public string GetFilename(string Filename, string Section = "")
        {
            // Calling this creates the folder even when the caller only reads, so reads also touch
            // the disk.
            return Path.Combine(GetFolderName(Section), Filename);
        }

        /// <summary>
        /// Any value other than the three handled ones, including Roaming, falls back to the
        /// per-user roaming folder.
        /// </summary>
        public string GetAppDataFolder()
        {
            if (Location == FolderEnum.Local_User)
            {
                return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
            }

            if (Location == FolderEnum.Common)
            {
                return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            }

            if (Location == FolderEnum.Application_Folder)
            {
                // Writing here needs write access to the program's own folder, which a
                // machine-wide install may not grant.
                return Path.Combine(Application.StartupPath, "AppData");
            }

            return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        }

        #endregion

        #region Save Methods

        /// <summary>
        ///     Saves the Byte Data into the Application Data Folder.
        /// </summary>
        /// <param name="Filename">The name of the file to save.</param>
        /// <param name="Content">The Byte Data to save.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        public void Save(string Filename, byte[] Content, string Section = "")
        {
            // Replaces any existing file of the same name rather than appending.
            File.WriteAllBytes(GetFilename(Filename, Section), Content);
        }

        /// <summary>
        ///     Saves the Text into the Application Data Folder.
        /// </summary>
        /// <param name="Filename">The name of the file to save.</param>
        /// <param name="Content">The Text to save.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        public void Save(string Filename, string Content, string Section = "")
        {
            File.WriteAllText(GetFilename(Filename, Section), Content);
        }

        /// <summary>
        ///     Saves the List of Text lines into the Application Data Folder.
        /// </summary>
        /// <param name="Filename">The name of the file to save.</param>
        /// <param name="Content">The list of Text Lines to save.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        public void Save(string Filename, IEnumerable<string> Content, string Section = "")
        {
            File.WriteAllLines(GetFilename(Filename, Section), Content);
        }

        /// <summary>
        ///     Saves the Data from the passed DataSet into the Application Data Folder.
        /// </summary>
        /// <param name="Filename">The name of the file to save.</param>
        /// <param name="ds">The DataSet to save.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        public void Save(string Filename, DataSet ds, string Section = "")
        {
            // Writes only the data, without a schema, so column types may not round-trip on read.
            ds.WriteXml(GetFilename(Filename, Section));
        }

        #endregion

        #region Read Methods

        /// <summary>
        ///     Reads the Bytes data in the file from the Application Data Folder indicated.
        /// </summary>
        /// <param name="Filename">The name of the file to read.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        /// <returns>
        ///     If the file exists, then it returns the byte data indicated. Otherwise it returns a NULL for nothing
        ///     was found.
        /// </returns>
        public byte[] ReadBytes(string Filename, string Section = "")
        {
            var f = GetFilename(Filename, Section);
            // A missing file gives null, unlike the text and line readers, so callers must check
            // for null.
            return File.Exists(f) ? File.ReadAllBytes(f) : null;
        }

        /// <summary>
        ///     Read the Text inside the file from the Application Data Folder indicated.
        /// </summary>
        /// <param name="Filename">The name of the file to read.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        /// <returns>
        ///     If the file exists, then it returns the text data indicated. Otherwise it returns a "" for nothing
        ///     was found.
        /// </returns>
        public string ReadText(string Filename, string Section = "")
        {
            var f = GetFilename(Filename, Section);
            // A missing file and an empty file both give "", so callers cannot tell them apart.
            return File.Exists(f) ? File.ReadAllText(f) : "";
        }

        /// <summary>
        ///     Read the Lines of Text in the file from the Application Data Folder indicated.
        /// </summary>
        /// <param name="Filename">The name of the file to read.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        /// <returns>
        ///     If the file exists, then it returns the text data indicated. Otherwise it returns a empty array for nothing
        ///     was found.
        /// </returns>
        public string[] ReadLines(string Filename, string Section = "")
        {
            var f = GetFilename(Filename, Section);
            return File.Exists(f) ? File.ReadAllLines(f) : new string[] { };
        }

        /// <summary>
        ///     Reads the Data from the file from the Application Data Folder indicated and returns it as a "New" DataSet.
        /// </summary>
        /// <param name="Filename">The name of the file to read.</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        /// <returns>
        ///     If the file exists, then it returns the DataSet indicated. Otherwise it returns an empty DataSet for nothing
        ///     was found.
        /// </returns>
        public DataSet ReadDataSet(string Filename, string Section = "")
        {
            var ret = new DataSet();
            // A fresh DataSet shows no tables when the file is missing, which is the "empty"
            // result.
            ReadDataSet(Filename, ret, Section);

            return ret;
        }

        /// <summary>
        ///     Reads the Data from the file from the Application Data Folder indicated into the passed DataSet.
        /// </summary>
        /// <param name="Filename">The name of the file to read.</param>
        /// <param name="ds">The DataSet to write the data into</param>
        /// <param name="Section">
        ///     [Optional] The Sub Global Section Folder (if applicable, Example: "Databases", "Temp",
        ///     "Settings", etc.)
        /// </param>
        /// <returns>
        ///     The passed DataSet, filled with the file's data if the file exists.
        /// </returns>
        public DataSet ReadDataSet(string Filename, DataSet ds, string Section = "")
        {
            var f = GetFilename(Filename, Section);

            if (File.Exists(f))
            {
                // ReadXml merges into whatever the DataSet already holds, so a filled DataSet
                // gains rows or tables instead of being replaced.
                ds.ReadXml(f);
            }

            return ds;
        }

        #endregion
    }
}
