// Stand-in for ComponentOne C1Zip: the entries of a C1ZipFile (count, by index, by name, add).
using System;
using System.IO;
using System.Linq;

namespace C1.C1Zip
{
    public class C1ZipEntryCollection
    {
        private readonly C1ZipFile owner;

        internal C1ZipEntryCollection(C1ZipFile owner) => this.owner = owner;

        public int Count => owner.Read(z => z.Count);

        public C1ZipEntry this[int index] => owner.Read(z => new C1ZipEntry(owner, z.Entries.ElementAt(index)));

        /// <summary>The entry of that name (either slash), or null when the archive holds none.</summary>
        public C1ZipEntry this[string fileName] => owner.Read(z =>
        {
            var e = z.Entries.FirstOrDefault(x => string.Equals(Normal(x.FileName), Normal(fileName), StringComparison.OrdinalIgnoreCase));
            return e == null ? null : new C1ZipEntry(owner, e);
        });

        /// <summary>Adds (or replaces) an entry with the content of the stream.</summary>
        public void Add(Stream stream, string entryName) => owner.Update(z => z.UpdateEntry(entryName, stream));

        internal static string Normal(string name) => (name ?? "").Replace('\\', '/');
    }
}
