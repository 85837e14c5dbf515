/*
 * Stores each cached request as a compressed file in a Cache folder of the app data storage. It
 * rebuilds the key list by reading every such file back. A new instance deletes every file in that
 * folder, so each instance starts empty.
 */
using System.IO;
using BrareNex.Common.Caching;
using BrareNex.Common.Collections;
using BrareNex.Common.Extensions;
using BrareNex.Common.Helpers;
using BrareNex.Common.Transport;

namespace BrareNex.Common.Caching
{
    internal class DiskCache : CacheProviderBase
    {
        private const string cnstKeyFile = "_Keys.xml";

        public override TargetEnum CacheTo => TargetEnum.Disk;

        public AppDataStorage Storage { get; set; } = new AppDataStorage("Example Vendor", "Application",
            AppDataStorage.FolderEnum.Application_Folder);

        public string FolderName { get; set; } = "";

        public DiskCache(AppDataStorage Storage = null)
        {
            if (Storage != null) this.Storage = Storage;

            FolderName = this.Storage.GetFolderName("Cache");

            Clear();
        }

        public override void Clear()
        {
            // Deletes every file in the folder, not only the .cache files, and then rebuilds an
            // empty key list.
            var AllFiles = Directory.GetFiles(FolderName);
            for (var I = 0; I < AllFiles.Length; I++) File.Delete(AllFiles[I]);

            RefreshKeys();
        }

        public override void RefreshKeys()
        {
            Keys = new KeyedCollection<string, LookupRequest>();
            // Each cached table is a file of its own, so the keys are read back from the files.
            foreach (var FileName in Directory.GetFiles(FolderName, "*.cache"))
                Keys.Add(Compressor.Extract<LookupRequest>(FileName));
        }

        private string GetCacheFile(string Key)
        {
            // The file name is the bytes from Encryption.HashMD5 written as hex with the dashes
            // removed. For example, bytes 0x0A and 0xFF become "0A-FF" from BitConverter, and then
            // "0AFF.cache".
            return Path.Combine(FolderName, System.BitConverter.ToString(Encryption.HashMD5(Key)).Replace("-", "") + ".cache");
        }

        protected override bool Remove(string Key)
        {
            // The key is dropped even when no file exists; the result is true only when a file was
            // deleted.
            Keys.Remove(Key);
            if (!File.Exists(GetCacheFile(Key))) return false;
            File.Delete(GetCacheFile(Key));
            return true;
        }

        protected override LookupRequest Get(string Key)
        {
            return Compressor.Extract<LookupRequest>(GetCacheFile(Key));
        }

        protected override void AddToCache(LookupRequest Req)
        {
            Compressor.Compress(Req, GetCacheFile(Req.KeyForCache), 9);
        }
    }
}
