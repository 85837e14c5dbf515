// Stand-in for ComponentOne C1Zip: a zip archive on a stream or a file, read and written by DotNetZip; each change is written at once.
using System;
using System.IO;
using System.Text;

namespace C1.C1Zip
{
    public class C1ZipFile
    {
        private readonly Stream stream;
        private readonly string fileName;

        public C1ZipFile(Stream stream, bool create = false)
        {
            this.stream = stream;
            Entries = new C1ZipEntryCollection(this);
            if (create) Store(EmptyArchive());
        }

        public C1ZipFile(string fileName, bool create = false)
        {
            this.fileName = fileName;
            Entries = new C1ZipEntryCollection(this);
            if (create) Store(EmptyArchive());
        }

        public CompressionLevelEnum CompressionLevel { get; set; } = CompressionLevelEnum.DefaultCompression;

        /// <summary>Password used for the entries added from now on and to read encrypted entries.</summary>
        public string Password { get; set; } = "";

        public string Comment
        {
            get => Read(z => z.Comment ?? "");
            set => Update(z => z.Comment = value);
        }

        public C1ZipEntryCollection Entries { get; }

        /// <summary>Every change is already written to the stream or file; nothing is held open.</summary>
        public void Close() { }

        internal string PasswordOrNull => string.IsNullOrEmpty(Password) ? null : Password;

        internal T Read<T>(Func<Ionic.Zip.ZipFile, T> read)
        {
            using (var zip = Open(Load()))
                return read(zip);
        }

        internal void Update(Action<Ionic.Zip.ZipFile> change)
        {
            using (var zip = Open(Load()))
            {
                zip.CompressionLevel = Levels.ToZlib(CompressionLevel);
                zip.Password = PasswordOrNull;
                change(zip);
                var output = new MemoryStream();
                zip.Save(output);
                Store(output.ToArray());
            }
        }

        private static Ionic.Zip.ZipFile Open(byte[] data)
        {
            var zip = data.Length == 0 ? new Ionic.Zip.ZipFile() : Ionic.Zip.ZipFile.Read(new MemoryStream(data));
            zip.AlternateEncoding = Encoding.UTF8;
            zip.AlternateEncodingUsage = Ionic.Zip.ZipOption.AsNecessary;
            // DotNetZip does not read the comment of an archive without entries, which is its end record alone.
            if (zip.Count == 0 && data.Length >= 22 && BitConverter.ToInt32(data, 0) == 0x06054b50)
                zip.Comment = Encoding.UTF8.GetString(data, 22, Math.Min(BitConverter.ToUInt16(data, 20), data.Length - 22));
            return zip;
        }

        private static byte[] EmptyArchive()
        {
            using (var zip = new Ionic.Zip.ZipFile())
            {
                var output = new MemoryStream();
                zip.Save(output);
                return output.ToArray();
            }
        }

        private byte[] Load()
        {
            if (stream == null)
                return File.Exists(fileName) ? File.ReadAllBytes(fileName) : new byte[0];
            var copy = new MemoryStream();
            stream.Seek(0, SeekOrigin.Begin);
            stream.CopyTo(copy);
            return copy.ToArray();
        }

        private void Store(byte[] data)
        {
            if (stream == null)
            {
                File.WriteAllBytes(fileName, data);
                return;
            }
            stream.Seek(0, SeekOrigin.Begin);
            stream.SetLength(0);
            stream.Write(data, 0, data.Length);
            stream.Flush();
        }
    }
}
