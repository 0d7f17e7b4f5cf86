/*
 * Starts the WebServices program under mono on loopback port 8080 with the account that Account
 * returns, waits until it accepts connections, and kills it in Dispose; xUnit makes one of these
 * for each test class that uses it.
 */
using System;
using System.Diagnostics;
using System.Net.Sockets;
using System.Threading;

namespace PieceCounterConduit.Tests
{
    /// <summary>
    /// Runs the stand-in web services as the README starts them, for the tests of one class.
    /// </summary>
    public class StandIn : IDisposable
    {
        public const string Url = "http://127.0.0.1:8080";
        private readonly Process process;

        public StandIn()
        {
            // The arguments must match Account: user, password and customer code, then the keyword
            // password.
            process = Process.Start(new ProcessStartInfo("mono", "WebServices.exe " + Url + "/ conduituser conduitpass CUST01 keywordpass")
            {
                UseShellExecute = false,
                WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            });
            // Retries the connection every 100 ms. Once tries reaches 100, the filter lets the
            // SocketException through, after about 10 seconds.
            for (int tries = 0; ; tries++)
            {
                try
                {
                    new TcpClient("127.0.0.1", 8080).Close();
                    return;
                }
                catch (SocketException) when (tries < 100)
                {
                    Thread.Sleep(100);
                }
            }
        }

        public static AppConfig Account()
        {
            // Both web service URLs share one base; the program tells PieceCounter.asmx and
            // ArticleCode.asmx apart by the file name in the request path.
            return new AppConfig
            {
                AppConfigId = 1, ConduitUserName = "conduituser", ConduitPassword = "conduitpass", CustomerCode = "CUST01",
                WebServiceUrl = Url, KeywordWebServiceUrl = Url, KeywordPassword = "keywordpass", ServerIP = "127.0.0.1"
            };
        }

        public void Dispose()
        {
            process.Kill();
            process.WaitForExit();
        }
    }
}
