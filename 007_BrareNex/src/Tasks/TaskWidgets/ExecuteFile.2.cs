using BrareNex;
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Data;
using System.Net;

namespace BrareNex.Tasks.TaskWidgets
{
    /// <summary>
    /// An Action Widget that allows the execution of an external file.
    /// </summary>
    [Serializable]
    public class ExecuteFile : BrareNex.ActionWidgets.ExecuteFile, IActionTask
    {
        /// <summary>
        /// Held only during one Execute call so Progress and GetImpersonation can reach the task
        /// args.
        /// </summary>
        [NonSerialized]
        private TaskArgs CurrentArgs;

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

        protected override NetworkCredential GetImpersonation()
        {
            // Without args, or when impersonation is off, null is returned and the base class runs
            // under the current account.
            if (CurrentArgs?.Impersonate ?? false)
                return CurrentArgs.Impersonation;
                
            return null;
        }

        protected override bool Progress(int Percent, string Message, TaskStatusEnum Status = TaskStatusEnum.Executing)
        {
            var output = base.Progress(Percent, Message, Status);
            // Progress relies on CurrentArgs, so it must only be raised while Execute(TaskArgs) is
            // running.
            CurrentArgs.TaskList.TaskExecuting(this, new Result(this, Status, Percent, Message));

            return output;
        }

        #region Data Importing and Exporting
        public void FromDataRow(AgentContext Context, DataRow Row)
        {
            Filename = Row["Param1"].ToString();
            Parameter = Row["Param2"].ToString();
            WaitUntilComplete = Row["Param3"].ToBool();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param1"] = Filename;
            Row["Param2"] = Parameter;
            // Stored as 1 or 0 so FromDataRow can read it back with ToBool.
            Row["Param3"] = WaitUntilComplete.ToValue(1, 0);
        }
        #endregion
    }
}
