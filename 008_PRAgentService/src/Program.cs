using System.ServiceProcess;

namespace PRAgentService
{
  static class Program
  {
    /// <summary>
    /// The main entry point for the application.
    /// </summary>
    static void Main()
    {
      ServiceBase[] ServicesToRun;
      ServicesToRun = new ServiceBase[]
      {
                new AgentService()
      };
      // Run blocks, handing control to the service control manager until the service stops.
      ServiceBase.Run(ServicesToRun);
    }
  }
}
