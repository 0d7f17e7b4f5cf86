/*
 * Holds the one stored configuration row: web-service credentials and base addresses,
 * keyword-service settings and the server address. Each [Field] property maps to a column. The
 * computed properties build full endpoint URLs by adding a fixed .asmx page, and they pick the
 * address to advertise by parsing the stored text or else taking the host's first IPv4 address.
 */
using System;
using OpenNETCF.ORM;
using System.Net;
using System.Net.Sockets;


namespace PieceCounterConduit
{
    /// <summary>
    /// With KeyScheme.None the ORM generates no key, so the caller must set AppConfigId; the data
    /// context reads and writes id 1.
    /// </summary>
    [Entity(KeyScheme.None)]
    public class AppConfig
    {
        [Field(IsPrimaryKey = true)]
        public int AppConfigId { get; set; }

        [Field]
        public string ConduitUserName { get; set; }

        [Field]
        public string ConduitPassword { get; set; }

        [Field]
        public string CustomerCode { get; set; }

        [Field]
        public string WebServiceUrl { get; set; }

        [Field]
        public string ServerIP { get; set; }

        [Field]
        public string KeywordWebServiceUrl { get; set; }

        [Field]
        public string KeywordPassword { get; set; }

        public string FullWebServiceUrl
        {
            get
            {
                if (string.IsNullOrEmpty(WebServiceUrl))
                {
                    return "https://www.webservices.example/WebServicesV1/PieceCounter.asmx";
                }
                // All trailing slashes are trimmed before one is added back, so a base ending in
                // "svc//" gives "svc/PieceCounter.asmx".
                return WebServiceUrl.TrimEnd('/') + "/PieceCounter.asmx";
            }
        }

        public string FullKeywordWebServiceUrl
        {
            get
            {
                if (!string.IsNullOrEmpty(KeywordWebServiceUrl))
                {
                    return KeywordWebServiceUrl.TrimEnd('/') + "/ArticleCode.asmx";
                }
                // There is no default here: a null or empty setting comes back unchanged.
                return KeywordWebServiceUrl;
            }
        }

        public IPAddress FullServerIP
        {
            get
            {
                if (string.IsNullOrEmpty(ServerIP))
                {
                    return GetDefaultServerIP();
                }
                try
                {
                    // Validate that it's a legitmate IP
                    return IPAddress.Parse(ServerIP);
                }
                catch
                {
                    // Otherwise use the first IPv4 interface
                    return GetDefaultServerIP();
                }
            }
        }

        public IPAddress GetDefaultServerIP()
        {
            foreach (IPAddress ip in Dns.GetHostEntry(Dns.GetHostName()).AddressList)
            {
                if (ip.AddressFamily == AddressFamily.InterNetwork)
                {
                    // Only return IPv4 addresses
                    return ip;
                }
            }
            // Reached when the host has no IPv4 address; through FullServerIP, this also makes an
            // unset or unparsable ServerIP throw.
            throw new Exception("Valid IP Address not found.");
        }

    }
}
