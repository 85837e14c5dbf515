/*
 * Tests the Encryption helpers and each LogWriter target. EncryptionTests only round-trip text:
 * whatever is encrypted with a key, and optionally an IV, must decrypt to the same text, and a
 * wrong key must yield the caller's error text. LogWriterTests gives each test a fresh folder
 * under the temp path; the constructor creates it and Dispose deletes it with everything in it.
 * Each test writes entries through one LogWriter per target and reads the file back to check the
 * header, the column order and the rollover to a .bak file.
 */
using System;
using System.Data;
using System.IO;
using BrareNex.Common;
using BrareNex.Common.Extensions;
using Xunit;

namespace BrareNex.Tests
{
    public class EncryptionTests
    {
        [Fact]
        public void TripleDes_round_trip_with_key_and_salt()
        {
            // The third argument is the IV text. Decryption takes it as its fourth, after the
            // error text, so the same key and IV must be given on both sides.
            string cipher = "s3cret pässword".ToTripleDes("agent-key", "IV_SALT!");
            Assert.NotEqual("s3cret pässword", cipher);
            Assert.Equal("s3cret pässword", cipher.FromTripleDes("agent-key", "", "IV_SALT!"));
            // Leaving out the IV on both sides also round-trips.
            Assert.Equal("default iv", "default iv".ToTripleDes("k").FromTripleDes("k"));
            // An instance made without an IV decrypts what it encrypted.
            Assert.Equal("no iv given here", new Encryption(new Encryption("no iv given here", "k", "").ToTripleDes(), "k", "").FromTripleDes());
        }

        [Fact]
        public void FromTripleDes_gives_OnError_for_a_wrong_key()
        {
            string cipher = "hello world, this is long enough".ToTripleDes("right-key");
            // A wrong key does not throw; the second argument comes back instead.
            Assert.Equal("!BAD!", cipher.FromTripleDes("wrong-key", "!BAD!"));
        }

        [Fact]
        public void Encrypt_and_Decrypt_follow_the_mode()
        {
            // Each mode must decrypt what it encrypted with the same key and IV.
            foreach (var mode in new[] { EncryptionEnum.AES_CBC, EncryptionEnum.AES_ECB, EncryptionEnum.TripleDES_ECB })
                Assert.Equal("payload", Encryption.Decrypt(Encryption.Encrypt("payload", "key", "iv", mode), "key", "iv", mode));
            // Mode None passes the text through unchanged.
            Assert.Equal("plain", Encryption.Encrypt("plain", "key", "iv", EncryptionEnum.None));
        }
    }

    public class LogWriterTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new class instance for each test, so this GUID-based folder keeps tests
        /// from sharing a log file.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "bnx-log-" + Guid.NewGuid().ToString("N"));

        public LogWriterTests() { Directory.CreateDirectory(dir); }
        /// <summary>
        /// Deletes the folder recursively, including any .bak file a test leaves behind.
        /// </summary>
        public void Dispose() { Directory.Delete(dir, true); }

        [Fact]
        public void Csv_log_has_one_header_and_columns_in_header_order()
        {
            var log = new LogWriter { LogTarget = LogWriter.LogTargetEnum.CSV_Comma, LogFilename = Path.Combine(dir, "a.csv") };
            log.Write(LogWriter.LogResultEnum.Success, "Task1", "done", "ok");
            log.Write("Error", "Task2", "bad, worse");
            string[] lines = File.ReadAllLines(log.LogFilename);
            // One header and two entries: the header is written once, not again before the second
            // entry.
            Assert.Equal(3, lines.Length);
            Assert.Equal("Date / Time,Result,Data,Message", lines[0]);
            // The data text is the third argument, and further message parts are joined with " |
            // ".
            Assert.EndsWith(",Success,Task1,done | ok", lines[1]);
            // The comma inside the message is dropped, keeping the line at four columns.
            Assert.EndsWith(",Error,Task2,bad worse", lines[2]);
        }

        [Fact]
        public void Xml_log_appends_rows()
        {
            var log = new LogWriter { LogTarget = LogWriter.LogTargetEnum.XML_File, LogFilename = Path.Combine(dir, "a.xml") };
            log.Write(LogWriter.LogResultEnum.Warning, "T", "one");
            log.Write(LogWriter.LogResultEnum.Error, "T", "two");
            // ReadXml fills only a table whose name and columns match the elements in the file, so
            // these must match what the log writes.
            var dt = new DataTable("BrareNex.DataManager.Log");
            dt.Columns.Add("dtmLogged", typeof(DateTime));
            dt.Columns.Add("Result"); dt.Columns.Add("DataRecord"); dt.Columns.Add("Message");
            dt.ReadXml(log.LogFilename);
            Assert.Equal(2, dt.Rows.Count);
            // Rows are appended in write order, so the second entry is the last row.
            Assert.Equal("Error", dt.Rows[1]["Result"]);
            Assert.Equal("two", dt.Rows[1]["Message"]);
        }

        [Fact]
        public void Console_and_plain_file_targets_write_lines()
        {
            // Console.Out is swapped for a StringWriter and restored in finally, so a failing
            // Write cannot leave later output captured.
            var old = Console.Out;
            var sw = new StringWriter();
            Console.SetOut(sw);
            try { new LogWriter { LogTarget = LogWriter.LogTargetEnum.ConsoleOutput }.Write(LogWriter.LogResultEnum.Information, "Agent", "Starting"); }
            finally { Console.SetOut(old); }
            // Console entries separate the data and the message with a tab.
            Assert.Contains("Agent\tStarting", sw.ToString());

            var file = new LogWriter { LogTarget = LogWriter.LogTargetEnum.TargetFile, LogFilename = Path.Combine(dir, "PRAgent.log") };
            Assert.True(file.IsValid());
            file.Write(LogWriter.LogResultEnum.Error, "List", "failed");
            Assert.EndsWith("\tError\tList\tfailed", File.ReadAllLines(file.LogFilename)[0]);
        }

        [Fact]
        public void Full_log_is_moved_to_bak_and_noisy_errors_throw()
        {
            // A MaxFileSize of 1 means the 2000-character entry already exceeds it, so the next
            // write moves the file to a .bak copy and starts a new one.
            var log = new LogWriter { LogTarget = LogWriter.LogTargetEnum.CSV_Tab, LogFilename = Path.Combine(dir, "b.csv"), MaxFileSize = 1 };
            log.Write("Info", "T", new string('x', 2000));
            log.Write("Info", "T", "after");
            Assert.True(File.Exists(log.LogFilename + ".bak"));
            // The new file holds a fresh header plus the one entry written after the move.
            Assert.Equal(2, File.ReadAllLines(log.LogFilename).Length);

            // A CSV target with no filename is not valid.
            Assert.False(new LogWriter { LogTarget = LogWriter.LogTargetEnum.CSV_Comma }.IsValid());
            // With IsSilent off, writing an Error entry raises an Exception.
            log.IsSilent = false;
            Assert.Throws<Exception>(() => log.Write(LogWriter.LogResultEnum.Error, "T", "boom"));
        }
    }
}
