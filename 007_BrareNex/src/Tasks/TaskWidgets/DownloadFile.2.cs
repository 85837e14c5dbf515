/*
 * Adapts the download action widget to the task system. Execute(args) stores the task arguments
 * for the current run and, on a manual run, swaps in a target file from the arguments. The finally
 * block restores that setting afterwards. Progress forwards each update to the task list, and
 * FromDataRow/ToDataRow map the settings to generic Param columns, running the credentials through
 * the key from the agent context.
 */
using BrareNex;
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using System;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    [Serializable]
    public class DownloadFile : BrareNex.ActionWidgets.DownloadFile, IActionTask
    {
        /// <summary>
        /// Held only for the duration of Execute and excluded from serialization; Progress relies
        /// on it being set.
        /// </summary>
        [NonSerialized]
        private TaskArgs CurrentArgs = null;

        /// <summary>
        /// Method used to execute the Widget with the given TaskArgs, which
		/// include anything that the widget needs to execute.
		/// </summary>
        /// <param name="args">The args provided by the IActionTask</param>
        /// <returns>A result that indicates whether the execution was successful or not.</returns>
        public Result Execute(TaskArgs args)
        {
            // The configured target is saved so that a per-run override cannot leak into the
            // stored job.
            string JobTargetFilename = TargetFilename;
            try
            {
                this.CurrentArgs = args;
                // Only unscheduled runs that supply a filename override the target; scheduled runs
                // always use the configured one.
                if (!args.IsScheduled && !args.TargetFilename.IsEmpty())
                    TargetFilename = args.TargetFilename;
                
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
            // Mirrors every progress update to the task list as a Result carrying the same status,
            // percent and message.
            CurrentArgs.TaskList.TaskExecuting(this, new Result(this, Status, Percent, Message));

            return output;
        }

        #region Data Importing and Exporting
        public void FromDataRow(AgentContext Context, DataRow Row)
        {
            Source = (SourceEnum)Row["Param1"].ToInt();
            Url = Row["Param2"].ToString();
            Username = Row["Param3"].ToString().FromTripleDes(Context.GetKey());
            Password = Row["Param4"].ToString().FromTripleDes(Context.GetKey());
            FtpFilename = Row["Param5"].ToString();
            TargetFilename = Row["Param6"].ToString();
            // OnNull(0) lets rows without an SSL value load as false.
            EnableSsl = Row["Param7"].OnNull(0).ToBool();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param1"] = (int)Source;
            Row["Param2"] = Url;
            Row["Param3"] = Username.ToTripleDes(Context.GetKey());
            Row["Param4"] = Password.ToTripleDes(Context.GetKey());
            Row["Param5"] = FtpFilename;
            Row["Param6"] = TargetFilename;
            // Booleans are stored as 1/0 to match how FromDataRow reads them.
            Row["Param7"] = EnableSsl ? 1 : 0;
        }
        #endregion
    }
}
