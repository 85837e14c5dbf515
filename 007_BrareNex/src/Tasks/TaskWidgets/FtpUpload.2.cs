using BrareNex;
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    /// <summary>
    /// Task Widget used to upload one or more files to an ftp server.
    /// </summary>
    [Serializable]
    public class FtpUpload : BrareNex.ActionWidgets.FtpUpload, IActionTask
    {
        /// <summary>
        /// Only set during one Execute call, so Progress can report to the task list.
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
            try
            {
                this.CurrentArgs = args;
                return Execute();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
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
            Files.Clear();
            // Files are stored as a single CRLF-joined string; empty entries are dropped when read
            // back.
            Files.AddRange(Row["Param1"].ToString().Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries));
            Url = Row["Param2"].ToString();
            Username = Row["Param3"].ToString().FromTripleDes(Context.GetKey());
            Password = Row["Param4"].ToString().FromTripleDes(Context.GetKey());
            TargetFilename = Row["Param5"].OnNull("").ToString();
            SearchSubFolders = Row["Param6"].ToBool();
            IgnoreErrors = Row["Param7"].ToBool();
            PassiveMode = Row["Param8"].ToBool();
            // A null in Param9 reads as false, so older rows load without SSL.
            EnableSsl = Row["Param9"].OnNull(false).ToBool();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param1"] = Files.ToString("\r\n");
            Row["Param2"] = Url;
            Row["Param3"] = Username.ToTripleDes(Context.GetKey());
            Row["Param4"] = Password.ToTripleDes(Context.GetKey());
            Row["Param5"] = TargetFilename;
            Row["Param6"] = SearchSubFolders ? 1 : 0;
            Row["Param7"] = IgnoreErrors ? 1 : 0;
            Row["Param8"] = PassiveMode ? 1 : 0;
            Row["Param9"] = EnableSsl ? 1 : 0;
        }
        #endregion
    }
}
