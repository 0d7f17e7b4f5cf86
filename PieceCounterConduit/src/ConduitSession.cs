/*
 * Serves one TCP connection from a piece counter. An asynchronous read loop passes each received
 * packet to a small state machine, which forwards it to a web service and replies on the same
 * socket. The header bytes give the packet type, the message step and a version, followed by a
 * four-byte serial number. An init request fetches a table of records into the session, and each
 * later next-record request returns one row of that table, so the table and its cursor persist
 * between packets. All live sessions sit in a shared static set so the listener can close every
 * socket at shutdown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Net.Sockets;
using System.Data;
using log4net;
using System.Reflection;

namespace PieceCounterConduit
{
    public class ConduitSession
    {
        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);
        /// <summary>
        /// Registry of open sessions, guarded by lockObj; the constructor adds each session, and it
        /// is removed when the peer disconnects or a read fails.
        /// </summary>
        private static HashSet<ConduitSession> sessionCollection = new HashSet<ConduitSession>();
        private static Object lockObj = new Object();

        private AppConfig appConfig;
        private Socket socket;

        private const short bufferLength = 2048;
        /// <summary>
        /// One buffer per session serves both for the incoming packet and for building the reply,
        /// so a reply's type and version bytes are echoed from the request.
        /// </summary>
        private byte[] buffer = new byte[bufferLength];
        /// <summary>
        /// Index of the next row of dt to send; each PM_INIT resets it to 0.
        /// </summary>
        private int currentRecord;
        /// <summary>
        /// Result table of the last web-service call, replaced by every successful PM_INIT or
        /// PM_UPLOAD; the first column of each row is cast to a byte array and sent as a record
        /// body.
        /// </summary>
        private DataTable dt;

        public ConduitSession(AppConfig ac, Socket s)
        {
            appConfig = ac;
            socket = s;

            lock (lockObj)
            {
                sessionCollection.Add(this);
            }
        }

        public void ProcessSession()
        {
            Read(this);
        }

        static void Read(ConduitSession cs) {
            log.Debug("Waiting for next data on socket: " + cs.socket.Handle.ToString());
            // Only one receive is outstanding at a time, because ReadCallback posts the next one
            // only after the packet is handled, so packets on one connection are processed
            // strictly in order.
            cs.socket.BeginReceive(cs.buffer, 0, bufferLength, SocketFlags.None, new AsyncCallback(ReadCallback), cs);
        }

        static void ReadCallback(IAsyncResult ar)
        {
            ConduitSession state = (ConduitSession)ar.AsyncState;
            log.Debug("Received data on TCP Connection " + state.socket.Handle.ToString());
            int bytesRead;

            try
            {
                // EndReceive returns 0 when the peer has closed its side, which ends the session
                // in the else branch.
                bytesRead = state.socket.EndReceive(ar);
                if (bytesRead > 0)
                {
                    state.ProcessPacket(bytesRead);

                    // Keep reading...
                    Read(state);
                }
                else
                {
                    state.CloseSocket();
                    state.Remove();
                }
            }
            catch (ObjectDisposedException e)
            {
                // This can happen when closing the socket
                log.Info("Underlying socket closed: " + e.Message);
            }
            catch (Exception e)
            {
                log.Error("Error processing socket read", e);
                if (state != null)
                {
                    state.CloseSocket();
                    state.Remove();
                }
            }
        }

        private void ProcessPacket(int bytesRead)
        {
            bool breakLoop = false;

            // A request must hold at least the 3 header bytes plus the 4-byte serial number that
            // LogPacket reads; a shorter read is dropped with no reply.
            if (bytesRead < 7 || buffer.Length < 7) //bytesRead must be >= 7, buffer must be >= 7
            {
                log.Error("bytesRead must be >= 7");
                return;
            }

            ConduitEnums.PACKET_TYPE pacType = (ConduitEnums.PACKET_TYPE)buffer[0];
            ConduitEnums.PACKET_MESSAGE pacMsg = (ConduitEnums.PACKET_MESSAGE)buffer[1];

            //PT_KEEP_ALIVE support: no reply is sent
            if (pacType == ConduitEnums.PACKET_TYPE.PT_KEEP_ALIVE)
                breakLoop = true;

            // Cases hand off to each other by changing pacMsg. PM_INIT loads data and switches to
            // PM_NEXT_RECORD, so the first record goes out in the same call, and any failure
            // switches to PM_ERROR, which sends the error reply. Inside the loop only a case that
            // has sent a reply sets breakLoop.
            while (breakLoop == false)
            {
                LogPacket(buffer, bytesRead, true);

                //Process the packet
                switch (pacMsg)
                {
                    case ConduitEnums.PACKET_MESSAGE.PM_INIT:
                        try
                        {
                            // Article-code requests go to the keyword service; an init of any
                            // other type sends the whole packet to the main service.
                            if (pacType == ConduitEnums.PACKET_TYPE.PT_ARTICLE_CODE)
                            {
                                LookupArticleCode(bytesRead); //lookup keywords
                            }
                            else
                            {
                                CallWebService(bytesRead); //normal
                            }

                            currentRecord = 0;
                            pacMsg = ConduitEnums.PACKET_MESSAGE.PM_NEXT_RECORD;
                        }
                        catch (Exception ex)
                        {
                            log.Error("Error in PM_INIT", ex);
                            pacMsg = ConduitEnums.PACKET_MESSAGE.PM_ERROR;
                        }
                        break;

                    case ConduitEnums.PACKET_MESSAGE.PM_NEXT_RECORD:
                        try
                        {
                            // An empty result is answered with PM_LOAD_DEFAULTS. If no table has
                            // been loaded yet, dt is null, and the exception turns the reply into
                            // PM_ERROR.
                            if (dt.Rows.Count == 0) //Reply with "None to do"
                            {
                                buffer[1] = (byte)ConduitEnums.PACKET_MESSAGE.PM_LOAD_DEFAULTS;
                                LogPacket(buffer, 3, false);
                                socket.Send(buffer, 3, SocketFlags.None);
                            }
                            else if (dt.Rows.Count > currentRecord)
                            {
                                // The row's bytes are copied in after the 3 header bytes, so a
                                // 5-byte row yields an 8-byte reply that keeps the request's type
                                // and version in bytes 0 and 2.
                                byte[] data = (byte[])dt.Rows[currentRecord][0];
                                int length = data.Length;
                                Array.Copy(data, 0, buffer, 3, length);

                                buffer[1] = (byte)ConduitEnums.PACKET_MESSAGE.PM_RECORD;
                                LogPacket(buffer, length + 3, false);
                                socket.Send(buffer, length + 3, SocketFlags.None);
                                currentRecord++;
                            }
                            else
                            {
                                // Once currentRecord has passed the last row, each further request
                                // gets PM_END_OF_RECORDS.
                                buffer[1] = (byte)ConduitEnums.PACKET_MESSAGE.PM_END_OF_RECORDS;
                                socket.Send(buffer, 3, SocketFlags.None);
                            }
                            breakLoop = true;
                        }
                        catch (Exception e)
                        {
                            log.Error("Error in PM_NEXT_RECORD", e);
                            pacMsg = ConduitEnums.PACKET_MESSAGE.PM_ERROR;
                        }
                        break;

                    case ConduitEnums.PACKET_MESSAGE.PM_UPLOAD:
                        try
                        {
                            // An upload sends the whole packet to the main service and is answered
                            // with a bare ACK; the returned table replaces dt.
                            CallWebService(bytesRead);
                            buffer[1] = (byte)ConduitEnums.PACKET_MESSAGE.PM_ACK;
                            LogPacket(buffer, 3, false);
                            socket.Send(buffer, 3, SocketFlags.None);
                            breakLoop = true;
                        }
                        catch (Exception e)
                        {
                            log.Error("Error in PM_UPLOAD", e);
                            pacMsg = ConduitEnums.PACKET_MESSAGE.PM_ERROR;
                        }
                        break;

                    case ConduitEnums.PACKET_MESSAGE.PM_ERROR:
                        buffer[1] = (byte)ConduitEnums.PACKET_MESSAGE.PM_ERROR;
                        LogPacket(buffer, 3, false);
                        socket.Send(buffer, 3, SocketFlags.None);
                        breakLoop = true;
                        break;

                    // Any other message code is answered with PM_ERROR on the next pass of the
                    // loop.
                    default:
                        pacMsg = ConduitEnums.PACKET_MESSAGE.PM_ERROR;
                        break;
                }
            }
        }

        private void CallWebService(int bytesRead)
        {
            log.Debug("Calling Web Service: " + appConfig.FullWebServiceUrl);
            try
            {
                // Copies only the bytes received in this read, since the reused buffer may still
                // hold bytes from earlier, longer packets.
                var bytes = new byte[bytesRead];
                Array.Copy(buffer, bytes, bytesRead);

                var pc = new PieceCounterWebServices.PieceCounter()
                {
                    Url = appConfig.FullWebServiceUrl
                };
                DataSet ds = pc.ProcessRequest(appConfig.ConduitUserName, appConfig.ConduitPassword, appConfig.CustomerCode, bytes);
                // Only the first table of the returned set is kept.
                dt = ds.Tables[0];
            }
            catch (Exception e)
            {
                log.Error("Error calling PieceCounter Web Service", e);
                throw e;
            }
        }

        private void LookupArticleCode(int bytesRead)
        {
            log.Debug("Calling Keyword Web Service: " + appConfig.FullKeywordWebServiceUrl);
            // The article code is whatever follows the 7-byte header and serial number; a 12-byte
            // packet, for example, gives a 5-character code.
            byte[] bytes = new byte[bytesRead - 7];
            string articleCode;
            KeywordWebServices.ArticleCode ws = new KeywordWebServices.ArticleCode();
            try
            {
                // The only data being sent is the article code to look up (string)
                Array.Copy(buffer, 7, bytes, 0, bytesRead - 7);
                articleCode = System.Text.Encoding.ASCII.GetString(bytes);
                articleCode = articleCode.Trim(); // There's an invisible space after this string on the Piececounter GUI

                ws.Url = appConfig.FullKeywordWebServiceUrl;
                DataSet ds = ws.LookupArticleCode(appConfig.KeywordPassword, articleCode);
                dt = ds.Tables[0];
            }
            catch (Exception e)
            {
                log.Error("Error calling Keyword Web Service", e);
                throw e;
            }
        }

        //Close all TCP server sockets
        public static void CloseAllSockets()
        {
            log.Info("Closing all TCP Sockets");
            try
            {
                lock (lockObj)
                {
                    foreach (var cs in sessionCollection)
                    {
                        cs.CloseSocket();
                    }
                }
            }
            catch (Exception e)
            {
                log.Error("Error closing all sockets", e);
            }
        }

        private void CloseSocket()
        {
            try
            {
                if (socket != null)
                {
                    log.Info("Closing TCP Socket " + socket.Handle.ToString());

                    // Shutdown is attempted only on a connected socket; Close runs either way, and
                    // any error is only logged, so callers never see an exception.
                    if (socket.Connected)
                    {
                        socket.Shutdown(SocketShutdown.Both);
                    }
                    socket.Close();
                }
            }
            catch (Exception e)
            {
                log.Error("Error closing TCP socket", e);
            }
        }

        private void Remove()
        {
            log.Info("Removing session from HashSet");

            lock (lockObj)
            {
                if (sessionCollection.Contains(this))
                {
                    sessionCollection.Remove(this);
                }
            }
        }

        //Utility Functions
        string ByteArrayToString(byte[] barray, int length)
        {
            StringBuilder sb = new StringBuilder();

            // Stops at whichever is shorter, length or the array, and writes decimal byte values
            // separated by spaces, so {1,3,1} gives "1 3 1".
            for (int i = 0; i < length && i < barray.Length; i++)
            {
                sb.Append(barray[i].ToString() + " ");
            }
            return sb.ToString().Trim();
        }

        void LogPacket(byte[] buffer, int length, bool includeSerial)
        {
            ConduitEnums.PACKET_TYPE pacType = (ConduitEnums.PACKET_TYPE)buffer[0];
            ConduitEnums.PACKET_MESSAGE pacMsg = (ConduitEnums.PACKET_MESSAGE)buffer[1];
            byte pacVer = buffer[2];


            StringBuilder sb = new StringBuilder();
            sb.Append("PacketType: " + pacType.ToString() + ", PacketMessage: " + pacMsg.ToString() + ", PacketVersion: " + pacVer.ToString());

            if (includeSerial)
            {
                // The serial number is bytes 3 to 6, read in the machine's byte order; on a
                // little-endian host, the bytes 01 00 00 00 give 1.
                Int32 SN = BitConverter.ToInt32(buffer, 3);
                sb.Append(", Serial Number: " + SN.ToString());
            }

            sb.Append(", Buffer: " + ByteArrayToString(buffer, length));

            log.Debug(sb.ToString());
        }

    }

}
