using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;

namespace Maximizer.ReportingServices.Extension
{
    /// <summary>
    /// SOAP client proxy (wsdl.exe shape) of the authentication web service
    /// (Services/AuthenticationService.asmx of the web access site), with the one operation the
    /// setup uses to check that the service answers.
    /// </summary>
    [WebServiceBinding(Name = "AuthenticationServiceSoap", Namespace = "http://tempuri.org/")]
    public class AuthenticationService : SoapHttpClientProtocol
    {
        public AuthenticationService(string url)
        {
            this.Url = url;
        }

        [SoapDocumentMethod("http://tempuri.org/GetAddressBooks", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] GetAddressBooks()
        {
            object[] results = this.Invoke("GetAddressBooks", new object[0]);
            return (string[])results[0];
        }
    }
}
