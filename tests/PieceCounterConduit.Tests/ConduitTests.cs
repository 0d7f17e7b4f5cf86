/*
 * Runs the conduit service inside the test process against the WebServices program that the
 * StandIn fixture starts, and plays a piece counter over the conduit's sockets. xUnit builds a new
 * ConduitTests for each test, so the constructor saves the account from StandIn.Account and starts
 * the service before every test, and Dispose stops it afterwards. Requests are built by Packet and
 * sent by Exchange over TCP port 6874, and the expected answers are built by Reply. Advertisements
 * are read from UDP broadcasts on port 2401, and discovery is sent to port 1209.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using Xunit;
using Message = PieceCounterConduit.ConduitEnums.PACKET_MESSAGE;
using Type = PieceCounterConduit.ConduitEnums.PACKET_TYPE;

namespace PieceCounterConduit.Tests
{
    /// <summary>
    /// The conduit's jobs, each from the service's start, with a piece counter of the test's own.
    /// </summary>
    public class ConduitTests : IClassFixture<StandIn>, IDisposable
    {
        /// <summary>
        /// Exposes the protected OnStart and OnStop, so tests can run the service without a service
        /// control manager.
        /// </summary>
        private class Service : ConduitService
        {
            public void RunOnStart() { OnStart(new string[0]); }
            public void RunOnStop() { OnStop(); }
        }

        private readonly Service service = new Service();
        /// <summary>
        /// Binds to the broadcast address on port 2401 to catch the conduit's advertisements. Field
        /// initializers run before the constructor starts the service, so the first advertisement
        /// is not missed.
        /// </summary>
        private readonly UdpClient advertisements = new UdpClient(new IPEndPoint(IPAddress.Broadcast, 2401));
        /// <summary>
        /// Guards Stop, so a test that stopped the service itself is not stopped again by Dispose.
        /// </summary>
        private bool running;

        public ConduitTests()
        {
            // A missing advertisement then fails the test with a SocketException after 5 seconds
            // instead of blocking.
            advertisements.Client.ReceiveTimeout = 5000;
            Start(StandIn.Account());
        }

        public void Dispose()
        {
            Stop();
            advertisements.Close();
        }

        private void Start(AppConfig config)
        {
            // The configuration is saved before OnStart; FailedServiceCallIsAnsweredWithError
            // relies on this order to restart with a changed password.
            new PieceCounterConduitDataContext().SaveAppConfig(config);
            service.RunOnStart();
            running = true;
        }

        private void Stop()
        {
            if (running)
            {
                service.RunOnStop();
                running = false;
            }
        }

        private static Socket Connect()
        {
            // Port 6874 takes the counter sessions. The 5-second receive timeout turns a missing
            // reply into a SocketException.
            var client = new TcpClient("127.0.0.1", 6874).Client;
            client.ReceiveTimeout = 5000;
            return client;
        }

        private static byte[] Packet(Type type, Message message, params byte[] data)
        {
            // header: type, message, version 1, serial number 12345
            return new byte[] { (byte)type, (byte)message, 1, 0x39, 0x30, 0, 0 }.Concat(data).ToArray();
        }

        private static byte[] Exchange(Socket client, byte[] packet)
        {
            // A single Receive is taken as the whole reply, so the reply must arrive in one read
            // and fit in 2048 bytes; only the bytes actually received are returned.
            client.Send(packet);
            var reply = new byte[2048];
            return reply.Take(client.Receive(reply)).ToArray();
        }

        private static byte[] Reply(Type type, Message message, params byte[] data)
        {
            // The conduit's replies carry a 3-byte header of type, message and version 1, with no
            // serial number.
            return new byte[] { (byte)type, (byte)message, 1 }.Concat(data).ToArray();
        }

        private void AssertAdvertisement()
        {
            var from = new IPEndPoint(IPAddress.Any, 0);
            byte[] packet = advertisements.Receive(ref from);
            DateTime now = DateTime.Now;
            Assert.Equal(new byte[] { 0x55, 1, 127, 0, 0, 1 }, packet.Take(6));
            // Bytes 9 to 12 are the local date: the day of the week as DayOfWeek numbers it, then
            // the day, the month, and the year less 2000.
            Assert.Equal(new[] { (int)now.DayOfWeek, now.Day, now.Month, now.Year - 2000 }, packet.Skip(9).Select(b => (int)b));
            Assert.Equal(13, packet.Length);
        }

        [Fact]
        public void StartBroadcastsAdvertisementAndListens()
        {
            // The service was started in the constructor, so the broadcast it sent on start is
            // checked first.
            AssertAdvertisement();
            using (Socket client = Connect())
            {
                Assert.True(client.Connected);
            }
        }

        [Fact]
        public void DiscoveryIsAnsweredWithAdvertisement()
        {
            AssertAdvertisement();
            using (var counter = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
            {
                // A 2-byte discovery request to port 1209 makes the conduit broadcast another
                // advertisement, which the second check reads.
                counter.Send(new byte[] { 0x33, 1 }, 2, new IPEndPoint(IPAddress.Loopback, 1209));
            }
            AssertAdvertisement();
        }

        [Fact]
        public void DownloadSendsEachRecordThenEndOfRecords()
        {
            using (Socket client = Connect())
            {
                // With no job packets uploaded yet, an init is answered with PM_LOAD_DEFAULTS.
                Assert.Equal(Reply(Type.PT_JOB, Message.PM_LOAD_DEFAULTS), Exchange(client, Packet(Type.PT_JOB, Message.PM_INIT)));
                // Upload replies are read here but not checked.
                Exchange(client, Packet(Type.PT_JOB, Message.PM_UPLOAD, 1));
                Exchange(client, Packet(Type.PT_JOB, Message.PM_UPLOAD, 2, 3));

                // The WebServices program keeps each uploaded packet and returns it without its
                // first three bytes. So the record is the serial number 0x39 0x30 0 0 followed by
                // the data 1, sent after the conduit's own 3-byte header.
                Assert.Equal(Reply(Type.PT_JOB, Message.PM_RECORD, 0x39, 0x30, 0, 0, 1), Exchange(client, Packet(Type.PT_JOB, Message.PM_INIT)));
                // PM_NEXT_RECORD moves on to the next kept record, here the data 2, 3.
                Assert.Equal(Reply(Type.PT_JOB, Message.PM_RECORD, 0x39, 0x30, 0, 0, 2, 3), Exchange(client, Packet(Type.PT_JOB, Message.PM_NEXT_RECORD)));
                // Past the last record, the conduit answers PM_END_OF_RECORDS.
                Assert.Equal(Reply(Type.PT_JOB, Message.PM_END_OF_RECORDS), Exchange(client, Packet(Type.PT_JOB, Message.PM_NEXT_RECORD)));
            }
        }

        [Fact]
        public void UploadIsAcknowledgedAndComesBackOnNextDownload()
        {
            using (Socket client = Connect())
            {
                // The WebServices process lives for the whole test class and keeps uploads by
                // type, so each test uses its own packet type. The timecard uploaded here is the
                // only record the following init returns.
                Assert.Equal(Reply(Type.PT_TIMECARD, Message.PM_ACK), Exchange(client, Packet(Type.PT_TIMECARD, Message.PM_UPLOAD, 42)));
                Assert.Equal(Reply(Type.PT_TIMECARD, Message.PM_RECORD, 0x39, 0x30, 0, 0, 42), Exchange(client, Packet(Type.PT_TIMECARD, Message.PM_INIT)));
            }
        }

        [Fact]
        public void ArticleCodeLookupSendsItsKeywords()
        {
            using (Socket client = Connect())
            {
                // The keywords come from ArticleKeywords.txt beside the WebServices program, one
                // record for each line matching the code, in file order.
                byte[] first = Exchange(client, Packet(Type.PT_ARTICLE_CODE, Message.PM_INIT, Encoding.ASCII.GetBytes("SHIRT ")));
                Assert.Equal(Reply(Type.PT_ARTICLE_CODE, Message.PM_RECORD, Encoding.ASCII.GetBytes("COTTON")), first);
                Assert.Equal(Reply(Type.PT_ARTICLE_CODE, Message.PM_RECORD, Encoding.ASCII.GetBytes("STARCH")), Exchange(client, Packet(Type.PT_ARTICLE_CODE, Message.PM_NEXT_RECORD)));
                Assert.Equal(Reply(Type.PT_ARTICLE_CODE, Message.PM_END_OF_RECORDS), Exchange(client, Packet(Type.PT_ARTICLE_CODE, Message.PM_NEXT_RECORD)));
                // An article code with no keywords gets PM_LOAD_DEFAULTS, just as an empty job
                // download does.
                Assert.Equal(Reply(Type.PT_ARTICLE_CODE, Message.PM_LOAD_DEFAULTS), Exchange(client, Packet(Type.PT_ARTICLE_CODE, Message.PM_INIT, Encoding.ASCII.GetBytes("SOCKS"))));
            }
        }

        [Fact]
        public void KeepAliveAndShortPacketsGetNoReplyAndUnknownMessagesGetError()
        {
            using (Socket client = Connect())
            {
                client.Send(Packet(Type.PT_KEEP_ALIVE, Message.PM_INIT));
                // Poll waits 500000 microseconds, half a second; false means nothing arrived to
                // read, so the keep-alive got no reply.
                Assert.False(client.Poll(500000, SelectMode.SelectRead));
                // These three bytes are shorter than the 7-byte header that Packet builds, and
                // they get no reply either.
                client.Send(new byte[] { (byte)Type.PT_PIECE, (byte)Message.PM_INIT, 1 });
                Assert.False(client.Poll(500000, SelectMode.SelectRead));

                // An undefined message number (99) and PM_NACK are both answered with PM_ERROR.
                Assert.Equal(Reply(Type.PT_PIECE, Message.PM_ERROR), Exchange(client, Packet(Type.PT_PIECE, (Message)99)));
                Assert.Equal(Reply(Type.PT_PIECE, Message.PM_ERROR), Exchange(client, Packet(Type.PT_PIECE, Message.PM_NACK)));
            }
        }

        [Fact]
        public void FailedServiceCallIsAnsweredWithError()
        {
            // The service is stopped first, so the restart below starts with the changed password.
            Stop();
            AppConfig config = StandIn.Account();
            config.ConduitPassword = "wrong";
            Start(config);
            using (Socket client = Connect())
            {
                // With the wrong password, the WebServices program answers ProcessRequest with a
                // SOAP fault, and the conduit turns the failed call into PM_ERROR for both init
                // and upload.
                Assert.Equal(Reply(Type.PT_PIECE, Message.PM_ERROR), Exchange(client, Packet(Type.PT_PIECE, Message.PM_INIT)));
                Assert.Equal(Reply(Type.PT_PIECE, Message.PM_ERROR), Exchange(client, Packet(Type.PT_PIECE, Message.PM_UPLOAD, 1)));
            }
        }

        [Fact]
        public void StopClosesListenersAndSessions()
        {
            using (Socket client = Connect())
            {
                Exchange(client, Packet(Type.PT_EMPLOYEE, Message.PM_INIT));
                Stop();
                // Receive returning 0 means the conduit closed the session when it stopped.
                Assert.Equal(0, client.Receive(new byte[16]));
            }
            // The TCP listener is closed, so the connection is refused.
            Assert.Throws<SocketException>(() => Connect());
            // Binding port 1209 succeeds only once the conduit's UDP listener has released it.
            // Dispose then finds running false and does not stop the service again.
            using (new UdpClient(new IPEndPoint(IPAddress.Any, 1209)))
            {
            }
        }

        [Fact]
        public void AppConfigAddressRules()
        {
            var config = new AppConfig();
            // A new AppConfig has a default web service URL, no keyword URL, and a server address
            // that falls back to GetDefaultServerIP.
            Assert.Equal("https://www.webservices.example/WebServicesV1/PieceCounter.asmx", config.FullWebServiceUrl);
            Assert.Null(config.FullKeywordWebServiceUrl);
            Assert.Equal(config.GetDefaultServerIP(), config.FullServerIP);

            config = new AppConfig { WebServiceUrl = "http://host/ws/", KeywordWebServiceUrl = "http://host/kw", ServerIP = "127.0.0.2" };
            // The asmx file name is appended with exactly one slash, whether or not the base URL
            // ends in a slash.
            Assert.Equal("http://host/ws/PieceCounter.asmx", config.FullWebServiceUrl);
            Assert.Equal("http://host/kw/ArticleCode.asmx", config.FullKeywordWebServiceUrl);
            Assert.Equal(IPAddress.Parse("127.0.0.2"), config.FullServerIP);

            config.ServerIP = "not an address";
            // An unparsable ServerIP falls back to the default, which is an IPv4 address.
            Assert.Equal(config.GetDefaultServerIP(), config.FullServerIP);
            Assert.Equal(AddressFamily.InterNetwork, config.FullServerIP.AddressFamily);
        }
    }
}
