/*
 * Wraps the SQL script widget as a schedulable task. It forwards progress to the owning TaskList
 * while Execute(args) runs, and stores the connection, script type and script text in Param1 to
 * Param3.
 */
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using System;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    [Serializable()]
    public class ExecuteSql : ActionWidgets.ExecuteSql, IActionTask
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
            DataConnection = Row["Param1"].ToString();
            // Written as Int16 and read back with dbx.ToInt16 before the cast to the enum.
            SqlType = (TypeEnum)dbx.ToInt16(Row["Param2"]);
            Script = Row["Param3"].ToString();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param1"] = DataConnection;
            Row["Param2"] = (Int16)SqlType;
            Row["Param3"] = Script;
        }
    }
}
