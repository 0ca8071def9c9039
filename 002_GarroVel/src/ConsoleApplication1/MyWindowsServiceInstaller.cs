/*
 * Registers the service under the name NorveLor for install time: a process installer sets it to
 * run as LocalSystem, a service installer sets automatic delayed start, and once installation
 * finishes the service is started.
 */
using System.Configuration.Install;

using System.ComponentModel;

using System.ServiceProcess;


namespace ConsoleApplication1
{
    /// <summary>
    /// The attribute lets the install tool find and run this installer.
    /// </summary>
    [RunInstaller(true)]
    public class MyWindowsServiceInstaller : Installer
    {
        public MyWindowsServiceInstaller()
        {
            ServiceProcessInstaller process = new ServiceProcessInstaller();
            ServiceInstaller service = new ServiceInstaller();

            // LocalSystem runs the service with full local machine rights, with no user account or
            // password needed.
            process.Account = ServiceAccount.LocalSystem;

            service.DisplayName = "NorveLor";
            service.StartType = ServiceStartMode.Automatic;
            service.ServiceName = "NorveLor";
            Installers.Add(process);
            Installers.Add(service);
            service.DelayedAutoStart = true;
            service.AfterInstall += new InstallEventHandler(ServiceInstaller_AfterInstall);
        }
        /// <summary>
        /// Runs after the service is registered, so the installed service is started at once
        /// instead of waiting for the next boot.
        /// </summary>
        void ServiceInstaller_AfterInstall(object sender, InstallEventArgs e)
        {
            using (ServiceController sc = new ServiceController("NorveLor"))
            {
                sc.Start();
            }
        }
    }
}
