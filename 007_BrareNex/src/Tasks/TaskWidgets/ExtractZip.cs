/*
 * Wraps the zip extraction widget as a schedulable task. It forwards progress to the owning
 * TaskList while Execute(args) runs, and stores the source archive, target and password, with the
 * password encoded under the context's key.
 */
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using System;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    [Serializable()]
    public class ExtractZip : ActionWidgets.ExtractZip, IActionTask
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
            SourceZipFile = Row["Param1"].ToString();
            TargetFilename = Row["Param3"].ToString();
            // Uses the same key and overload as ToDataRow, without the extra argument that
            // CompressToZip passes, so keep the two calls in this class paired.
            Password = Row["Param2"].ToString().FromTripleDes(Context.GetKey(), "!ERROR!");
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param1"] = SourceZipFile;
            Row["Param3"] = TargetFilename;
            Row["Param2"] = Password.ToTripleDes(Context.GetKey());
        }
    }
}
