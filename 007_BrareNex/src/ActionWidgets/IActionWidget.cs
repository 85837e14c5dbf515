using System;

namespace BrareNex.ActionWidgets
{
    /// <summary>
    /// The public surface of a step, as task lists and editors see it.
    /// </summary>
    public interface IActionWidget
    {
        string TypeName { get; }
        int ID { get; set; }
        string Name { get; set; }
        bool ContinueOnFail { get; set; }
        int Timeout { get; set; }
        bool RunNow { get; set; }
        string CustomParameter { get; set; }
        bool IsRunning { get; set; }
        DateTime? dtmLastExecuted { get; set; }
        DateTime? dtmLastStatus { get; set; }
        string LastStatus { get; set; }

        event TaskProgressDelegate TaskProgress;

        string StatusText();
        string LogDataItem();
        bool IsValid();
        Result Execute();
    }
}
