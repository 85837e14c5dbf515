/*
 * Runs the DownloadFile and FtpUpload steps against the local web and FTP servers from Env, with
 * one Env per test object whose folder is removed on Dispose. Each test checks the step's Result
 * status and message and the content that arrives on disk. Between them they cover web pages and
 * services, missing pages, plain and TLS FTP, passive and active mode, sub-folder search, date
 * tags in file names, a wrong password, and a failed file with and without IgnoreErrors.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using TaskStatusEnum = BrareNex.ActionWidgets.TaskStatusEnum;
using BrareNex.Tasks.TaskWidgets;
using Xunit;
using Source = BrareNex.ActionWidgets.DownloadFile.SourceEnum;

namespace BrareNex.Tasks.Tests
{
    public class NetworkStepTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets its own folder.
        /// </summary>
        readonly Env env = new Env();

        public NetworkStepTests()
        {
            // The FTPS server uses the machine's self-signed certificate.
            ServicePointManager.ServerCertificateValidationCallback = (s, c, ch, e) => true;
        }

        public void Dispose() => env.Dispose();

        [Fact]
        public void DownloadFileFromWebUrlAndWebService()
        {
            using (var web = new WebServer())
            {
                var page = new DownloadFile { Source = Source.Web_Url, Url = web.Url + "file.txt", TargetFilename = env.Path_("page_[yyyy].txt") };
                var r = env.Run(page);
                // The [yyyy] tag in TargetFilename becomes the current four-digit year.
                string target = env.Path_("page_" + DateTime.Now.Year + ".txt");
                Assert.Equal(TaskStatusEnum.Success, r.Status);
                Assert.Equal("Downloaded to " + target, r.Message);
                Assert.Equal("web page content", File.ReadAllText(target));

                var service = new DownloadFile { Source = Source.Web_Service, Url = web.Url + "service?id=42", TargetFilename = env.Path_("answer.txt") };
                Assert.Equal(TaskStatusEnum.Success, env.Run(service).Status);
                Assert.Equal("service answer 42", File.ReadAllText(env.Path_("answer.txt")));

                var missing = new DownloadFile { Source = Source.Web_Url, Url = web.Url + "nothing", TargetFilename = env.Path_("none.txt") };
                // The server's 404 for an unknown path makes the step fail with Failed_Error.
                Assert.Equal(TaskStatusEnum.Failed_Error, env.Run(missing).Status);
            }
        }

        [Fact]
        public void DownloadFileFromFtpAndFtps()
        {
            string home = env.Path_("ftp");
            // The file is placed under home before the server starts; FtpFilename is read from the
            // user's home, so Backups/data.csv is home/Backups/data.csv.
            env.Write("ftp/Backups/data.csv", "1,2,3");
            using (var ftp = new FtpServer(home, false))
            {
                var plain = new DownloadFile { Source = Source.Ftp_Server, Url = ftp.Url, Username = "agent", Password = "secret", FtpFilename = "Backups/data.csv", TargetFilename = env.Path_("plain.csv") };
                var r = env.Run(plain);
                // Passing r.Message shows the step's own error text if the status is not Success.
                Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
                Assert.Equal("1,2,3", File.ReadAllText(env.Path_("plain.csv")));

                // The same step with the wrong password is refused by the server and fails.
                plain.Password = "wrong";
                Assert.Equal(TaskStatusEnum.Failed_Error, env.Run(plain).Status);
            }
            // A second server on the same home serves the same file, now with TLS required on both
            // control and data.
            using (var ftps = new FtpServer(home, true))
            {
                var secure = new DownloadFile { Source = Source.Ftp_Server, Url = ftps.Url, Username = "agent", Password = "secret", FtpFilename = "Backups/data.csv", TargetFilename = env.Path_("secure.csv"), EnableSsl = true };
                var r = env.Run(secure);
                Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
                Assert.Equal("1,2,3", File.ReadAllText(env.Path_("secure.csv")));
            }
        }

        [Fact]
        public void FtpUploadSendsFilesPassiveActiveAndOverSsl()
        {
            string home = env.Path_("ftp");
            Directory.CreateDirectory(Path.Combine(home, "in"));
            env.Write("out/a.csv", "a");
            env.Write("out/b.csv", "b");
            env.Write("out/sub/c.csv", "c");
            env.Write("out/d.txt", "d");

            using (var ftp = new FtpServer(home, false))
            {
                var up = new FtpUpload { Url = ftp.Url, Username = "agent", Password = "secret", TargetFilename = "/in", Files = { env.Path_("out", "*.csv") }, PassiveMode = true };
                var r = env.Run(up);
                Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
                Assert.Equal(new[] { "a.csv", "b.csv" }, Directory.GetFiles(Path.Combine(home, "in")).Select(Path.GetFileName).OrderBy(n => n));
                Assert.Equal("b", File.ReadAllText(Path.Combine(home, "in", "b.csv")));

                // Active mode, sub-folders searched, and a date tag in the file name.
                File.WriteAllText(env.Path_("out", "sub", "t_" + DateTime.Now.Year + ".txt"), "t");
                up.PassiveMode = false;
                up.SearchSubFolders = true;
                // A target without a leading slash still lands in home/in, as the assertion below
                // checks.
                up.TargetFilename = "in";
                // Tags in a source pattern are resolved too, so t_[yyyy].txt finds the file
                // written above.
                up.Files = new System.Collections.Generic.List<string> { env.Path_("out", "*.csv"), env.Path_("out", "sub", "t_[yyyy].txt") };
                Directory.Delete(Path.Combine(home, "in"), true);
                Directory.CreateDirectory(Path.Combine(home, "in"));
                r = env.Run(up);
                Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
                // Searching sub-folders adds c.csv and the dated file, all placed flat in home/in.
                Assert.Equal(new[] { "a.csv", "b.csv", "c.csv", "t_" + DateTime.Now.Year + ".txt" }, Directory.GetFiles(Path.Combine(home, "in")).Select(Path.GetFileName).OrderBy(n => n));

                // A file the server refuses (a folder of that name stands there) fails the step,
                // unless errors are ignored.
                Directory.Delete(Path.Combine(home, "in"), true);
                // A folder named b.csv in the target makes the upload of b.csv fail while a.csv
                // still succeeds.
                Directory.CreateDirectory(Path.Combine(home, "in", "b.csv"));
                up.SearchSubFolders = false;
                up.Files = new System.Collections.Generic.List<string> { env.Path_("out", "*.csv") };
                up.PassiveMode = true;
                // Without IgnoreErrors a single failed file fails the whole step.
                Assert.Equal(TaskStatusEnum.Failed_Error, env.Run(up).Status);
                up.IgnoreErrors = true;
                r = env.Run(up);
                // With IgnoreErrors the step succeeds and its message counts the files sent, 1 of
                // 2.
                Assert.Equal(TaskStatusEnum.Success, r.Status);
                Assert.StartsWith("1 of 2 Files Uploaded", r.Message);
                Assert.True(File.Exists(Path.Combine(home, "in", "a.csv")));
            }
            using (var ftps = new FtpServer(home, true))
            {
                var up = new FtpUpload { Url = ftps.Url, Username = "agent", Password = "secret", TargetFilename = "/secure", Files = { env.Path_("out", "d.txt") }, PassiveMode = true, EnableSsl = true };
                Directory.CreateDirectory(Path.Combine(home, "secure"));
                var r = env.Run(up);
                Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
                Assert.Equal("d", File.ReadAllText(Path.Combine(home, "secure", "d.txt")));

                up.EnableSsl = false;
                // This server requires TLS, so the same upload without EnableSsl fails.
                Assert.Equal(TaskStatusEnum.Failed_Error, env.Run(up).Status);
            }
        }
    }
}
