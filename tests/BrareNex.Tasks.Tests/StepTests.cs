/*
 * Runs the file steps CompressToZip, ExtractZip, DeleteFiles and ExecuteFile through Env, then
 * checks the status, message or LastStatus along with the files left behind. Entries lists a zip's
 * entry names through BrareNex.Libraries.ZipFile with the password, stripping folders and sorting
 * the names. Ionic.Zip reads the archive comment and encryption flags directly. Script writes a
 * /bin/sh script and marks it executable, so the ExecuteFile test needs chmod, sh and /proc.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using TaskStatusEnum = BrareNex.ActionWidgets.TaskStatusEnum;
using BrareNex.Tasks.TaskWidgets;
using Xunit;

namespace BrareNex.Tasks.Tests
{
    public class StepTests : IDisposable
    {
        readonly Env env = new Env();
        public void Dispose() => env.Dispose();

        string[] Entries(string zip, string password)
            => new BrareNex.Libraries.ZipFile(zip, true) { Password = password }.ListFiles().Select(f => Path.GetFileName(f.Filename)).OrderBy(n => n).ToArray();

        [Fact]
        public void CompressToZipWritesAndUpdatesAPasswordArchive()
        {
            env.Write("in/a.txt", "alpha");
            env.Write("in/b.txt", "bravo");
            env.Write("in/c.log", "charlie");
            string year = DateTime.Now.Year.ToString();
            // A wildcard plus a file that does not exist: the step still succeeds, the missing
            // file is skipped, and c.log stays out because of its extension.
            var zip = new CompressToZip { Name = "Zip", Files = { env.Path_("in", "*.txt"), env.Path_("in", "missing.txt") }, TargetFilename = env.Path_("out_[yyyy].zip"), Password = "pw1", Comments = "Nightly files" };

            var r = env.Run(zip);
            string target = env.Path_("out_" + year + ".zip");
            Assert.Equal(TaskStatusEnum.Success, r.Status);
            Assert.Equal("Compressed to " + target, r.Message);
            Assert.Equal(new[] { "a.txt", "b.txt" }, Entries(target, "pw1"));
            using (var z = Ionic.Zip.ZipFile.Read(target))
            {
                Assert.Equal("Nightly files", z.Comment);
                Assert.All(z.Entries, e => Assert.True(e.UsesEncryption));
            }

            // Add / update keeps what the archive holds.
            zip.OverwriteZip = false;
            // Files is replaced, so this run adds only c.log.
            zip.Files = new System.Collections.Generic.List<string> { env.Path_("in", "c.log") };
            Assert.Equal(TaskStatusEnum.Success, env.Run(zip).Status);
            // With OverwriteZip false the two earlier entries stay, so a and b plus c.log make
            // three.
            Assert.Equal(new[] { "a.txt", "b.txt", "c.log" }, Entries(target, "pw1"));

            // Overwrite starts a new archive.
            zip.OverwriteZip = true;
            Assert.Equal(TaskStatusEnum.Success, env.Run(zip).Status);
            // With OverwriteZip true the archive starts over and holds c.log alone.
            Assert.Equal(new[] { "c.log" }, Entries(target, "pw1"));
        }

        [Fact]
        public void ExtractZipTakesOneFileOutAndFailsOnAWrongPassword()
        {
            env.Write("in/a.txt", "alpha");
            env.Write("in/b.txt", "bravo");
            // The source archive is made by CompressToZip itself, with the same password.
            Assert.Equal(TaskStatusEnum.Success, env.Run(new CompressToZip { Files = { env.Path_("in", "*.txt") }, TargetFilename = env.Path_("src.zip"), Password = "pw1" }).Status);

            var unzip = new ExtractZip { Name = "Unzip", ZipFilename = env.Path_("src.zip"), Password = "pw1", FileToExtract = "b.txt", TargetFilename = env.Path_("b_[yyyy].txt") };
            var r = env.Run(unzip);
            string target = env.Path_("b_" + DateTime.Now.Year + ".txt");
            Assert.Equal(TaskStatusEnum.Success, r.Status);
            Assert.Equal("Saved to [" + target + "]", r.Message);
            Assert.Equal("bravo", File.ReadAllText(target));

            unzip.Password = "wrong";
            unzip.TargetFilename = env.Path_("bad.txt");
            r = env.Run(unzip);
            Assert.Equal(TaskStatusEnum.Failed_Error, r.Status);
            // A wrong password fails the step; bad.txt may be left behind but must not hold the
            // real content.
            Assert.NotEqual("bravo", File.Exists(env.Path_("bad.txt")) ? File.ReadAllText(env.Path_("bad.txt")) : "");
        }

        [Fact]
        public void DeleteFilesRemovesWildcardAndTaggedFiles()
        {
            string year = DateTime.Now.Year.ToString();
            env.Write("logs/a.tmp", "");
            env.Write("logs/b.tmp", "");
            env.Write("logs/keep.txt", "");
            // Named with the current year so that the [yyyy] pattern below matches it.
            env.Write("logs/report_" + year + ".csv", "");

            var r = env.Run(new DeleteFiles { Files = { env.Path_("logs", "*.tmp"), env.Path_("logs", "report_[yyyy].csv"), env.Path_("logs", "gone.txt") } });
            Assert.Equal(TaskStatusEnum.Success, r.Status);
            // Only keep.txt lies outside all three patterns, and the missing gone.txt does not
            // fail the step.
            Assert.Equal(new[] { "keep.txt" }, Directory.GetFiles(env.Path_("logs")).Select(Path.GetFileName));
        }

        string Script(string name, string body)
        {
            string p = env.Write(name, "#!/bin/sh\n" + body + "\n");
            // Waited on so the script is executable before any step starts it.
            Process.Start("chmod", "+x " + p).WaitForExit();
            return p;
        }

        [Fact]
        public void ExecuteFileWaitsTimesOutOrMovesOn()
        {
            string outFile = env.Path_("out.txt");
            // The script writes its first argument, with [yyyy] already replaced, and then exits
            // with code 3.
            var wait = new ExecuteFile { Filename = Script("wait.sh", $"echo \"$1\" > {outFile}; exit 3"), Parameter = "run_[yyyy]", WaitUntilComplete = true, Timeout = 20 };
            var r = env.Run(wait);
            Assert.Equal(TaskStatusEnum.Success, r.Status);
            // A nonzero exit code is reported in LastStatus while the step still counts as
            // Success.
            Assert.Equal("Success:  Program finished with ExitCode: 3", wait.LastStatus);
            Assert.Equal("run_" + DateTime.Now.Year, File.ReadAllText(outFile).Trim());

            string pidFile = env.Path_("pid.txt");
            // exec keeps the PID written to pid.txt for the sleep, so the check below looks at the
            // very process the timeout must end.
            var slow = new ExecuteFile { Filename = Script("slow.sh", $"echo $$ > {pidFile}; exec sleep 30"), WaitUntilComplete = true, Timeout = 1 };
            r = env.Run(slow);
            Assert.Equal(TaskStatusEnum.Failed_Timeout, r.Status);
            // Gives the ended process a moment before /proc is read.
            Thread.Sleep(300);
            int pid = int.Parse(File.ReadAllText(pidFile).Trim());
            // The process counts as gone when its /proc entry is missing or the state after its
            // parenthesized name in stat is Z.
            Assert.False(Directory.Exists("/proc/" + pid) && !File.ReadAllText("/proc/" + pid + "/stat").Contains(") Z "), "the timed-out program still runs");

            string doneFile = env.Path_("done.txt");
            var noWait = new ExecuteFile { Filename = Script("bg.sh", $"sleep 1; echo done > {doneFile}"), WaitUntilComplete = false };
            r = env.Run(noWait);
            Assert.Equal(TaskStatusEnum.Success, r.Status);
            Assert.StartsWith("Executing:  Moving on.", noWait.LastStatus);
            // Right after the step returns, the script is still sleeping, which shows the step did
            // not wait.
            Assert.False(File.Exists(doneFile));
            // Polls up to 50 times at 100 ms each, five seconds in all, for the background script.
            for (int i = 0; i < 50 && !File.Exists(doneFile); i++) Thread.Sleep(100);
            Assert.True(File.Exists(doneFile));
        }
    }
}
