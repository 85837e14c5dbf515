/*
 * Starts an external program with tag-filled arguments, optionally under impersonated credentials,
 * and optionally waits for it to exit within Timeout seconds. Progress is reported from
 * ExecuteTask itself. A wait that runs out kills the program and becomes a Failed_Timeout result.
 */
using System;
using System.Diagnostics;
using System.IO;
using static BrareNex.Common.Extensions.StringExt;

namespace BrareNex.ActionWidgets
{
    [Serializable]
    public class ExecuteFile : ActionWidget
    {
        public string Filename { get; set; } = "";
        public string Parameter { get; set; } = "";
        public bool WaitUntilComplete { get; set; } = false;

        /// <summary>
        /// Filename is checked here, and later started, exactly as stored, without tag expansion.
        /// </summary>
        public override bool IsValid() { return !Filename.IsEmpty() && System.IO.File.Exists(Filename); }

        protected override bool ProgressHandled { get => true; }

        protected override Result ExecuteTask()
        {
            try
            {
                Progress(1, "Starting Program...", TaskStatusEnum.Starting);

                // When GetImpersonation gives credentials, the program starts under that user,
                // password and domain.
                var Imp = GetImpersonation();
                Process proc = null;

                string strParameter = ProcessTags(Parameter);

                if(Imp == null)
                    proc = System.Diagnostics.Process.Start(Filename, strParameter);
                else
                    proc = System.Diagnostics.Process.Start(Filename, strParameter, Imp.UserName, Imp.SecurePassword, Imp.Domain);

                if (WaitUntilComplete)
                {
                    Progress(10, "Waiting to Finish", TaskStatusEnum.Executing);
                    // Timeout is in seconds, e.g. 30 waits 30000 ms; 0 or less waits with no
                    // limit.
                    if(Timeout > 0)
                    {
                        proc.WaitForExit(Timeout * 1000);
                    }
                    else
                    {
                        proc.WaitForExit();
                    }


                    // HasExited false here means the timed wait ran out, so the program is killed
                    // and the TimeoutException is turned into Failed_Timeout below.
                    if (proc.HasExited) { Progress(100, "Program finished with ExitCode: " + proc.ExitCode, TaskStatusEnum.Success); }
                    else
                    {
                        proc.Kill();
                        throw new TimeoutException();
                    }
                }
                else { Progress(100, "Moving on.  Program will continue to run in background.", TaskStatusEnum.Executing); } //Don't wait for it to finish

                //Since we didn't fail, we were successful
                return new Result(this, TaskStatusEnum.Success, 100);
            }
            catch(TimeoutException ex)
            {
                Progress(100, ex.Message, TaskStatusEnum.Failed_Timeout);
                return new Result(this, TaskStatusEnum.Failed_Timeout, 100, ex.Message);
            }
            catch (Exception ex)
            {
                // Any other failure uses the exception constructor, so the message gets the
                // "Error:  " prefix.
                Progress(100, ex.Message, TaskStatusEnum.Failed_Error);
                return new Result(this, ex, 100);
            }
        }       
    }
}
