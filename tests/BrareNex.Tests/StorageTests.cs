/*
 * Covers the storage and transport helpers: Compressor round trips for objects, strings and files;
 * the Cache over its Memory and Disk targets; AppDataStorage reads and writes; URL building; and
 * mail attachments. CacheTests makes an AppDataStorage under a unique company name for each test
 * instance and deletes that folder in Dispose, so cached files never pass from one test to
 * another. The cache test feeds a server DataSet built by ServerAnswer into GetLookups. It then
 * asks again with no server data, which proves the second answer came from the cache.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using BrareNex.Common;
using BrareNex.Common.Caching;
using BrareNex.Common.Helpers;
using BrareNex.Common.Transport;
using BrareNex.Common.Web;
using Xunit;

namespace BrareNex.Tests
{
    public class CompressorTests
    {
        [Fact]
        public void Objects_and_strings_round_trip_through_compression()
        {
            var list = new List<string>(Enumerable.Repeat("lookup row", 200));
            byte[] data = Compressor.Compress(list);
            // Two hundred copies of one short string must compress to under 400 bytes.
            Assert.True(data.Length < 400);
            Assert.Equal(list, Compressor.Extract<List<string>>(data));
            // Levels 0, 1 and 5 must all extract to the same list.
            foreach (int level in new[] { 0, 1, 5 })
                Assert.Equal(list, Compressor.Extract<List<string>>(Compressor.Compress(list, level)));

            string text = string.Concat(Enumerable.Repeat("Ünïcode text ", 50));
            Assert.Equal(text, Compressor.ExtractString(Compressor.CompressString(text)));
            // Compressing null gives null rather than an empty array.
            Assert.Null(Compressor.Compress(null));
        }

        [Fact]
        public void Compressed_files_round_trip_and_a_missing_file_gives_default()
        {
            string file = Path.GetTempFileName();
            try
            {
                Compressor.Compress(new[] { 1, 2, 3 }, file);
                Assert.Equal(new[] { 1, 2, 3 }, Compressor.Extract<int[]>(file));
            }
            finally { File.Delete(file); }
            // After the file is deleted, Extract returns null instead of throwing.
            Assert.Null(Compressor.Extract<int[]>(file));
            // Compressing an instance of this test class is refused with ArgumentException.
            Assert.Throws<ArgumentException>(() => Compressor.Compress(new CompressorTests(), file));
        }
    }

    public class CacheTests : IDisposable
    {
        /// <summary>
        /// The GUID in the company name gives each test instance its own folder.
        /// </summary>
        private readonly AppDataStorage storage = new AppDataStorage("BrareNexTests-" + Guid.NewGuid().ToString("N"), "Cache", AppDataStorage.FolderEnum.Local_User);

        public void Dispose()
        {
            string dir = Path.Combine(storage.GetAppDataFolder(), storage.CompanyName);
            if (Directory.Exists(dir)) Directory.Delete(dir, true);
        }

        /// <summary>
        /// Builds the DataSet a server would send: one table per request, named "T" plus its
        /// TableNo, holding one Name row. Each table is tagged with the request's KeyForItem under
        /// the extended property "LookupRequest".
        /// </summary>
        private static DataSet ServerAnswer(IEnumerable<LookupRequest> reqs, string value)
        {
            var ds = new DataSet();
            foreach (var r in reqs)
            {
                var t = new DataTable("T" + r.TableNo);
                t.Columns.Add("Name");
                t.Rows.Add(value);
                t.ExtendedProperties["LookupRequest"] = r.KeyForItem;
                ds.Tables.Add(t);
            }
            return ds;
        }

        [Theory]
        [InlineData(TargetEnum.Memory)]
        [InlineData(TargetEnum.Disk)]
        public void Lookups_from_the_server_are_cached_and_read_back(TargetEnum target)
        {
            var cache = new Cache(target, storage);
            // Table 6 is requested with AllowCache false.
            var first = new[] { cache.NewLookupRequest(5), cache.NewLookupRequest(6, AllowCache: false) };
            // A new request has no refresh time until its table has been cached.
            Assert.Null(first[0].dtmRefreshed);
            var got = cache.GetLookups(first, ServerAnswer(first, "from server"));
            Assert.Equal("from server", got[0].LookupData.Rows[0]["Name"]);

            var again = cache.NewLookupRequest(5);
            Assert.NotNull(again.dtmRefreshed);
            // Passing null server data means the answer can only come from the cache.
            Assert.Equal("from server", cache.GetLookups(new[] { again }, (DataSet)null)[0].LookupData.Rows[0]["Name"]);
            // Only table 5 appears in the summary; table 6 was asked for with AllowCache false and
            // was not cached.
            Assert.Equal(new[] { again.KeyForCache }, cache.CacheSummary().Select(s => s.Key));
            Assert.Null(cache.NewLookupRequest(6, AllowCache: false).dtmRefreshed);

            // Remove returns the count of entries removed, here the single entry for table 5.
            Assert.Equal(1, cache.Provider.Remove(5));
            Assert.Empty(cache.CacheSummary());
        }

        [Fact]
        public void AppDataStorage_saves_and_reads_in_section_folders()
        {
            storage.Save("a.txt", "hello", "S1");
            storage.Save("b.txt", new[] { "x", "y" });
            storage.Save("c.bin", new byte[] { 1, 2 }, "S1");
            var ds = new DataSet("D");
            ds.Tables.Add("T").Columns.Add("C");
            ds.Tables[0].Rows.Add("v");
            storage.Save("d.xml", ds);

            // The path is the app-data folder, then the company name, then the "Cache" folder
            // given to the constructor, then the optional section folder.
            Assert.Equal(Path.Combine(storage.GetAppDataFolder(), storage.CompanyName, "Cache", "S1", "a.txt"), storage.GetFilename("a.txt", "S1"));
            Assert.Equal("hello", storage.ReadText("a.txt", "S1"));
            Assert.Equal(new[] { "x", "y" }, storage.ReadLines("b.txt"));
            Assert.Equal(new byte[] { 1, 2 }, storage.ReadBytes("c.bin", "S1"));
            Assert.Equal("v", storage.ReadDataSet("d.xml").Tables["T"].Rows[0]["C"]);
            // A missing file reads as empty text, but as null for bytes.
            Assert.Equal("", storage.ReadText("missing.txt"));
            Assert.Null(storage.ReadBytes("missing.bin"));
        }
    }

    public class UrlBuilderTests
    {
        [Fact]
        public void Urls_are_built_from_route_values_and_content_paths()
        {
            var url = new UrlBuilder("http://host/app");
            // Route values become a query string, with the space encoded as "+".
            Assert.Equal("http://host/app/Home/Index?id=5&q=a+b", url.Action("Index", "Home", new { id = 5, q = "a b" }));
            // "~" resolves to the builder's base address.
            Assert.Equal("http://host/app/img/x.png", url.Content("~/img/x.png"));
            // A UrlLink with Url set uses that path on the builder's base and ignores the action
            // and controller.
            Assert.Equal("http://host/app/y.css", new UrlLink("", "", null) { Url = "/y.css" }.ToString(url));
            // Without a builder, the link is a path from the site root.
            Assert.Equal("/Docs/List?page=2", new UrlLink("List", "Docs", new { page = 2 }).ToString());
        }
    }

    public class EmailMessageTests
    {
        [Fact]
        public void Attachments_keep_their_file_names()
        {
            var message = new BrareNex.Common.Web.Emails.EmailMessage { From = new BrareNex.Common.Web.Emails.Recipient("agent@localhost") };
            // The attachment built by ToMailMessage must carry the file's own name.
            message.Attachments.Add(new BrareNex.Libraries.File("report.csv", new byte[] { 1, 2, 3 }, IsCompressed: false));
            var attachment = Assert.Single(message.ToMailMessage().Attachments);
            Assert.Equal("report.csv", attachment.Name);
        }
    }
}
