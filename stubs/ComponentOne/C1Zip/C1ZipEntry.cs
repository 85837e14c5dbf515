// Stand-in for ComponentOne C1Zip: one entry of a C1ZipFile; OpenReader gives its uncompressed content.
using System.IO;
using System.Linq;

namespace C1.C1Zip
{
    public class C1ZipEntry
    {
        private readonly C1ZipFile owner;

        internal C1ZipEntry(C1ZipFile owner, Ionic.Zip.ZipEntry entry)
        {
            this.owner = owner;
            FileName = entry.FileName;
            SizeUncompressed = entry.UncompressedSize;
            SizeCompressed = entry.CompressedSize;
        }

        public string FileName { get; }
        public long SizeUncompressed { get; }
        public long SizeCompressed { get; }

        /// <summary>The entry's content, decrypted with the archive's Password.</summary>
        public Stream OpenReader() => owner.Read(z =>
        {
            var content = new MemoryStream();
            z.Entries.First(e => e.FileName == FileName).ExtractWithPassword(content, owner.PasswordOrNull);
            content.Position = 0;
            return (Stream)content;
        });
    }
}
