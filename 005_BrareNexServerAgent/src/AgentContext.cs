/*
 * Keeps the server agent's settings in a one-row XML file beside the assembly and builds the
 * impersonation credential from them. The constructor sets the save key and file path, then loads
 * the file, or writes defaults if it is missing, before calling Populate. LoadConfig and
 * ConfigDataset share one column layout, so a name read must match a name written. The password
 * goes through ToTripleDes on save and FromTripleDes on load.
 */
using System;
using System.IO;
using System.Data;
using BrareNex.Common;
using BrareNex.Common.Extensions;
using BrareNex.Tasks;

namespace BrareNex.ServerAgent
{
    public class AgentContext : BrareNex.Tasks.AgentContext
    {
        #region Constants

        private const string EncKey = "<ENCRYPTION_KEY>";
        private const string EncSalt = "<ENCRYPTION_SALT>";
        private const string AgentSaveKey = "<SAVE_KEY>";
        public const string ServiceName = "PRServerAgent";
        public const string ServiceDisplayName = "BrareNex Server Agent";
        public const string ServiceDescription = "BrareNex Server Agent Service";

        #endregion

        #region Public Members

        public string ConfigFilename { get; set; } = "";
        public bool UseWindowsService { get; set; } = true;
        public string ImpUsername { get; set; } = "";
        public string ImpPassword { get; set; } = "";
        public string ImpDomain { get; set; } = "";

        #endregion

        #region Private Methods

        public AgentContext() : base()
        {
			SaveKey = AgentSaveKey;
			ConfigFilename = Path.Combine(Path.GetDirectoryName(this.GetType().Assembly.Location),
                                          "BrareNex.ServerAgent.config");
			// LoadConfig needs ConfigFilename set first, and it runs before Populate.
			this.LoadConfig();
			this.Populate();
        }

        private void CreateInitialConfig()
		{
			// Under C:\Program Files on a machine that Shell.IsWindowsServer does not report as a
			// server, tasks go in the user's Personal folder; otherwise they go in a Tasks folder
			// beside the config file. The prefix check is case-sensitive.
			if (Path.GetDirectoryName(ConfigFilename).StartsWith(@"C:\Program Files") && !Shell.IsWindowsServer())
				WorkFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "BrareNex Agent Tasks");
			else
				WorkFolder = Path.Combine(Path.GetDirectoryName(ConfigFilename), "Tasks");

			Directory.CreateDirectory(WorkFolder);

			Log.LogTarget = LogWriter.LogTargetEnum.TargetFile;
			Log.MaxFileSize = 2000;
			Log.LogFilename = Path.Combine(WorkFolder, "PRAgent.log");
			// After this write, later starts read the file instead; it also sets Impersonation
			// from the still-empty credential fields.
			SaveConfig();
        }

		private void LoadConfig()
		{
			if (!File.Exists(ConfigFilename))
				CreateInitialConfig();
			else
			{
				// The empty schema gives ReadXml typed columns; only row 0 is read, so a file with
				// no row throws.
				DataSet ds = ConfigDataset(true);
				ds.ReadXml(ConfigFilename);

				DataRow row = ds.Tables[0].Rows[0];

				WorkFolder = row["WorkFolder"].ToString();
				// LogTarget sits in a string column holding the enum's byte value, so it is read
				// as an int and narrowed to byte.
				Log.LogTarget = (LogWriter.LogTargetEnum)((byte)row["LogTarget"].ToInt());
				Log.LogFilename = row["LogFilename"].OnNull("").ToString();
				Log.MaxFileSize = row["MaxLogSize"].OnNull(5000).ToInt();
				UseWindowsService = row["UseWindowsService"].OnNull(true).ToBool();
				ImpUsername = row["ImpUsername"].ToString();
				// Uses the same key and salt that ConfigDataset uses when it encrypts.
				ImpPassword = row["ImpPassword"].ToString().FromTripleDes(EncKey, "", EncSalt);
				ImpDomain = row["ImpDomain"].ToString();
				Impersonation = new System.Net.NetworkCredential(ImpUsername, ImpPassword, ImpDomain);
			}
		}

		public void SaveConfig()
		{
			DataSet ds = ConfigDataset(false);
			ds.WriteXml(ConfigFilename);
			// Rebuilt so Impersonation matches the saved fields.
			Impersonation = new System.Net.NetworkCredential(ImpUsername, ImpPassword, ImpDomain);
		}

		/// <summary>
		/// GetEmpty true returns only the schema for reading; false adds one row of the current
		/// settings.
		/// </summary>
		private DataSet ConfigDataset(bool GetEmpty = false)
		{
			DataSet ds = new DataSet("BrareNex.ServerAgent");
			DataTable dt = ds.Tables.Add("Configuration");

			dt.Columns.Add("WorkFolder",			typeof(string));
			dt.Columns.Add("LogTarget",				typeof(string));
			dt.Columns.Add("LogFilename",			typeof(string));
			dt.Columns.Add("MaxLogSize",			typeof(int));
			dt.Columns.Add("UseWindowsService",     typeof(bool)).DefaultValue = true;
			dt.Columns.Add("ImpUsername",			typeof(string));
			dt.Columns.Add("ImpPassword",			typeof(string));
			dt.Columns.Add("ImpDomain",				typeof(string));

			if (!GetEmpty)
				dt.Rows.Add(new object[] { WorkFolder, (byte)Log.LogTarget, Log.LogFilename, Log.MaxFileSize, UseWindowsService,
								ImpUsername, ImpPassword.ToTripleDes(EncKey, EncSalt), ImpDomain });
			
			return ds;
		}

        #endregion

        #region Public methods

        public void ExecuteDueTasks()
        {
            base.ExecuteDueTasks();
        }

        #endregion
    }
}
