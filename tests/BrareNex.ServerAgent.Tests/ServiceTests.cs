/*
 * Runs the agent service in this process and checks that it executes a task list both when asked
 * to run now and when its schedule is due. Host exposes the protected OnStart and OnStop so the
 * test can start and stop the service as its host would. CleanList builds a one-step list that
 * deletes *.tmp under a folder named after the list and seeds one old.tmp there, so a finished run
 * shows as that file being gone.
 */
using System;
using System.IO;
using BrareNex.Tasks;
using BrareNex.Tasks.TaskWidgets;
using Xunit;

namespace BrareNex.ServerAgent.Tests
{
    public class ServiceTests
    {
        /// <summary>The service as its host starts and stops it.</summary>
        class Host : PRAgentService.AgentService
        {
            public void Start() => OnStart(new string[0]);
            public void Halt() => OnStop();
        }

        static TaskList CleanList(AgentContext Ctx, string Name, string Work)
        {
            var List = new TaskList(Ctx) { Name = Name };
            List.Tasks.Add(new DeleteFiles() { ID = 0, Name = "Temp files", Files = { Path.Combine(Work, Name, "*.tmp") } });
            Directory.CreateDirectory(Path.Combine(Work, Name));
            File.WriteAllText(Path.Combine(Work, Name, "old.tmp"), "x");
            return List;
        }

        [Fact]
        public void ServiceRunsAListAskedToRunNowAndOneThatIsDue()
        {
            using (var a = new Agent(UseWindowsService: true))
            {
                var Ctx = new AgentContext();
                var Now = CleanList(Ctx, "Now", a.Work);
                Ctx.SaveTasklist(Now);
                var Svc = new Host();
                Svc.Start();
                try
                {
                    // As the window's "run now" does: the saved file wakes the service's watcher.
                    new TaskList(Ctx, Path.Combine(a.Work, "Now.tl")).DemandExecute();
                    // Each poll reloads Now.tl, so the status is the one saved to the file.
                    Agent.WaitFor(() => new TaskList(Ctx, Path.Combine(a.Work, "Now.tl")).Status.StartsWith("Completed on"), 30);
                    Assert.False(File.Exists(Path.Combine(a.Work, "Now", "old.tmp")));

                    // The service turns its watcher back on just after the list's last save.
                    System.Threading.Thread.Sleep(1000);
                    var Due = CleanList(Ctx, "Due", a.Work);
                    Due.Schedule.Interval = IntervalEnum.Minutes_05;
                    // With a five-minute interval and a last run ten minutes ago, the list is
                    // already five minutes overdue when it is saved.
                    Due.Schedule.dtmLastExecuted = DateTime.Now.AddMinutes(-10);
                    Ctx.SaveTasklist(Due);
                    // The list is saved with no run asked for, so only the schedule can make it
                    // complete.
                    Agent.WaitFor(() => new TaskList(Ctx, Path.Combine(a.Work, "Due.tl")).Status.StartsWith("Completed on"), 40);
                    Assert.False(File.Exists(Path.Combine(a.Work, "Due", "old.tmp")));
                    Assert.Contains("TaskList Completed", File.ReadAllText(Path.Combine(a.Work, "PRAgent.log")));
                }
                finally
                {
                    // Stopping in finally halts the service even when an assertion fails.
                    Svc.Halt();
                }
            }
        }
    }
}
