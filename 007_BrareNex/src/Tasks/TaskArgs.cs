/*
 * Carries one run's settings into a task's Execute(args); Impersonate is true only when a
 * credential with a non-empty user name is set.
 */
using BrareNex.Common.Extensions;
using System.Net;

namespace BrareNex.Tasks
{
	public class TaskArgs
	{
		public bool IsScheduled { get; set; } = true;
		public bool Impersonate { get => Impersonation != null && !Impersonation.UserName.IsEmpty(); }
		public string TargetFilename { get; set; } = "";
		public TaskList TaskList { get; set; } = new TaskList( null, "" );
		public AgentContext Context { get; set; } = new AgentContext();
		public NetworkCredential Impersonation { get; set; } = null;
	}
}
