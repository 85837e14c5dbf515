/*
 * Adapts the SQL backup action widget to the task system, with a named connection and a separate
 * backup target for manual runs. Execute(args) resolves the named connection from the context and
 * picks the target file, and its finally block restores the configured target afterwards. Progress
 * forwards updates to the task list. FromDataRow and ToDataRow use the same Param1/Param2
 * connection scheme as the SQL task widget, plus the target names, method and compression flag.
 */
using BrareNex;
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    /// <summary>
    /// Task Widget capable of backing up a database into .bak files
    /// </summary>
    [Serializable]
    public class SqlBackup : BrareNex.ActionWidgets.SqlBackup, IActionTask
    {
        /// <summary>
        /// Set only while Execute runs and not serialized; Progress dereferences it.
        /// </summary>
        [NonSerialized]
        private TaskArgs CurrentArgs = null;
        public string ConnectionName { get; set; } = "";
        public string DatabaseName { get; set; } = "";
        /// <summary>
        /// QuickBackupFilename is consulted only on unscheduled runs.
        /// </summary>
        public string QuickBackupFilename { get; set; } = "";

        /// <summary>
        /// Method used to execute the Widget with the given TaskArgs, which
		/// include anything that the widget needs to execute.
		/// </summary>
        /// <param name="args">The args provided by the IActionTask</param>
        /// <returns>A result that indicates whether the execution was successful or not.</returns>
        public Result Execute(TaskArgs args)
        {
            // Kept so the per-run target choice never changes the saved job.
            string JobTargetFilename = TargetFilename;
            try
            {
                this.CurrentArgs = args;

                if (!ConnectionName.IsEmpty() && !DatabaseName.IsEmpty())
                    Connection = args.Context.DataConnections.Get(ConnectionName, DatabaseName);

                if (!args.IsScheduled)
                    TargetFilename = args.TargetFilename.OnEmpty(QuickBackupFilename.OnEmpty(TargetFilename));
                
                return Execute();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                TargetFilename = JobTargetFilename;
                this.CurrentArgs = null;
            }
        }

        protected override bool Progress(int Percent, string Message, TaskStatusEnum Status = TaskStatusEnum.Executing)
        {
            var output = base.Progress(Percent, Message, Status);
            CurrentArgs.TaskList.TaskExecuting(this, new Result(this, Status, Percent, Message));

            return output;
        }

        #region Data Importing and Exporting
        public void FromDataRow(AgentContext Context, DataRow Row)
        {
            // A "Name:" prefix marks a named connection; any other value is an inline connection
            // string read back with FromTripleDes and the context key.
            if (!Row["Param1"].ToString().StartsWith("Name:"))
            {
                Connection = dbConnectionBase.NewFromOneString(Row["Param1"].ToString().FromTripleDes(Context.GetKey(), ""), "\r\n");
            } else
            {
                Connection = new dbConnectionBase();
                ConnectionName = Row["Param1"].ToString().Replace("Name:", "");
            }

            DatabaseName = Row["Param2"].OnNull("").ToString();
            TargetFilename = Row["Param3"].ToString();
            QuickBackupFilename = Row["Param4"].OnNull("").ToString();
            Method = (MethodEnum)Row["Param5"].ToInt();
            // OnNull(0) lets rows without a compression value load as false.
            Compress = Row["Param6"].OnNull(0).ToBool();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            // The named form is written only when both names are set; otherwise the inline
            // connection is stored and Param2 is cleared.
            if (!ConnectionName.IsEmpty() && !DatabaseName.IsEmpty())
            {
                Row["Param1"] = "Name:" + ConnectionName;
                Row["Param2"] = DatabaseName;
            } else
            {
                Row["Param1"] = Connection.ToOneString("\r\n").ToTripleDes(Context.GetKey());
                Row["Param2"] = "";
            }
            
            Row["Param3"] = TargetFilename;
            Row["Param4"] = QuickBackupFilename;
            Row["Param5"] = (int)Method;
            Row["Param6"] = Compress ? 1 : 0;
        }
        #endregion
    }
}
