/*
 * Gives one executable two roles, chosen by how it was launched. From a console it handles
 * --install, --uninstall and --stop, and uses the service check to decide whether to act. When
 * Windows starts it as a service, it hands control to Service1.
 */
using System;
using System.ServiceProcess;
using System.Reflection;
using System.Configuration.Install;

namespace GarroVel
{
    static class Program
    {
        /// <summary>
        /// Scans every installed service for NorveLor and returns whether it exists. Only when stop
        /// is true is a running or starting instance stopped, with a wait of up to 30 seconds.
        /// </summary>
        private static bool StopService(bool stop)
        {
            bool isInstalled = false;
            ServiceController[] services = ServiceController.GetServices();
            for (int i = 0; i <= services.Length - 1; i++)
            {
                if (services[i].ServiceName == "NorveLor")
                {
                    isInstalled = true;
                    if (services[i].Status == ServiceControllerStatus.Running || services[i].Status == ServiceControllerStatus.StartPending)
                    {
                        if (stop)
                        {
                            services[i].Stop();
                            // Waiting lets uninstall go ahead only after the service has stopped.
                            // A timeout throws rather than returning.
                            services[i].WaitForStatus(ServiceControllerStatus.Stopped,TimeSpan.FromSeconds(30));
                        }

                    }
                }
            }
            return isInstalled;
        }
        static void Main(string[] args)
        {
            

            // UserInteractive is false when the service control manager launches the process, so
            // the else branch is the service path.
            if (Environment.UserInteractive)
            {
                // Arguments are joined without separators, so only a single exact flag matches.
                // Any other input does nothing.
                switch (string.Concat(args))
                {
                    case "--install":

                        // Passing false only checks for the service. If it is already installed,
                        // install is skipped so it is not registered twice.
                        if (true == StopService(false))
                        {
                            break;
                        }
                        ManagedInstallerClass.InstallHelper(new string[] { Assembly.GetExecutingAssembly().Location });
                        break;
                    case "--uninstall":

                        // Uninstall runs only if the service exists, after it has been stopped.
                        if (true == StopService(true))
                        {
                           
                            ManagedInstallerClass.InstallHelper(new string[] { "/u", Assembly.GetExecutingAssembly().Location });
                        }
                        break;
                    case "--stop":
                        StopService(true);
                        break;
                }
            }
            else
            {
                // Blocks and dispatches service start and stop calls to Service1.
                ServiceBase.Run(new Service1());
            }
        }
    }
}
