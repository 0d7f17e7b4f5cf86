using System;
using System.Linq;
using System.Net.Sockets;
using System.Net;

using log4net;
using System.Reflection;

namespace PieceCounterConduit
{
    public class ConduitUDPListener
    {
        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        private static UdpClient listener;
        private static UdpClient broadcaster;
        private const short listeningPort = 1209;
        private const short responsePort = 2401;
        private static IPEndPoint listeningEndPoint;
        private static IPEndPoint broadcastEndPoint;

        private const byte discoverFlag = 0x33;
        private const byte advertiseFlag = 0x55;

        private static AppConfig appConfig;

        public static void StartListening()
        {
            log.Info("Starting UDP Listener");

            //Get App Config
            PieceCounterConduitDataContext dc = new PieceCounterConduitDataContext();
            appConfig = dc.GetAppConfig();
            dc.Dispose();

            if (listener == null)
            {
                listeningEndPoint = new IPEndPoint(IPAddress.Any, listeningPort);
                listener = new UdpClient(listeningEndPoint);
                AcceptPacket();
            }
            else//Thread already active
            { 
                log.Error("UDPListener already active");
            }

            log.Info("Starting UDP Broadcaster");
            if (broadcaster == null)
            {
                broadcastEndPoint = new IPEndPoint(IPAddress.Broadcast, responsePort);

                //This needed to be the IP Bound to the port, otherwise all network traffic on this port is unusable.
                broadcaster = new UdpClient(new IPEndPoint(appConfig.FullServerIP, responsePort));
            }
            else
            {
                log.Error("UDPBroadcaster already active");
            }

            //Send out a broadcast message to let piececounters know this device is alive
            BroadcastConduitAddress();
        }

        public static void StopListening()
        {
            log.Info("Stopping UDP Listener");

            if (listener != null)
            {
                listener.Close();
                listener = null;
                
            }
            else//Thread not active
            {
                log.Error("UDPListener not active");
            }

            log.Info("Stopping UDP Broadcaster");
            if (broadcaster != null)
            {
                broadcaster.Close();
                broadcaster = null;
            }
            else//Thread not active
            {
                log.Error("UDPBroadcaster not active");
            }
        }

        private static void AcceptPacket()
        {
            log.Info("Waiting for UDP connection");
            listener.BeginReceive(new AsyncCallback(AcceptPacketCallback), listener);

        }

        private static void AcceptPacketCallback(IAsyncResult ar)
        {
            log.Info("Received UDP connection");
                        
            try
            {
                if (listener != null)
                {
                    byte[] receiveBytes = listener.EndReceive(ar, ref listeningEndPoint);
                    if (receiveBytes.Length > 1 && receiveBytes[0] == discoverFlag)
                    {
                        BroadcastConduitAddress(receiveBytes[1]);
                    }

                    // Keep listening...
                    AcceptPacket();
                }
            }
            catch (ObjectDisposedException e)
            {
                // This can happen when closing the socket
                log.Info("UDP Listener Stopped: " + e.Message);
            }
            catch (Exception e)
            {
                log.Error("Error in UDPAcceptPacketCallback", e);
            }            
        }

        private static void BroadcastConduitAddress()
        {
            BroadcastConduitAddress(1);
        }

        
        private static void BroadcastConduitAddress(int Version)
        {
            log.Info("Broadcasting Conduit IP Address " + appConfig.FullServerIP.ToString());
            //At this point, only packet version 1 is supported. When additional versions are supported, they will default here.
            //This is for debuggability that the Client is receiving Parameters v1.

            try
            {

                //Get the current date.  The Piececounter uses this to synchronize it's date.
                DateTime dt = DateTime.Now;
                
                byte[] packet = new byte[13];

                //Set the Advertise Flag
                packet[0] = advertiseFlag;

                //Set the Version (1)
                packet[1] = 0x01;

                //Set the IPAddress
                packet[2] = appConfig.FullServerIP.GetAddressBytes()[0];
                packet[3] = appConfig.FullServerIP.GetAddressBytes()[1];
                packet[4] = appConfig.FullServerIP.GetAddressBytes()[2];
                packet[5] = appConfig.FullServerIP.GetAddressBytes()[3];

                //Current Time Stuff
                packet[6] = (byte)dt.Second;
                packet[7] = (byte)dt.Minute;
                packet[8] = (byte)dt.Hour;
                packet[9] = (byte)dt.DayOfWeek;
                packet[10] = (byte)dt.Day;
                packet[11] = (byte)dt.Month; 
                packet[12] = (byte)(dt.Year - 2000);

                lock (broadcaster)
                {
                    broadcaster.Send(packet, packet.Length, broadcastEndPoint);
                }
            }
            catch (Exception e)
            {
                log.Error("Error broadcasting server IP", e);
            }
        }

    }
}
