// Stand-in for the Windows service control manager, reached through System.ServiceProcess.ServiceController
// (whose members throw NotImplementedException under Mono). The services and their states are the lines of
// services.txt in the stand-in host's folder (see HostFiles.cs); Stop and Start change them there.
using System;
using System.Collections.Generic;
using System.ServiceProcess;
using System.Threading;

namespace SetupHelper
{
    internal class ServiceController
    {
        private const string File = "services.txt";
        private readonly string machineName;

        public ServiceController(string name)
            : this(name, ".")
        {
        }

        public ServiceController(string name, string machineName)
        {
            ServiceName = name;
            this.machineName = machineName;
        }

        public string ServiceName { get; private set; }

        /// <summary>
        /// Status reads services.txt anew on every get, unlike .NET, which caches the status until
        /// Refresh is called.
        /// </summary>
        public ServiceControllerStatus Status
        {
            get
            {
                if (machineName != "." && string.Compare(machineName, System.Environment.MachineName, true) != 0)
                {
                    throw new InvalidOperationException(string.Format("Cannot open Service Control Manager on computer '{0}'.", machineName));
                }
                string state;
                if (!HostFiles.Read(File, "").TryGetValue(ServiceName, out state))
                {
                    throw new InvalidOperationException(string.Format("Service {0} was not found on computer '{1}'.", ServiceName, machineName));
                }
                return (ServiceControllerStatus)Enum.Parse(typeof(ServiceControllerStatus), state, true);
            }
        }

        public static ServiceController[] GetServices()
        {
            List<ServiceController> services = new List<ServiceController>();
            foreach (string name in HostFiles.Read(File, "").Keys)
            {
                services.Add(new ServiceController(name));
            }
            return services.ToArray();
        }

        public void Stop()
        {
            if (Status == ServiceControllerStatus.Stopped)
            {
                throw new InvalidOperationException(string.Format("Cannot stop {0} service on computer '{1}'.", ServiceName, machineName));
            }
            // The state goes straight to Stopped, with no StopPending step, which a real service
            // can report right after Stop.
            HostFiles.Write(File, "", ServiceName, ServiceControllerStatus.Stopped.ToString());
        }

        public void Start()
        {
            if (Status != ServiceControllerStatus.Stopped)
            {
                throw new InvalidOperationException(string.Format("Cannot start service {0} on computer '{1}': an instance of the service is already running.", ServiceName, machineName));
            }
            HostFiles.Write(File, "", ServiceName, ServiceControllerStatus.Running.ToString());
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus)
        {
            WaitForStatus(desiredStatus, TimeSpan.MaxValue);
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus, TimeSpan timeout)
        {
            DateTime start = DateTime.UtcNow;
            while (Status != desiredStatus)
            {
                if (DateTime.UtcNow - start > timeout)
                {
                    throw new System.ServiceProcess.TimeoutException("Time out has expired and the operation has not been completed.");
                }
                Thread.Sleep(250);
            }
        }
    }
}
