// Stand-in for Microsoft SQL Server: listens on 127.0.0.1, speaks the TDS protocol that System.Data.SqlClient uses, and hands each statement to SQLite (one database file per database name).
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Mono.Unix;
using Mono.Unix.Native;

namespace SqlServerStandIn
{
    internal static class Program
    {
        /// <summary>
        /// SqlServerStandIn.exe PORT [DATAFOLDER]: PORT 0 picks a free port; "listening on PORT" is printed once
        /// connections are taken. SIGTERM/SIGINT, or the end of a piped standard input, stop the server.
        /// </summary>
        private static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 1433;
            string dataDir = Path.GetFullPath(args.Length > 1 ? args[1] : "data");
            Directory.CreateDirectory(dataDir);
            // master is always there, as on SQL Server (an empty file is an empty SQLite database).
            if (!Directory.GetFiles(dataDir, "*.db").Any(f => Path.GetFileName(f).Equals("master.db", StringComparison.OrdinalIgnoreCase)))
                File.Create(Path.Combine(dataDir, "master.db")).Dispose();

            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            port = ((IPEndPoint)listener.LocalEndpoint).Port;
            Console.WriteLine("listening on " + port);
            Console.Out.Flush();

            StartWatchers();
            int spid = 51;
            while (true)
            {
                TcpClient client;
                try { client = listener.AcceptTcpClient(); }
                catch (SocketException) { return 0; }
                var conn = new TdsConnection(client, dataDir, spid++);
                new Thread(conn.Run) { IsBackground = true }.Start();
            }
        }

        private static void StartWatchers()
        {
            new Thread(() =>
            {
                UnixSignal.WaitAny(new[] { new UnixSignal(Signum.SIGTERM), new UnixSignal(Signum.SIGINT) });
                Environment.Exit(0);
            }) { IsBackground = true }.Start();

            // Only a pipe or socket on standard input is watched: /dev/null or a terminal would end at once or never.
            if (Syscall.fstat(0, out Stat st) == 0)
            {
                var kind = st.st_mode & FilePermissions.S_IFMT;
                if (kind == FilePermissions.S_IFIFO || kind == FilePermissions.S_IFSOCK)
                {
                    new Thread(() =>
                    {
                        var input = Console.OpenStandardInput();
                        var buf = new byte[256];
                        while (input.Read(buf, 0, buf.Length) > 0) { }
                        Environment.Exit(0);
                    }) { IsBackground = true }.Start();
                }
            }
        }
    }
}
