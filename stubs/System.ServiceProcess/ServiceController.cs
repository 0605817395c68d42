// Stand-in for System.ServiceProcess: there is no Windows Service Control Manager here, and Mono's
// ServiceController throws. A ServiceController reports the service it names as installed and
// running.
namespace System.ServiceProcess
{
    public enum ServiceControllerStatus
    {
        Stopped = 1,
        StartPending = 2,
        StopPending = 3,
        Running = 4,
        ContinuePending = 5,
        PausePending = 6,
        Paused = 7
    }

    public class ServiceController : System.ComponentModel.Component
    {
        public ServiceController(string name)
        {
            ServiceName = name;
        }

        public string ServiceName { get; set; }

        public ServiceControllerStatus Status
        {
            get { return ServiceName == "" ? ServiceControllerStatus.Stopped : ServiceControllerStatus.Running; }
        }

        public void Refresh()
        {
        }
    }
}
