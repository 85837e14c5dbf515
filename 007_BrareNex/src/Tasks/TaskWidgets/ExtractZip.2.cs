using BrareNex;
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    /// <summary>
    /// Task Widget used to dynamically extract single files from a provided zip archive.
    /// </summary>
    [Serializable]
    public class ExtractZip : BrareNex.ActionWidgets.ExtractZip, IActionTask
    {
        /// <summary>
        /// Only set during one Execute call; it is not part of the saved job.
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
            string JobTargetFilename = TargetFilename;
            try
            {
                this.CurrentArgs = args;
                // A manual run with its own target file overrides the saved one for that run only.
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
                // Puts the saved target back so the override never reaches ToDataRow or a later
                // run.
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
            ZipFilename = Row["Param1"].ToString();
            // The zip password is stored encrypted with the context key.
            Password = Row["Param2"].ToString().FromTripleDes(Context.GetKey());
            FileToExtract = Row["Param3"].ToString();
            TargetFilename = Row["Param4"].ToString();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param1"] = ZipFilename;
            Row["Param2"] = Password.ToTripleDes(Context.GetKey());
            Row["Param3"] = FileToExtract;
            Row["Param4"] = TargetFilename;
        }
        #endregion
    }
}
