/*
 * Wraps the zip compression widget as a schedulable task. Execute(args) keeps the arguments for
 * one run only, so each Progress call can be forwarded to the owning TaskList, which logs it and
 * saves the file. FromDataRow and ToDataRow map the settings onto the Param columns, with the
 * password encoded under the context's key.
 */
using BrareNex.ActionWidgets;
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;
using System.Data;

namespace BrareNex.Tasks.TaskWidgets
{
    [Serializable()]
    public class CompressToZip : ActionWidgets.CompressToZip, IActionTask
    {
        [NonSerialized]
        private TaskArgs CurrentArgs = null;

        public Result Execute(TaskArgs args)
        {
            // Kept so that an on-demand target from ExecuteTask applies to this run only; finally
            // restores it.
            string TmpTarget = TargetFilename;
            try
            {
                CurrentArgs = args;
                if (!args.IsScheduled && !args.TargetFilename.IsEmpty())
                {
                    TargetFilename = args.TargetFilename;
                }
                return Execute();
            }
            catch (Exception ex)
            {
                throw ex;
            } finally
            {
                TargetFilename = TmpTarget;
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
            Files.Clear();
            // Files are stored one per line, and empty lines are dropped.
            Files.AddRange(Row["Param1"].ToString().Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries));
            // Uses the same key and extra argument as ToDataRow. Keep the two paired; the key
            // comes from GetKey and therefore depends on SaveKey.
            Password = Row["Param2"].ToString().FromTripleDes(Context.GetKey(), "!ERROR!", "IV_SALT!");
            TargetFilename = Row["Param3"].ToString();
            OverwriteZip = dbx.ToBool(Row["Param4"]);
            Comments = Row["Param5"].ToString();
        }

        public void ToDataRow(AgentContext Context, DataRow Row)
        {
            Row["Param1"] = Files.ToString("\r\n");
            Row["Param2"] = Password.ToTripleDes(Context.GetKey(), "IV_SALT!");
            Row["Param3"] = TargetFilename;
            Row["Param4"] = OverwriteZip;
            Row["Param5"] = Comments;
        }
    }
}
