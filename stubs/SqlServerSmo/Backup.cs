// Stand-in for SMO's Backup: sends BACKUP DATABASE through System.Data.SqlClient and raises PercentComplete from the server's STATS messages.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text.RegularExpressions;

namespace Microsoft.SqlServer.Management.Smo
{
    public enum BackupActionType { Database = 0 }

    public enum BackupCompressionOptions { Default = 0, On = 1, Off = 2 }

    public enum DeviceType { File = 2 }

    public class PercentCompleteEventArgs : EventArgs
    {
        public PercentCompleteEventArgs(int percent, string message)
        {
            Percent = percent;
            Message = message;
        }

        public int Percent { get; }
        public string Message { get; }
    }

    public delegate void PercentCompleteEventHandler(object sender, PercentCompleteEventArgs e);

    public class BackupDeviceList : List<string>
    {
        /// <summary>
        /// The device type is ignored and only the name is kept, whereas SMO's BackupDeviceList
        /// holds BackupDeviceItem objects that keep their type.
        /// </summary>
        public void AddDevice(string name, DeviceType deviceType) { Add(name); }
    }

    public class Backup
    {
        public BackupActionType Action { get; set; } = BackupActionType.Database;
        public string Database { get; set; } = "";
        public bool Initialize { get; set; }
        public BackupCompressionOptions CompressionOption { get; set; } = BackupCompressionOptions.Default;
        public int PercentCompleteNotification { get; set; } = 10;
        public BackupDeviceList Devices { get; } = new BackupDeviceList();

        public event PercentCompleteEventHandler PercentComplete;

        public void SqlBackup(Server srv)
        {
            SqlConnection conn = srv.ConnectionContext.SqlConnectionObject;
            bool opened = conn.State != ConnectionState.Open;
            if (opened) conn.Open();

            SqlInfoMessageEventHandler onInfo = (s, e) =>
            {
                foreach (SqlError err in e.Errors)
                {
                    Match m = Regex.Match(err.Message, @"^\s*(\d+) percent processed");
                    if (m.Success) PercentComplete?.Invoke(this, new PercentCompleteEventArgs(int.Parse(m.Groups[1].Value), err.Message));
                }
            };
            conn.InfoMessage += onInfo;
            try
            {
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandTimeout = 0;
                List<string> disks = new List<string>();
                for (int i = 0; i < Devices.Count; i++)
                {
                    disks.Add("DISK = @Device" + i);
                    cmd.Parameters.AddWithValue("@Device" + i, Devices[i]);
                }

                List<string> options = new List<string> { Initialize ? "INIT" : "NOINIT" };
                if (CompressionOption == BackupCompressionOptions.On) options.Add("COMPRESSION");
                else if (CompressionOption == BackupCompressionOptions.Off) options.Add("NO_COMPRESSION");
                if (PercentCompleteNotification > 0) options.Add("STATS = " + PercentCompleteNotification);

                // Action is never read, so this always sends BACKUP DATABASE; in SMO,
                // BackupActionType.Log gives BACKUP LOG.
                cmd.CommandText = "BACKUP DATABASE [" + Database.Replace("]", "]]") + "] TO " + string.Join(", ", disks) + " WITH " + string.Join(", ", options);
                cmd.ExecuteNonQuery();
            }
            finally
            {
                conn.InfoMessage -= onInfo;
                if (opened) conn.Close();
            }
        }
    }
}
