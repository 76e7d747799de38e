namespace TelviRex
{
    using System;
    using System.Net;

    /// <summary>
    /// The base of the device's SOAP clients: each service of a channel answers at
    /// "http://host:port/control/&lt;Service&gt;-&lt;channel&gt;", and requests are written through
    /// RenvetecSoapXmlWriter on a new connection each time.
    /// </summary>
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public abstract class RenvetecProxyBase : System.Web.Services.Protocols.SoapHttpClientProtocol
    {
        protected RenvetecProxyBase()
        {
        }

        protected RenvetecProxyBase(string hostName, int port, uint channelNumber)
        {
            string path = string.Format("/control/{0}-{1}", GetServiceName(), channelNumber);
            this.Url = new UriBuilder("http", hostName, port, path).ToString();
        }

        /// <summary>The service's name in its control URL.</summary>
        protected abstract string GetServiceName();

        protected override WebRequest GetWebRequest(Uri uri)
        {
            HttpWebRequest request = (HttpWebRequest)base.GetWebRequest(uri);
            request.KeepAlive = false;
            return request;
        }

        protected override System.Xml.XmlWriter GetWriterForMessage(System.Web.Services.Protocols.SoapClientMessage message, int bufferSize)
        {
            if (bufferSize < 512)
            {
                bufferSize = 512;
            }
            return new RenvetecSoapXmlWriter(new System.IO.StreamWriter(message.Stream,
                (this.RequestEncoding != null) ? this.RequestEncoding : new System.Text.UTF8Encoding(false), bufferSize));
        }
    }
}
