/*
 * Reads the current request's referrer, user agent, client IP address and Host header anew on
 * every access from WCF's per-operation context; outside an operation that context is null, so the
 * getters throw there.
 */
using System.Net;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Web;

namespace CYNONOR.Web
{
    /// <summary>
    /// What is known of the client of the current request.
    /// </summary>
    public interface IClientEnvironment
    {
        string Referrer { get; }
        string UserAgent { get; }
        string IPAddress { get; }
        string HostName { get; }
    }

    /// <summary>
    /// Reads the client environment from the current WCF request.
    /// </summary>
    public class ServiceClientEnvironment : IClientEnvironment
    {
        private static WebHeaderCollection Headers
        {
            get { return WebOperationContext.Current.IncomingRequest.Headers; }
        }

        public string Referrer
        {
            // A header the request does not carry gives null, here and in the other header
            // getters.
            get { return Headers[HttpRequestHeader.Referer]; }
        }

        public string UserAgent
        {
            get { return Headers[HttpRequestHeader.UserAgent]; }
        }

        public string IPAddress
        {
            get
            {
                // The property comes from the host on .NET and from RemoteEndpointInspector on
                // Mono; a value of another type gives a null address.
                var endpoint = OperationContext.Current.IncomingMessageProperties[RemoteEndpointMessageProperty.Name] as RemoteEndpointMessageProperty;
                return endpoint?.Address;
            }
        }

        public string HostName
        {
            // This is the Host header the client sent, that is, the server name it addressed, not
            // a name looked up for the client.
            get { return Headers[HttpRequestHeader.Host]; }
        }
    }
}
