/*
 * Carries the outcome of one widget run: status, percent, message and any exception. Progress
 * hands a Result to TaskProgress listeners and reads Cancel back afterwards.
 */
using System;

namespace BrareNex.ActionWidgets
{
    [Serializable]
    public class Result
    {
        public ActionWidget Task { get; set; } = null;
        public TaskStatusEnum Status { get; set; } = TaskStatusEnum.Not_Running;
        public int Progress { get; set; } = 0;
        public string Message { get; set; } = "";
        public Exception Exception { get; set; } = null;

        public bool Cancel { get; set; } = false;

        public Result(ActionWidget CurrentTask, TaskStatusEnum status, int Progress = 0, string Message = "")
        {
            Task = CurrentTask;
            this.Status = status;
            this.Message = Message;
            this.Progress = Progress;
        }

        /// <summary>
        /// Always marks the result Failed_Error and prefixes the exception's message with "Error:
        /// ".
        /// </summary>
        public Result(ActionWidget CurrentTask, Exception ex, int Progress = 0)
        {
            Task = CurrentTask;
            Exception = ex;
            this.Progress = Progress;

            Message = "Error:  " + ex.Message;
            Status = TaskStatusEnum.Failed_Error;
        }
    }
}
