/*
 * Registers the executable as a Windows service at install time. The process installer runs it
 * under the LocalSystem account, and the service installer sets it to start automatically with the
 * system.
 */
using System.Configuration.Install;
using System.ServiceProcess;

namespace PRAgentService
{
  [System.ComponentModel.RunInstaller(true)]
  public partial class AgentInstaller : Installer
  {
    public AgentInstaller()
    {
      InitializeComponent();

      ServiceProcessInstaller serviceProcessInstaller = new ServiceProcessInstaller() { Account = ServiceAccount.LocalSystem };

      ServiceInstaller serviceInstaller = new ServiceInstaller() { StartType = ServiceStartMode.Automatic };
      // This name must match the ServiceName that AgentService sets in its InitializeComponent.
      serviceInstaller.ServiceName = "PRServerAgent";
      serviceInstaller.DisplayName = "BrareNex Server Agent";
      serviceInstaller.Description = "BrareNex Server Agent Service";
      // Add installers to collection.
      Installers.Add(serviceProcessInstaller);
      Installers.Add(serviceInstaller);
    }
  }
}
