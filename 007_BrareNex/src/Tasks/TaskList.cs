/*
 * Holds a named, scheduled list of action tasks, runs them in order and stores itself as a
 * two-table XML DataSet. Execute runs the whole list and ExecuteTask runs a single task on demand;
 * both set flags and rewrite the file so that readers of the file see progress. Widgets report
 * progress through TaskExecuting, which logs it and calls TasklistExecuting to update Status and
 * save. LoadFrom reads the file into the schema from ToDataSet(true), then FromDataSet rebuilds
 * each task through GetTask, matching the row's Type against ListTaskTypes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using BrareNex.ActionWidgets;
using BrareNex.Common;
using BrareNex.Common.Extensions;
using System.Data;
using BrareNex.Libraries;
using System.Diagnostics;
using System.Net;

namespace BrareNex.Tasks
{
	[Serializable()]
	public class TaskList
	{
		const string tnTaskList = "Scheduled_Task";
		const string tnTask = "Task";

		public string Name { get; set; } = "";
		public Schedule Schedule { get; set; } = new Schedule();
        public bool RunNow { get; set; } = false;
        /// <summary>
        /// Order matters: Execute walks the tasks by index, and FromDataSet renumbers each task's
        /// ID to its row position.
        /// </summary>
        public KeyedCollection<string, IActionTask> Tasks { get; set; } = new KeyedCollection<string, IActionTask>();
        public bool IsRunning { get; set; } = false;
        public string Status { get; set; } = "Idle";
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime? g = null;
        public DateTime? dtmStatusChange
        {
            get { return g; }
            set { g = value; }
        }
        /// <summary>
        /// Not serialized. Widgets receive it so they can log and can encode or decode their stored
        /// parameters with the context's key.
        /// </summary>
        [NonSerialized]
        internal AgentContext Context = new AgentContext();
        public string Filename { get; set; } = "";
		private bool SuppressTasklistEvent { get; set; } = false;

        /// <summary>
        /// With a file name the list loads at once, so Context is assigned first: widgets read it
        /// while decoding their rows.
        /// </summary>
        public TaskList(AgentContext Context, string Filename = "")
		{
			this.Context = Context;
			if (!Filename.IsEmpty()) LoadFrom(Filename);
		}

        /// <summary>
        /// Only sets the flag and saves the file; AgentContext.CheckTasks and ExecuteDueTasks pick
        /// up RunNow on their next pass. Does nothing while the list is running.
        /// </summary>
        public void DemandExecute()
        {
            if (IsRunning) return;
            RunNow = true;
            SaveTo(this.Filename);
        }

        /// <summary>
        /// The custom parameter is stored as RunNowParam, and ExecuteTask later hands it to the
        /// task as its target file name.
        /// </summary>
        public void DemandExecute(IActionTask Task, string CustomParam = "")
        {
            if (IsRunning || Task.IsRunning) return;
            Task.CustomParameter = CustomParam;
            Task.RunNow = true;
            SaveTo(this.Filename);
        }

        internal void TaskExecuting(IActionTask sender, Result Result)
        {
			// A list with no file or no context is neither logged nor saved.
			if(Filename.IsEmpty() || Context == null) return;

			Result.Cancel = Context.Cancel;
			// For the second of three tasks the status becomes "Executing Task 2 of 3"; IndexOf
			// returns -1 for a task that is not in the list.
			int i = Tasks.IndexOf(sender);
			string Title = Name + " / " + sender.Name;
            if (Result.Status == TaskStatusEnum.Starting)
			{
                Context.Log.Write(LogWriter.LogResultEnum.Information, Title, Result.Message);
			}
			else if (Result.Status == TaskStatusEnum.Success)
			{
				Context.Log.Write(LogWriter.LogResultEnum.Success, Title, Result.Message);
			}
			else if(Result.Status == TaskStatusEnum.Executing)
			{
                Context.Log.Write(LogWriter.LogResultEnum.Information, Title, Result.Message);
			} else if (Result.Status >= TaskStatusEnum.Error)
			{
				if(Result.Exception is null)
				{
                    Context.Log.Write(LogWriter.LogResultEnum.Error, Title, Result.Message);
				}
				else
				{
                    Context.Log.Write(LogWriter.LogResultEnum.Error, Title, Result.Exception.Message);
				}
			}
			TasklistExecuting($"Executing Task {i+1} of {Tasks.Count}", true);
        }

        internal void TasklistExecuting(string Status, bool? IsRunning = null)
        {
			// During a single-task run the list's Status and IsRunning stay unchanged, but the
			// file is still written so the task's progress reaches it.
			if (SuppressTasklistEvent) { if (!Filename.IsEmpty()) SaveTo(Filename); return; }
            dtmStatusChange = DateTime.Now;
            this.Status = Status;
            if(IsRunning != null) this.IsRunning = (bool)IsRunning;
			if(!Filename.IsEmpty()) SaveTo(Filename);
        }

        public void Execute(NetworkCredential Impersonation = null)
		{
            TaskArgs args = new TaskArgs() { Context = Context, IsScheduled = true, TaskList = this, Impersonation = Impersonation };
			try
			{
				//First thing we do is change the status and Save
				RunNow = false;
				TasklistExecuting("Starting Execution...", true);
				Context.Log.Write(LogWriter.LogResultEnum.Information, Name, "Starting TaskList...");
				bool AbortEarly = false;
				for (int i = 0; i < Tasks.Count; i++)
				{
					// A cancel exits through finally, which clears IsRunning and saves, but Status
					// and dtmLastExecuted keep their old values.
					if (Context.Cancel) { return; }
					Result rslt = ((IActionTask)Tasks[i]).Execute(args);
					((IActionTask)Tasks[i]).IsRunning = false;
					Tasks[i].RunNow = false;

					// A failing task stops the list unless its ContinueOnFail is set.
					if (rslt.Status != TaskStatusEnum.Success && !Tasks[i].ContinueOnFail) { AbortEarly = true; break; }
				}

				if (!AbortEarly)
				{
                    Context.Log.Write(LogWriter.LogResultEnum.Information, Name, "TaskList Completed");
                    // The run time is stamped on both completion and abort, so the schedule does
                    // not fire again before its next target time.
                    Schedule.dtmLastExecuted = DateTime.Now;
					TasklistExecuting($"Completed on {DateTime.Now.ToString("yyyy-MM-dd HH:mm")}", false );
				}
				else
				{
                    Context.Log.Write(LogWriter.LogResultEnum.Error, Name, "Error during task.  TaskList aborted.");
                    Schedule.dtmLastExecuted = DateTime.Now;
					TasklistExecuting($"Aborted due to task error - {DateTime.Now.ToString("yyyy-MM-dd HH:mm")}", false );
				}



			} catch (Exception ex)
			{
				TasklistExecuting($"Error:  {ex.Message}", false );
			} finally {
				// This runs after every outcome, including an exception thrown by a task, so the
				// file is not left marking the list as running.
				IsRunning = false;
				SaveTo(Filename);
			}
		}

		public void ExecuteTask(IActionTask Task)
		{
			try
			{
				SuppressTasklistEvent = true;

				//Check if we need to stop for some external reason
				if (Context.Cancel) return;

				//Simple as that
				TaskArgs args = new TaskArgs() { Context = Context, IsScheduled = false, TaskList = this, TargetFilename = Task.CustomParameter, Impersonation = Context.Impersonation };
				// Cleared before the task runs so the parameter is used only once and is not saved
				// for the next run.
				Task.CustomParameter = "";
				Result rslt = Task.Execute(args);


			} catch (Exception ex)
			{
				TasklistExecuting($"Error:  {ex.Message}", false );
			} finally {
				// The task and list flags are reset and the file saved even when the task throws;
				// the suppression flag is lifted last, after the save.
				Task.IsRunning = false;
				Task.RunNow = false;
				this.IsRunning = false;
				SaveTo(Filename);
				SuppressTasklistEvent = false;
			}
		}

		/// <summary>
		/// Writes the whole list, then records the path so later status saves go to the same file.
		/// </summary>
		public void SaveTo(string Filename)
		{
			DataSet ds = ToDataSet();
			ds.WriteXml(Filename);
			this.Filename = Filename;
		}
		/// <summary>
		/// With ReturnEmpty the tables get their columns but no rows, which gives LoadFrom a typed
		/// schema for ReadXml.
		/// </summary>
		internal DataSet ToDataSet(bool ReturnEmpty = false)
		{
			DataSet ds = new DataSet("BrareNex.Agent_TaskList");
			DataTable dt;

			//Task List
			dt = ds.Tables.Add(tnTaskList);
			dt.Columns.Add("Name", typeof(string));
			dt.Columns.Add("Interval", typeof(Int16));
			dt.Columns.Add("dtmStart", typeof(DateTime));
			dt.Columns.Add("dtmLastExecuted", typeof(DateTime));
			dt.Columns.Add("RunNow", typeof(bool)).DefaultValue = false;
			dt.Columns.Add("IsRunning", typeof(bool));
			dt.Columns.Add("Status", typeof(string));
			dt.Columns.Add("dtmStatusChange", typeof(DateTime));
			if (!ReturnEmpty)
			{
				// Nullable dates are written through ToSqlValue, and FromDataSet reads them back
				// with an IsDBNull check.
				dt.Rows.Add(Name, (Int16)Schedule.Interval, Schedule.dtmStartOn, Schedule.dtmLastExecuted.ToSqlValue(), RunNow, IsRunning, Status, dtmStatusChange.ToSqlValue());
			}

			//Tasks
			dt = ds.Tables.Add(tnTask);
			dt.Columns.Add("ID", typeof(int));
			dt.Columns.Add("Name", typeof(string));
			dt.Columns.Add("Type", typeof(string));
			dt.Columns.Add("ContinueOnFail", typeof(bool));
			dt.Columns.Add("Timeout", typeof(int));
			// Param1 to Param10 are untyped, so each widget chooses its own layout in ToDataRow
			// and FromDataRow.
			dt.Columns.Add("Param1", typeof(object));
			dt.Columns.Add("Param2", typeof(object));
			dt.Columns.Add("Param3", typeof(object));
			dt.Columns.Add("Param4", typeof(object));
			dt.Columns.Add("Param5", typeof(object));
			dt.Columns.Add("Param6", typeof(object));
			dt.Columns.Add("Param7", typeof(object));
			dt.Columns.Add("Param8", typeof(object));
			dt.Columns.Add("Param9", typeof(object));
			dt.Columns.Add("Param10", typeof(object));
			dt.Columns.Add("RunNow", typeof(bool)).DefaultValue = false;
			dt.Columns.Add("IsRunning", typeof(bool));
			dt.Columns.Add("dtmLastExecuted", typeof(DateTime));
			dt.Columns.Add("dtmLastStatus", typeof(DateTime));
			dt.Columns.Add("LastStatus", typeof(string));
			dt.Columns.Add("RunNowParam", typeof(string));

			if (ReturnEmpty) return ds;

			for (int i = 0; i < Tasks.Count; i++)
			{
				DataRow dr = dt.NewRow();
				IActionTask t = Tasks[i];
				dr["ID"] = t.ID;
				dr["Name"] = t.Name;
				dr["Type"] = t.TypeName;
				dr["ContinueOnFail"] = t.ContinueOnFail;
				dr["Timeout"] = t.Timeout;
				dr["IsRunning"] = t.IsRunning;
				dr["RunNow"] = t.RunNow;
				dr["dtmLastStatus"] = t.dtmLastStatus.ToSqlValue();
				dr["dtmLastExecuted"] = t.dtmLastExecuted.ToSqlValue();
				dr["LastStatus"] = t.LastStatus;
				dr["RunNowParam"] = t.CustomParameter;

				// The shared columns are filled first; the widget then writes its own Param
				// columns, using the context to encode secrets.
				t.ToDataRow(Context, dr);


				dt.Rows.Add(dr);
			}
			return ds;
		}


		public void LoadFrom(string Filename)
		{
			this.Filename = Filename;
			DataSet ds = ToDataSet(true);
			// ReadXml fills the typed schema, so dates and flags come back with their column
			// types.
			ds.ReadXml(Filename);
			FromDataSet(ds);
		}
		private void FromDataSet(DataSet ds)
		{
			// A file with no list row leaves this object unchanged.
			if (ds.Tables[tnTaskList].Rows.Count == 0) return;

			DataRow dr = ds.Tables[tnTaskList].Rows[0];
            dtmStatusChange = null;
            Schedule = new Schedule();
			Status = "Never Executed";

			Name = dr["Name"].ToString();
			Schedule.Interval = (IntervalEnum)(short)dbx.ToInt(dr["Interval"]);
			Schedule.dtmStartOn = Convert.ToDateTime(dr["dtmStart"]);
			if (!Convert.IsDBNull(dr["dtmLastExecuted"])) Schedule.dtmLastExecuted = Convert.ToDateTime(dr["dtmLastExecuted"]);

			IsRunning = dbx.ToBool(dr["IsRunning"]);
			Status = dr["Status"].ToString();
			RunNow = dbx.ToBool(dr["RunNow"].OnNull(false));
			if (!Convert.IsDBNull(dr["dtmStatusChange"])) dtmStatusChange = Convert.ToDateTime(dr["dtmStatusChange"]);


			Tasks.Clear();
			for (int i = 0; i < ds.Tables[tnTask].Rows.Count; i++)
			{
				IActionTask t = GetTask(Context, ds.Tables[tnTask].Rows[i]);
				// Replaces the ID read from the row with the row position, so IDs run 0, 1, 2 in
				// list order.
				t.ID = i;
				Tasks.Add(t);
			}
		}

		/// <summary>
		/// Returns a new widget whose TypeName equals the row's Type, or null when no type matches.
		/// It fills the shared columns, then lets the widget read its own.
		/// </summary>
		internal static IActionTask GetTask(AgentContext Context, DataRow Row)
		{
			IActionTask t = ListTaskTypes().FirstOrDefault(f => f.TypeName == Row["Type"].ToString());
			if (t == null) return null;

			t.ID = dbx.ToInt(Row["ID"]);
			t.Name = Row["Name"].ToString();
			t.ContinueOnFail = dbx.ToBool(Row["ContinueOnFail"]);
			t.Timeout = dbx.ToInt(Row["Timeout"]);
			t.RunNow = dbx.ToBool(Row["RunNow"].OnNull(false));
			t.IsRunning = dbx.ToBool(Row["IsRunning"]);
			if (!Convert.IsDBNull(Row["dtmLastExecuted"])) t.dtmLastExecuted = Convert.ToDateTime(Row["dtmLastExecuted"]);
			t.LastStatus = Row["LastStatus"].OnNull("Never Executed").ToString();
			if (!Convert.IsDBNull(Row["dtmLastStatus"])) t.dtmLastStatus = Convert.ToDateTime(Row["dtmLastStatus"]);
			t.CustomParameter = Row["RunNowParam"].OnNull("").ToString();

			t.FromDataRow(Context, Row);
			return t;
		}

		/// <summary>
		/// Builds fresh instances on every call; a widget type missing from this list cannot be
		/// loaded from a file.
		/// </summary>
		internal static List<IActionTask> ListTaskTypes()
		{
			List<IActionTask> rv = new List<IActionTask>();
			rv.Add(new TaskWidgets.CompressToZip());
			rv.Add(new TaskWidgets.DeleteFiles());
			rv.Add(new TaskWidgets.DownloadFile());
			rv.Add(new TaskWidgets.ExecuteFile());
			rv.Add(new TaskWidgets.ExecuteSql());
			rv.Add(new TaskWidgets.ExtractZip());
			rv.Add(new TaskWidgets.FtpUpload());
			rv.Add(new TaskWidgets.SqlBackup());
            return rv;
		}
	}
}
