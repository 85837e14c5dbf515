/*
 * Gives each test class a uniquely named folder under the system temp path, created in the
 * constructor. It has helpers to build paths inside it and write text files there, and deletes the
 * folder with its contents on Dispose.
 */
using System;
using System.IO;

namespace BrareNex.DataServices.Tests
{
    /// <summary>A folder of its own for each test class, removed afterwards.</summary>
    public class TempFolder : IDisposable
    {
        /// <summary>
        /// A new GUID per instance keeps test classes that run in parallel from sharing files.
        /// </summary>
        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "dataservices-" + Guid.NewGuid().ToString("N"));

        public TempFolder() { Directory.CreateDirectory(Folder); }

        public string File_(string Name) => Path.Combine(Folder, Name);

        public string Write(string Name, string Text)
        {
            var p = File_(Name);
            File.WriteAllText(p, Text);
            return p;
        }

        public void Dispose()
        {
            // A folder still in use is left in place rather than failing the test.
            try { Directory.Delete(Folder, true); } catch (IOException) { }
        }
    }
}
