using System;
using System.IO;
using File = System.IO.File;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BrareNex.Libraries;
using BrareNex.SharedControls;

namespace BrareNex.ServerAgent.Tests
{
    /// <summary>
    /// A fresh agent: the config beside the program points at a new temporary work folder, and
    /// error boxes are written to a log instead of shown.
    /// </summary>
    public class Agent : IDisposable
    {
        public static readonly string ConfigFile = Path.Combine(Path.GetDirectoryName(typeof(AgentContext).Assembly.Location), "BrareNex.ServerAgent.config");
        public string Work = Path.Combine(Path.GetTempPath(), "agent-" + Guid.NewGuid().ToString("N"));
        public string ErrorLog;

        public Agent(bool UseWindowsService = false)
        {
            File.Delete(ConfigFile);
            Directory.CreateDirectory(Work);
            ErrorLog = Path.Combine(Work, "errors.log");
            AppCommon.ErrorLogging = new ErrorLogger(ErrorLog, true);
            var ctx = new AgentContext() { WorkFolder = Work, UseWindowsService = UseWindowsService };
            ctx.Log.LogFilename = Path.Combine(Work, "PRAgent.log");
            ctx.SaveConfig();
        }

        public string Errors => File.Exists(ErrorLog) ? File.ReadAllText(ErrorLog) : "";

        public void Dispose()
        {
            AppCommon.ErrorLogging = null;
            File.Delete(ConfigFile);
            try { Directory.Delete(Work, true); } catch (IOException) { }
        }

        public static T Get<T>(object Obj, string Field) =>
            (T)Obj.GetType().GetField(Field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(Obj);

        public static object Call(object Obj, string Method, params object[] Args) =>
            Obj.GetType().GetMethod(Method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Obj, Args);

        /// <summary>Answers the next modal dialog of type T (and title, if given) while Open shows it.</summary>
        public static void Answer<T>(Action Open, Action<T> Reply, string Title = null) where T : Form
        {
            var Timer = new System.Windows.Forms.Timer() { Interval = 50 };
            Timer.Tick += (s, e) =>
            {
                var Dlg = Application.OpenForms.OfType<T>().LastOrDefault(f => f.Visible && f.Modal && (Title == null || f.Text == Title));
                if (Dlg == null) return;
                Timer.Stop();
                Reply(Dlg);
            };
            Timer.Start();
            try { Open(); } finally { Timer.Dispose(); }
        }

        /// <summary>The input controls of one of the main window's plain dialogs, in row order.</summary>
        public static Control[] Inputs(Form Dlg) =>
            Dlg.Controls.OfType<TableLayoutPanel>().First().Controls.Cast<Control>().Where((c, i) => i % 2 == 1).ToArray();

        public static void Ok(Form Dlg) => Dlg.DialogResult = DialogResult.OK;

        public static void WaitFor(Func<bool> Done, int Seconds = 20)
        {
            var Until = DateTime.Now.AddSeconds(Seconds);
            // A poll that reads a file while the program is rewriting it counts as not done yet.
            Func<bool> Poll = () => { try { return Done(); } catch (Exception e) when (e is IOException || e is System.Xml.XmlException) { return false; } };
            while (!Poll() && DateTime.Now < Until) { Application.DoEvents(); Thread.Sleep(50); }
            Xunit.Assert.True(Poll(), "timed out");
        }
    }
}
