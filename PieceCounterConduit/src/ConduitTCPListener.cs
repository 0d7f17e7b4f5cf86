/*
 * Accepts TCP connections from piece counters on a fixed port and hands each accepted socket to a
 * new ConduitSession. StartListening loads the stored configuration once and shares it with every
 * session. Accepting then runs as a chain of asynchronous accepts, each callback posting the next.
 * StopListening stops the listener, closes every session socket and clears the listener so that
 * StartListening can run again.
 */
using System;
using System.Linq;
using System.Net.Sockets;
using System.Net;

using log4net;
using System.Reflection;

namespace PieceCounterConduit
{
    public class ConduitTCPListener
    {
        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        private static TcpListener listener;
        private const short listeningPort = 6874;


        private static AppConfig appConfig;

        public static void StartListening()
        {
            // A non-null listener means accepting is already running, so a second start is only
            // logged.
            if (listener == null)
            {
                //Get App Config
                PieceCounterConduitDataContext dc = new PieceCounterConduitDataContext();
                appConfig = dc.GetAppConfig();
                dc.Dispose();

                log.Info("Starting TCP Listener");
                listener = new TcpListener(IPAddress.Any, listeningPort);
                listener.Start();
                AcceptSocket();
            }
            else//Thread already active
            { 
                log.Error("TCPListener already active");
            }
        }

        public static void StopListening()
        {
            log.Info("Stopping TCP Listener");

            if (listener != null)
            {
                listener.Stop();
                ConduitSession.CloseAllSockets();
                // Clearing the field lets StartListening start again; a callback that runs
                // afterwards finds listener null and accepts no more connections.
                listener = null;
                
            }
            else//Thread not active
            {
                log.Error("TCPListener not active");
            }
        }

        public static void AcceptSocket()
        {
            log.Info("Waiting for TCP connection");
            listener.BeginAcceptSocket(new AsyncCallback(AcceptSocketCallback), listener);

        }

        private static void AcceptSocketCallback(IAsyncResult ar)
        {
            log.Info("Received TCP connection");
            try
            {
                if (listener != null)
                {
                    // The session starts its own read loop and returns at once, so the next accept
                    // is posted without waiting for that connection to finish.
                    ConduitSession cs = new ConduitSession(appConfig, listener.EndAcceptSocket(ar));
                    cs.ProcessSession();

                    // Keep listening...
                    AcceptSocket();
                }
            }
            catch (ObjectDisposedException e)
            {
                // This can happen when closing the socket
                log.Info("TCP Listener Stopped: " + e.Message);
            }
            catch (Exception e)
            {
                log.Error("Error in AcceptSocketCallback", e);

                // Keep listening, unless this listener was stopped or replaced
                if (ar.AsyncState == listener && listener.Server.IsBound)
                    AcceptSocket();
            }
        }

    }
}
