using System.Data;
using BrareNex.ActionWidgets;
using BrareNex.Libraries;

namespace BrareNex.Tasks
{
    /// <summary>
    /// A step as a task list holds it: run with the list's arguments, stored in a row of the .tl file.
    /// </summary>
    public interface IActionTask : IActionWidget, IIndexableObject<string>
    {
        Result Execute(TaskArgs args);
        void FromDataRow(AgentContext Context, DataRow Row);
        void ToDataRow(AgentContext Context, DataRow Row);
    }
}
