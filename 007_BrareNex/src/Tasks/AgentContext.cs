using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using BrareNex.Common.Extensions;
using System.Security.Cryptography.X509Certificates;
using System.Security.AccessControl;
using System.Net;
using BrareNex.Common;
using BrareNex.DataServices;

namespace BrareNex.Tasks
{
	/// <summary>
	/// This object has a very important role for security reasons.  It maintains the context for the Agent while it it running in so much as
	/// authentication is concerned.  This object will maintain a "secret" token that is NOT serializable used to decrypt sensitive information
	/// that is stored in Tasklist files.  This token is therefore never dropped to disk, but only exists in memory most of the time.  When a tasklist
	/// is running it is loaded in memory during that time until it completes.
	/// When the Agent is running it just continiously validates the "Secret" and when it is blank, it means someone has compromised the Agent
	/// and stopped it or unloaded it from a server.  This token will therefore be lost in the memory space and all sensitive data stored by it will be
	/// unreadable.
	/// </summary>
	public class AgentContext
	{
		public AgentContext() { }

		/// <summary>
		/// This is the main method used by all the tasks to match their sensitve data stored in file by encrypting it with a token.
		/// The key that is stored as "secret" is useless on its own, but combined with this method, it can be duplicated.
		/// </summary>
		/// <returns></returns>
		internal string GetKey()
		{
			return "BrareNex.Tasks.AgentContext:Task[" + SaveKey + "](!);";
		}

		//The key that allows this object to be shared with tasks and maintain cetain information within their memory space.
		//This must not be serializable for security reasons.
		public string SaveKey { get; set; } = "Password";
		
		//Working folder
		public string WorkFolder { get; set; } = "";
		
		//DataConnection Dictionary
		public DataConnectionList DataConnections { get; set; } = new DataConnectionList("Password");
        public DataConnectionList ListConnections()
        {
            DataConnections = new DataConnectionList(SaveKey);
            if (WorkFolder.IsEmpty()) return DataConnections;
            string[] fi = Directory.GetFiles(WorkFolder, "Servers.dcl");
            if (fi.Length > 0)
            {
				//The additional parameter here is the key that will be used to decypher the sensitive information in the dcl file.
                DataConnections = new DataConnectionList(fi[0], SaveKey);
            }
            return DataConnections;
        }
        public void SaveConnections()
        {
            DataConnections.SaveTo(Path.Combine(WorkFolder, "Servers.dcl"));
        }

		//Task Recipies
		public List<TaskList> Tasklists { get; set; } = new List<TaskList>();
		public List<TaskList> ListTasklists()
		{
			Tasklists = new List<TaskList>();
			if (WorkFolder.IsEmpty()) return Tasklists;
			string[] fi = Directory.GetFiles(WorkFolder, "*.tl");
			if (fi.Length > 0)
			{
				for(int i = 0; i < fi.Length; i++)
				{
					Tasklists.Add(new TaskList(this, fi[i]));
				}
			}
			return Tasklists;
		}
		public void SaveTasklist(TaskList DataObj)
		{
			if(!DataObj.Filename.IsEmpty() && File.Exists(DataObj.Filename))
			{
				File.Delete(DataObj.Filename);
			}
			DataObj.Filename = Filename_TaskList(DataObj.Name);
			
			//The Task recipie does not store sensitive information, so it does not use the keys.
			DataObj.SaveTo(DataObj.Filename);
			ListTasklists();
		}

		public void Populate()
		{
			if (WorkFolder.IsEmpty()) return;
			try
			{
				ListConnections();
				ListTasklists();
			}catch (Exception e)
			{
				Log.Write(LogWriter.LogResultEnum.Error, "Agent", "Error loading Agent Data");
			}
		}
		public bool CheckTasks()
		{
			for (int i = 0; i < Tasklists.Count; i++)
			{
				if(Tasklists[i].IsRunning) continue; //Just skip it
				//Check if any of the whole tasks need to be executed
				if (Tasklists[i].RunNow || Tasklists[i].Schedule.DueForExecution()) return true;
				//Check if any of the individual tasks need to be run
				for (int j = 0; j < Tasklists[i].Tasks.Count; j++)
				{
					if (Tasklists[i].Tasks[j].RunNow && !Tasklists[i].Tasks[j].IsRunning) return true;
				}
			}
			return false;
		}
		public void ExecuteDueTasks()
		{
			try
			{
				BusyExecuting = true;
				for (int i = 0; i < Tasklists.Count; i++)
				{
					TaskList taskList = Tasklists[i];

					if (taskList.IsRunning) continue;

					//Check if we need to stop for some external reason
					if (Cancel) return;

					//Check if this tasklist needs to be run now
					if (taskList.Schedule.DueForExecution() || taskList.RunNow)
					{
						taskList.Execute(Impersonation);
					}
					else
					{
						for (int j = 0; j < taskList.Tasks.Count; j++)
						{
							//Check if we need to stop for some external reason
							if (Cancel) return;

							//Check if this task on this tasklist needs to be run now
							if (taskList.Tasks[j].RunNow && !taskList.Tasks[j].IsRunning)
							{
								taskList.ExecuteTask(taskList.Tasks[j]);
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			finally
			{
				BusyExecuting = false;
				Cancel = false;
			}
		}

		private string Filename_TaskList(string Name)
		{
			//Ensure there is no invalid characters here
			char[] notAllowed = Path.GetInvalidFileNameChars();
			for (int i = 0; i < notAllowed.Length; i++)
			{
				if (Name.Contains(notAllowed[i])) Name = Name.Replace( notAllowed[i].ToString(),  "");
			}
			return Path.Combine(WorkFolder, Name + ".tl");
		}

		public NetworkCredential Impersonation { get; set; } = new NetworkCredential("", "", "");
		public bool BusyExecuting { get; set; } = false;
        public bool Cancel { get; set; } = false;
        public LogWriter Log { get; set; } = new LogWriter() { LogTarget = LogWriter.LogTargetEnum.ConsoleOutput };
    }
}
