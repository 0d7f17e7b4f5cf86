// Stand-in for the two SOAP web services that the conduit and the configuration program call, PieceCounter
// and ArticleCode, which can't be had here. It serves only the operations that the project calls, answered
// from their input, over HttpListener on the loopback URL given on its command line:
//   mono WebServices.exe http://127.0.0.1:8080/ USER PASSWORD CUSTOMERCODE KEYWORDPASSWORD
// The account and the keyword password are the only ones it accepts. ArticleKeywords.txt beside it lists
// the keywords of each article code, one "ARTICLECODE<tab>KEYWORD" a line.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace WebServices
{
    public static class Program
    {
        private const string SoapNamespace = "http://schemas.xmlsoap.org/soap/envelope/";
        private const string PieceCounterNamespace = "http://tempuri.org/PcCntrWebSrv/PieceCounter";
        private const string ArticleCodeNamespace = "http://tempuri.org/FabricareManager/ArticleCode";
        private const byte PM_INIT = 2;
        private const byte PM_UPLOAD = 6;

        private static string[] account;
        private static string keywordPassword;
        // Uploaded packets, kept under their packet type.
        private static readonly Dictionary<byte, List<byte[]>> uploads = new Dictionary<byte, List<byte[]>>();

        public static void Main(string[] args)
        {
            if (args.Length != 5)
            {
                Console.Error.WriteLine("usage: WebServices.exe URL USER PASSWORD CUSTOMERCODE KEYWORDPASSWORD");
                Environment.Exit(2);
            }
            account = new[] { args[1], args[2], args[3] };
            keywordPassword = args[4];

            var listener = new HttpListener();
            listener.Prefixes.Add(args[0]);
            listener.Start();
            Console.WriteLine("Serving PieceCounter.asmx and ArticleCode.asmx at " + args[0]);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                try
                {
                    Serve(context);
                }
                catch (Exception e)
                {
                    Console.Error.WriteLine(e);
                    context.Response.Abort();
                }
            }
        }

        private static void Serve(HttpListenerContext context)
        {
            var request = new XmlDocument();
            request.Load(context.Request.InputStream);
            var call = (XmlElement)request.GetElementsByTagName("Body", SoapNamespace)[0].SelectSingleNode("*");
            string service = Path.GetFileName(context.Request.Url.AbsolutePath);
            string operation = service + "/" + call.LocalName;
            Console.WriteLine(operation);

            switch (operation)
            {
                case "PieceCounter.asmx/ValidateCustomer":
                    Reply(context, PieceCounterNamespace, call.LocalName, w => w.WriteString(IsAccount(call) ? "true" : "false"));
                    break;

                case "PieceCounter.asmx/ProcessRequest":
                    if (!IsAccount(call))
                    {
                        Fault(context, "The customer account is not valid.");
                        break;
                    }
                    byte[] packet = Convert.FromBase64String(Arg(call, "DataPacket"));
                    Reply(context, PieceCounterNamespace, call.LocalName, ProcessRequest(packet));
                    break;

                case "ArticleCode.asmx/LookupArticleCode":
                    if (Arg(call, "WebServicePassword") != keywordPassword)
                    {
                        Fault(context, "The keyword password is not valid.");
                        break;
                    }
                    string articleCode = Arg(call, "ArticleCode");
                    Reply(context, ArticleCodeNamespace, call.LocalName, Table(File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ArticleKeywords.txt"))
                        .Select(line => line.Split('\t'))
                        .Where(fields => fields.Length == 2 && fields[0] == articleCode)
                        .Select(fields => Encoding.ASCII.GetBytes(fields[1]))));
                    break;

                case "ArticleCode.asmx/ValidateKeywordConfiguration":
                    string answer = Arg(call, "WebServicePassword") == keywordPassword
                        ? "The keyword configuration is valid." : "The keyword password is not valid.";
                    Reply(context, ArticleCodeNamespace, call.LocalName, w => w.WriteString(answer));
                    break;

                default:
                    context.Response.StatusCode = 404;
                    context.Response.Close();
                    break;
            }
        }

        /// <summary>
        /// Keeps an uploaded packet under its type; answers PM_INIT with the packets kept under its type,
        /// each without its 3-byte header, and anything else with no rows.
        /// </summary>
        private static Action<XmlWriter> ProcessRequest(byte[] packet)
        {
            List<byte[]> kept;
            if (!uploads.TryGetValue(packet[0], out kept))
            {
                uploads[packet[0]] = kept = new List<byte[]>();
            }
            if (packet[1] == PM_UPLOAD)
            {
                kept.Add(packet);
            }
            return Table(packet[1] == PM_INIT ? kept.Select(p => p.Skip(3).ToArray()) : Enumerable.Empty<byte[]>());
        }

        /// <summary>
        /// A DataSet of one table, a row for each record, its bytes in column 0, written as the clients read it.
        /// </summary>
        private static Action<XmlWriter> Table(IEnumerable<byte[]> records)
        {
            var table = new DataTable("Records");
            table.Columns.Add("Data", typeof(byte[]));
            foreach (byte[] record in records)
            {
                table.Rows.Add(new object[] { record });
            }
            var dataSet = new DataSet("Records");
            dataSet.Tables.Add(table);
            return w => ((IXmlSerializable)dataSet).WriteXml(w);
        }

        private static bool IsAccount(XmlElement call)
        {
            return account.SequenceEqual(new[] { Arg(call, "ConduitUserName"), Arg(call, "ConduitPassword"), Arg(call, "CustomerCode") });
        }

        private static string Arg(XmlElement call, string name)
        {
            XmlElement arg = call.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == name);
            return arg == null ? null : arg.InnerText;
        }

        /// <summary>
        /// Answers a document/literal call: the result's content, written by result, in OperationResult.
        /// </summary>
        private static void Reply(HttpListenerContext context, string serviceNamespace, string operation, Action<XmlWriter> result)
        {
            Envelope(context, 200, w =>
            {
                w.WriteStartElement(operation + "Response", serviceNamespace);
                w.WriteStartElement(operation + "Result", serviceNamespace);
                result(w);
            });
        }

        private static void Fault(HttpListenerContext context, string message)
        {
            Envelope(context, 500, w =>
            {
                w.WriteStartElement("soap", "Fault", SoapNamespace);
                w.WriteElementString("faultcode", "soap:Client");
                w.WriteElementString("faultstring", message);
            });
        }

        private static void Envelope(HttpListenerContext context, int status, Action<XmlWriter> body)
        {
            var buffer = new MemoryStream();
            using (XmlWriter w = XmlWriter.Create(buffer, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
            {
                w.WriteStartElement("soap", "Envelope", SoapNamespace);
                w.WriteStartElement("soap", "Body", SoapNamespace);
                body(w);
                w.WriteEndDocument();
            }
            context.Response.StatusCode = status;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = buffer.Length;
            context.Response.OutputStream.Write(buffer.ToArray(), 0, (int)buffer.Length);
            context.Response.Close();
        }
    }
}
