/*
 * Shows the agent's main window or, given exactly one command-line switch, installs, uninstalls,
 * starts or stops the Windows service and exits. Switches are trimmed and matched
 * case-insensitively, and any other argument count or unknown switch falls through to the window.
 * Install and uninstall act on PRAgentService.exe beside the running assembly, while start and
 * stop act on the service named PRServerAgent. A failing action is reported in an error box and
 * the window is not opened.
 */
using System;
using System.Windows.Forms;
using System.ServiceProcess;
using System.Configuration.Install;
using System.IO;
using System.Reflection;
using BrareNex.SharedControls;

namespace BrareNex.ServerAgent
{
    /// <summary>
    /// Service application main entry-point class.
    /// </summary>
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            // Assign global Application characteristics.
            Application.EnableVisualStyles();
            // This must run before any window is created, or WinForms throws an
            // InvalidOperationException.
            Application.SetCompatibleTextRenderingDefault(false);

            // Register the application licenses.
            Common.Licensing.Register();

            try
            {
                if (args != null && args.Length == 1)
                {
                    // For example, " /Install " becomes "/install".
                    string action = args[0].ToLower().Trim();
                    if (action == "/install")
                    {
                        ManagedInstallerClass.InstallHelper(new string[] {
                            Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "PRAgentService.exe")
                        });
                        return;
                    }
                    else if (action == "/uninstall")
                    {
                        // The "/u" switch makes the installer helper uninstall instead of install.
                        ManagedInstallerClass.InstallHelper(new string[] {
                            "/u",
                            Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "PRAgentService.exe")
                        });
                        return;
                    }
                    else if (action == "/start")
                    {
                        ServiceController ctrl = new ServiceController("PRServerAgent");
                        if (ctrl.Status != ServiceControllerStatus.Running)
                            ctrl.Start();
                        // Throws a timeout exception if the service is not running within three
                        // seconds, and the catch below reports it.
                        ctrl.WaitForStatus(ServiceControllerStatus.Running, new TimeSpan(0, 0, 3));
                        return;
                    }
                    else if (action == "/stop")
                    {
                        ServiceController ctrl = new ServiceController("PRServerAgent");
                        if (ctrl.Status != ServiceControllerStatus.Stopped)
                            ctrl.Stop();
                        ctrl.WaitForStatus(ServiceControllerStatus.Stopped, new TimeSpan(0, 0, 3));
                        return;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorBox.Show(ex, "Error Performing Action", null);
                return;
            }

            // Run the form.
            Application.Run(new MainForm());
        }
    }
}
