/*
 * SOAP client that asks the ArticleCode service for the data set of one article code, sending the
 * web service password with every call.
 */
using System.Data;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;

namespace PieceCounterConduit.KeywordWebServices
{
    /// <summary>
    /// Client of the ArticleCode SOAP web service, with the call that the conduit makes.
    /// </summary>
    [WebServiceBinding(Name = "ArticleCodeSoap", Namespace = ServiceNamespace)]
    public class ArticleCode : SoapHttpClientProtocol
    {
        private const string ServiceNamespace = "http://tempuri.org/FabricareManager/ArticleCode";

        [SoapDocumentMethod(ServiceNamespace + "/LookupArticleCode", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace,
            Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public DataSet LookupArticleCode(string WebServicePassword, string ArticleCode)
        {
            // Invoke returns the response's values in an array whose first element is the method's
            // result, cast here to the DataSet the service sends.
            return (DataSet)Invoke("LookupArticleCode", new object[] { WebServicePassword, ArticleCode })[0];
        }
    }
}
