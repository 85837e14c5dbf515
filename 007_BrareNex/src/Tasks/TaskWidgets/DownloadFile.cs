/*
 * Wraps the download widget as a schedulable task. It forwards progress to the owning TaskList
 * while Execute(args) runs, and stores its source file, connection key and shortcut flag in
 * Param2, Param3 and Param5.
 */
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using System;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    [Serializable()]
    public class DownloadFile : ActionWidgets.DownloadFile, IActionTask
    {
        [NonSerialized]
        private TaskArgs CurrentArgs = null;

        public Result Execute(TaskArgs args)
        {
            try
            {
                CurrentArgs = args;
                return Execute();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                CurrentArgs = null;
            }
        }

        /// <summary>
        /// Valid only while Execute(args) runs, because CurrentArgs is set there and cleared in
        /// finally.
        /// </summary>
        protected override bool Progress(int Percent, string Message, TaskStatusEnum Status = TaskStatusEnum.Executing)
        {
            bool rv = base.Progress(Percent, Message, Status);
            CurrentArgs.TaskList.TaskExecuting(this, new Result(this, Status, Percent, Message));
            return rv;
        }


        /// <summary>
        /// Param1 and Param4 are not used; the slots here must match those in ToDataRow.
        /// </summary>
        public void FromDataRow(AgentContext Context, DataRow Row)
        {
            SourceFile = Row["Param2"].ToString();
            ConnectionKey = Row["Param3"].ToString();
            CreateShortcut = Row["Param5"].ToBool();
		}

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param2"] = SourceFile;
            Row["Param3"] = ConnectionKey;
            Row["Param5"] = CreateShortcut;
		}
    }
}
