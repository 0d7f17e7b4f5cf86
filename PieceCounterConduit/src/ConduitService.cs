using System.ServiceProcess;

namespace PieceCounterConduit
{
    /// <summary>
    /// The conduit's Windows service: listens for piece counters while it runs.
    /// </summary>
    public class ConduitService : ServiceBase
    {
        public ConduitService()
        {
            ServiceName = "PieceCounterConduit";
        }

        protected override void OnStart(string[] args)
        {
            ConduitUDPListener.StartListening();
            ConduitTCPListener.StartListening();
        }

        protected override void OnStop()
        {
            ConduitUDPListener.StopListening();
            ConduitTCPListener.StopListening();
        }
    }
}
