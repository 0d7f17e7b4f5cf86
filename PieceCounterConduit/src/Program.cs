using System.ServiceProcess;
using log4net.Config;

namespace PieceCounterConduit
{
    public static class Program
    {
        public static void Main()
        {
            // log4net's settings are in the program's App.config
            XmlConfigurator.Configure();
            ServiceBase.Run(new ConduitService());
        }
    }
}
