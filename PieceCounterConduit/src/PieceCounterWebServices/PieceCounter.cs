/*
 * SOAP client for the PieceCounter service. ValidateCustomer checks the conduit's account and
 * customer code. ProcessRequest sends a counter's packet with that same account and returns the
 * service's answer as a DataSet.
 */
using System.Data;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace PieceCounterConduit.PieceCounterWebServices
{
    /// <summary>
    /// Client of the PieceCounter SOAP web service, with the calls that the conduit makes.
    /// </summary>
    [WebServiceBinding(Name = "PieceCounterSoap", Namespace = ServiceNamespace)]
    public class PieceCounter : SoapHttpClientProtocol
    {
        private const string ServiceNamespace = "http://tempuri.org/PcCntrWebSrv/PieceCounter";

        [SoapDocumentMethod(ServiceNamespace + "/ValidateCustomer", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace,
            Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool ValidateCustomer(string ConduitUserName, string ConduitPassword, string CustomerCode)
        {
            // The first element of Invoke's result array is the method's return value.
            return (bool)Invoke("ValidateCustomer", new object[] { ConduitUserName, ConduitPassword, CustomerCode })[0];
        }

        [SoapDocumentMethod(ServiceNamespace + "/ProcessRequest", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace,
            Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public DataSet ProcessRequest(string ConduitUserName, string ConduitPassword, string CustomerCode,
            [XmlElement(DataType = "base64Binary")] byte[] DataPacket)
        {
            // The byte array travels as base64 text in the DataPacket element, as the XmlElement
            // DataType declares. A SOAP fault from the service makes Invoke throw instead of
            // returning.
            return (DataSet)Invoke("ProcessRequest", new object[] { ConduitUserName, ConduitPassword, CustomerCode, DataPacket })[0];
        }
    }
}
