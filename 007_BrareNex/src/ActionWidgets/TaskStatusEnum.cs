using System;

namespace BrareNex.ActionWidgets
{
    /// <summary>
    /// State of a step. The order counts: the states between Not_Running and Success are running,
    /// and every state from Error on is a failure.
    /// </summary>
    public enum TaskStatusEnum : byte
    {
        Not_Running = 0,
        Starting = 1,
        Executing = 2,
        Success = 3,
        Error = 4,
        Failed_Error = 5,
        Failed_Timeout = 6
    }

    /// <summary>
    /// Raised by a step on each progress report; a subscriber may set Cancel on the Result.
    /// </summary>
    public delegate void TaskProgressDelegate(ActionWidget Sender, Result Result);
}
