/*
 * Acts as a SOAP client for the VideoAnalytics control endpoint of a single channel on a given
 * host and port. The constructor fixes the endpoint URL once. Every call then gets a fresh HTTP
 * request, and its message is serialized through XmlWriterNoDefaultNs, which rewrites element
 * prefixes and namespaces.
 */
namespace TelviRex.Services.VideoAnalytics
{
    using System;
    using System.Net;
    using System.Diagnostics;
    using System.Net.Sockets;
    using System.Xml.Serialization;
    using System.Web.Services.Protocols;

    using System.Security.Cryptography.X509Certificates;
    using System.Runtime.Remoting;
    using System.Runtime.Remoting.Messaging;
    using System.Runtime.Remoting.Services;
    using System.Runtime.Remoting.Channels;
    using System.Runtime.Remoting.Activation;
    using System.Runtime.Remoting.Proxies;
    using System.Runtime.Remoting.Metadata;
    using System.Runtime.Remoting.Metadata.W3cXsd2001;

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="VideoAnalyticsSoap", Namespace="urn:schemas-dranetia-com:service:VideoAnalytics:1")]
    public class VideoAnalytics : System.Web.Services.Protocols.SoapHttpClientProtocol {

        private const string servicename = "VideoAnalytics";

        public VideoAnalytics (string hostname, int port, uint channel_no)
        {
            // The path joins the service name and channel number; for example, channel_no 3 gives
            // "/control/VideoAnalytics-3".
            string path = string.Format("/control/{0}-{1}", servicename, channel_no);
            UriBuilder urlBuilder = new UriBuilder("http", hostname, port, path);
            this.Url = urlBuilder.ToString();
        }

        protected override System.Net.WebRequest GetWebRequest(System.Uri uri){
            // The cast to HttpWebRequest holds because the constructor always builds an http URL.
            HttpWebRequest req = (HttpWebRequest)base.GetWebRequest(uri);
            req.KeepAlive = false; //avoid connection re-use
            return req;
        }

        protected override System.Xml.XmlWriter GetWriterForMessage (System.Web.Services.Protocols.SoapClientMessage message, int bufferSize)
        {
            // Small buffer sizes are raised to a floor of 512, so a requested size of 100 becomes
            // 512.
            if (bufferSize < 512)
            {
                bufferSize = 512;
            }
            // Uses RequestEncoding when it is set, and otherwise UTF-8 without a byte-order mark.
            return new XmlWriterNoDefaultNs((new System.IO.StreamWriter (message.Stream, (this.RequestEncoding != null) ? this.RequestEncoding :
                new System.Text.UTF8Encoding(false), bufferSize)));
        }

    }
}
