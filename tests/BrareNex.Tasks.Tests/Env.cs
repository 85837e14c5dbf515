/*
 * Gives task-step tests a place to run: Env makes a temp work folder of its own with an
 * AgentContext and a CSV log inside it, deletes the folder on Dispose, and Run executes one task
 * as a list would after saving a one-task list. FtpServer, WebServer and SqlStandIn start servers
 * on the loopback address for the network tests and stop them on Dispose. FtpServer and WebServer
 * take their port from FreePort, and FtpServer blocks in WaitForPort until its process accepts
 * connections; SqlStandIn reads its port from the process's first output line.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using BrareNex.ActionWidgets;
using BrareNex.Common;

namespace BrareNex.Tasks.Tests
{
    /// <summary>A work folder and an agent context over it, as the agent sets them up.</summary>
    public class Env : IDisposable
    {
        /// <summary>
        /// A new GUID for each instance keeps each Env's folder apart from every other.
        /// </summary>
        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "tasks-" + Guid.NewGuid().ToString("N"));
        public AgentContext Context { get; }
        public string LogFile => Path.Combine(Folder, "PRAgent.log");

        public Env()
        {
            Directory.CreateDirectory(Folder);
            Context = new AgentContext() { WorkFolder = Folder, SaveKey = "Test-Key" };
            // The log is written as comma-separated text inside the work folder, where LogFile
            // points.
            Context.Log = new LogWriter() { LogTarget = LogWriter.LogTargetEnum.CSV_Comma, LogFilename = LogFile };
        }

        /// <summary>
        /// Joins any number of parts under Folder, e.g. Path_("out", "a.csv") gives
        /// Folder/out/a.csv.
        /// </summary>
        public string Path_(params string[] parts) => Path.Combine(Folder, Path.Combine(parts));

        /// <summary>
        /// Creates any missing parent folders before writing and returns the full path.
        /// </summary>
        public string Write(string name, string text)
        {
            string p = Path_(name);
            Directory.CreateDirectory(Path.GetDirectoryName(p));
            File.WriteAllText(p, text);
            return p;
        }

        /// <summary>Runs one step the way TaskList.Execute does, inside a saved one-task list.</summary>
        public Result Run(IActionTask task, bool scheduled = true, string target = "")
        {
            var list = new TaskList(Context) { Name = "Run " + task.TypeName };
            list.Tasks.Add(task);
            Directory.CreateDirectory(Path_("runs"));
            // The list is saved under runs before the task executes and is handed to it in
            // TaskArgs together with the context; scheduled defaults to true.
            list.SaveTo(Path_("runs", list.Name + ".tl"));
            return task.Execute(new TaskArgs() { Context = Context, TaskList = list, IsScheduled = scheduled, TargetFilename = target });
        }

        public void Dispose()
        {
            // Errors while deleting are ignored so Dispose does not fail the test.
            try { Directory.Delete(Folder, true); } catch { }
        }

        /// <summary>
        /// Binding to port 0 lets the system choose a free port, which is read back and released
        /// for the caller to use.
        /// </summary>
        public static int FreePort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public static void WaitForPort(int port)
        {
            // Tries up to 100 times with 100 ms pauses, about ten seconds, before giving up with
            // TimeoutException.
            for (int i = 0; i < 100; i++)
            {
                try { using (var c = new TcpClient("127.0.0.1", port)) return; }
                catch (SocketException) { Thread.Sleep(100); }
            }
            throw new TimeoutException("Nothing listens on port " + port);
        }
    }

    /// <summary>Debian's pyftpdlib on 127.0.0.1 (TLS required when asked), user "agent" / "secret" at Home.</summary>
    public class FtpServer : IDisposable
    {
        const string Script = @"
import sys
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler, TLS_FTPHandler
from pyftpdlib.servers import FTPServer
port, home, tls = int(sys.argv[1]), sys.argv[2], sys.argv[3] == '1'
auth = DummyAuthorizer()
auth.add_user('agent', 'secret', home, perm='elradfmwMT')
handler = TLS_FTPHandler if tls else FTPHandler
if tls:
    handler.certfile = '/etc/ssl/certs/ssl-cert-snakeoil.pem'
    handler.keyfile = '/etc/ssl/private/ssl-cert-snakeoil.key'
    handler.tls_control_required = handler.tls_data_required = True
handler.authorizer = auth
FTPServer(('127.0.0.1', port), handler).serve_forever()
";
        readonly Process proc;
        /// <summary>
        /// The port is chosen when the object is built, before the process starts, so Url and the
        /// script's argument agree.
        /// </summary>
        public int Port { get; } = Env.FreePort();
        public string Home { get; }
        public string Url => "ftp://127.0.0.1:" + Port;

        public FtpServer(string home, bool tls)
        {
            Home = home;
            Directory.CreateDirectory(home);
            var psi = new ProcessStartInfo("/usr/bin/python3") { UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true };
            // The script is written beside home, not inside it, so it is not among the files the
            // server shares.
            string script = Path.Combine(Path.GetDirectoryName(home), "ftpserver.py");
            File.WriteAllText(script, Script);
            // The arguments are the script, port, home folder and 1 or 0 for TLS, read by Script
            // as sys.argv[1] to sys.argv[3].
            psi.Arguments = $"\"{script}\" {Port} \"{home}\" {(tls ? 1 : 0)}";
            proc = Process.Start(psi);
            // Both redirected streams are read asynchronously so their pipes keep draining while
            // the server runs.
            proc.BeginErrorReadLine();
            proc.BeginOutputReadLine();
            Env.WaitForPort(Port);
        }

        public void Dispose()
        {
            // Kills the process and waits up to five seconds; errors, such as a process that has
            // already exited, are ignored.
            try { proc.Kill(); proc.WaitForExit(5000); } catch { }
        }
    }

    /// <summary>A small web server on 127.0.0.1: /file.txt is a page, /service answers with built bytes.</summary>
    public class WebServer : IDisposable
    {
        readonly HttpListener listener = new HttpListener();
        public string Url { get; }

        public WebServer()
        {
            int port = Env.FreePort();
            Url = $"http://127.0.0.1:{port}/";
            // The prefix is the base URL with its trailing slash, the form HttpListener requires.
            listener.Prefixes.Add(Url);
            listener.Start();
            // A background thread does not keep the process alive after the tests end.
            new Thread(Serve) { IsBackground = true }.Start();
        }

        void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext c;
                // GetContext throws once the listener is stopped, which ends the loop.
                try { c = listener.GetContext(); } catch { return; }
                string path = c.Request.Url.AbsolutePath;
                // /file.txt gets fixed text and /service echoes its id query value, e.g. ?id=42
                // gives service answer 42; any other path gets 404 with an empty body.
                byte[] body = path == "/file.txt" ? Encoding.ASCII.GetBytes("web page content")
                    : path == "/service" ? Encoding.ASCII.GetBytes("service answer " + c.Request.QueryString["id"]) : null;
                c.Response.StatusCode = body == null ? 404 : 200;
                if (body != null) c.Response.OutputStream.Write(body, 0, body.Length);
                c.Response.Close();
            }
        }

        public void Dispose()
        {
            listener.Stop();
            listener.Close();
        }
    }
}

namespace BrareNex.Tasks.Tests
{
    /// <summary>The SQL Server stand-in of stubs/SqlServer on a free port of 127.0.0.1, its databases in DataFolder.</summary>
    public class SqlStandIn : IDisposable
    {
        readonly Process proc;
        public int Port { get; }

        public SqlStandIn(string dataFolder)
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory, exe = null;
            // Walks up from the test binaries' folder, parent by parent, until the built program
            // is found; exe stays null if no folder has it.
            for (; dir != null && exe == null; dir = Path.GetDirectoryName(dir))
            {
                string p = Path.Combine(dir, "stubs", "SqlServer", "bin", "Release", "net48", "SqlServerStandIn.exe");
                if (File.Exists(p)) exe = p;
            }
            // Port 0 is passed and the program is run under mono; standard input is redirected as
            // well as output.
            var psi = new ProcessStartInfo("mono", $"\"{exe}\" 0 \"{dataFolder}\"") { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardInput = true };
            proc = Process.Start(psi);
            string line = proc.StandardOutput.ReadLine() ?? "";
            // The first output line names the port, e.g. listening on 51234 gives 51234; if the
            // output ends at once, the empty line makes int.Parse throw.
            Port = int.Parse(line.Replace("listening on", "").Trim());
        }

        public string ConnectionString(string database)
            => $"Data Source=127.0.0.1,{Port};Initial Catalog={database};User ID=sa;Password=Stand-in1;Connect Timeout=10";

        public object Scalar(string database, string sql)
        {
            using (var cn = new System.Data.SqlClient.SqlConnection(ConnectionString(database)))
            {
                cn.Open();
                return new System.Data.SqlClient.SqlCommand(sql, cn).ExecuteScalar();
            }
        }

        public void Dispose()
        {
            // Pooled connections are cleared before the process is killed.
            System.Data.SqlClient.SqlConnection.ClearAllPools();
            try { proc.Kill(); proc.WaitForExit(5000); } catch { }
        }
    }
}
