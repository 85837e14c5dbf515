/*
 * Runs as a Windows service that loads task lists from a work folder into an AgentContext and
 * executes the ones that are due. OnStart loads the folder once, then starts a 30-second timer and
 * a watcher on the folder. A watcher event reloads the folder and then checks tasks, while a timer
 * tick only checks. Both sources are paused while due tasks run, and OnStop asks a running
 * execution to cancel before disposing them.
 */
using BrareNex.ServerAgent;
using System;
using System.ServiceProcess;
using System.Timers;
using System.IO;

namespace PRAgentService
{
    public partial class AgentService : ServiceBase
    {
        AgentContext Context = null;
        System.Timers.Timer TimeChecker = null;
        FileSystemWatcher FileChecker = null;
        public AgentService()
        {
            InitializeComponent();
        }

        protected override void OnStart(string[] args)
        {
            Context = new AgentContext();
            TimeChecker = new System.Timers.Timer();
            TimeChecker.AutoReset = true;
            // The timer and watcher stay off until the first load below finishes, so no event
            // fires against a half-populated context.
            TimeChecker.Enabled = false;
            TimeChecker.Interval = 30000;
            TimeChecker.Elapsed += TimeChecker_Tick;

            FileChecker = new FileSystemWatcher(Context.WorkFolder, "*.*");
            FileChecker.IncludeSubdirectories = false;
            FileChecker.NotifyFilter = NotifyFilters.LastWrite | NotifyFilters.FileName;
            FileChecker.Changed += FileChecker_Changed;
            FileChecker.Created += FileChecker_Changed;
            FileChecker.Deleted += FileChecker_Changed;
            FileChecker.EnableRaisingEvents = false;
            ProcessWorkFolder();
            TimeChecker.Start();
            FileChecker.EnableRaisingEvents = true;
        }

        protected override void OnStop()
        {
            // A running execution is asked to stop through Cancel, then polled every 100 ms for at
            // most 100 polls, about 10 seconds, before the timer and watcher are disposed either
            // way.
            if (Context != null && Context.BusyExecuting)
            {
                Context.Cancel = true;
                int waits = 0;
                while (Context.BusyExecuting && waits < 100)
                {
                    System.Threading.Thread.Sleep(100);
                    waits++;
                }
            }
            if (TimeChecker != null)
            {
                TimeChecker.Stop();
                TimeChecker.Dispose();
                TimeChecker = null;
            }
            if (FileChecker != null)
            {
                FileChecker.EnableRaisingEvents = false;
                FileChecker.Dispose();
                FileChecker = null;
            }
            Context = null;
        }
        // The timer and the watcher raise their events on pool threads: one at a time, so a load
        // of the work folder cannot overlap a run that is writing its task list.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        private void TimeChecker_Tick(object sender, EventArgs e)
        {
            CheckTasks();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        private void FileChecker_Changed(object sender, FileSystemEventArgs e)
        {
            ProcessWorkFolder(true);
        }

        private void swWorkFolder_Changed(object sender, FileSystemEventArgs e)
        {
            ProcessWorkFolder(true);
        }

        private void tmrWatcher_Tick(object sender, EventArgs e)
        {
            CheckTasks();
        }
        private void ProcessWorkFolder(bool CheckDueTasks = false)
        {
            try
            {
                // The context is recreated when missing; any exception from loading or checking is
                // discarded, so the service keeps running and the next timer tick or watcher event
                // tries again.
                if (Context == null)
                {
                    Context = new AgentContext();
                }
                Context.Populate();
                if (CheckDueTasks)
                {
                    CheckTasks();
                }
            }
            catch (Exception)
            {
            }
        }

        private void CheckTasks()
        {
            try
            {

                // A missing or empty context triggers a reload first, so a tick can pick up task
                // lists that an earlier failed load missed.
                if (Context == null || Context.Tasklists.Count == 0)
                {
                    ProcessWorkFolder();
                }

                // When nothing is due this returns early, but the finally block still runs and
                // re-enables the watcher.
                if (!Context.CheckTasks())
                {
                    return;
                }
                // Both event sources are paused for the length of the run so neither handler
                // queues another load or check while tasks execute.
                FileChecker.EnableRaisingEvents = false;
                TimeChecker.Stop();
                ExecuteTasksDelegate del = new ExecuteTasksDelegate(Context.ExecuteDueTasks);
                // ExecuteDueTasks runs on a pool thread while this thread polls every 100 ms;
                // EndInvoke rethrows any exception from the run into the catch below.
                IAsyncResult myAsyncResult = del.BeginInvoke(null, null);
                while (!myAsyncResult.IsCompleted)
                {
                    System.Threading.Thread.Sleep(100);
                }
                del.EndInvoke(myAsyncResult);
            }
            catch (Exception)
            {
            }
            finally
            {
                FileChecker.EnableRaisingEvents = true;
                // Start is skipped when the timer is still running, which is the case after the
                // early return above.
                if (!TimeChecker.Enabled)
                {
                    TimeChecker.Start();
                }
            }
        }
        private delegate void ExecuteTasksDelegate();
    }
}
