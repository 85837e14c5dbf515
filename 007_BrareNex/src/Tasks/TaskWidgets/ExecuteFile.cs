/*
 * Wraps the program-execution widget as a schedulable task. It forwards progress to the owning
 * TaskList while Execute(args) runs, and keeps its type, file, parameters, scheduling flag and
 * working folder in Param2 to Param6.
 */
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using System;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    [Serializable()]
    public class ExecuteFile : ActionWidgets.ExecuteFile, IActionTask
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


        public void FromDataRow(AgentContext Context, DataRow Row)
        {
            // The enum is written as an int and read back through dbx.ToInt16, so its values must
            // fit in 16 bits.
            ExeType = (ExecutableTypeEnum)dbx.ToInt16(Row["Param2"]);
            FileName = Row["Param3"].ToString();
            Parameters = Row["Param4"].ToString();
            CanBeScheduled = Row["Param5"].ToBool();
            WorkingFolder = Row["Param6"].ToString();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param2"] = (int)ExeType;
            Row["Param3"] = FileName;
            Row["Param4"] = Parameters;
            Row["Param5"] = CanBeScheduled;
            Row["Param6"] = WorkingFolder;
        }
    }
}
