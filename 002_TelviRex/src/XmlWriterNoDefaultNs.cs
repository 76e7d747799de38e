/*
 * Rewrites element names during SOAP serialization so the service's elements use the prefix "u"
 * and selected header elements carry no namespace.
 */
namespace TelviRex
{
    using System;
    using System.IO;
    using System.Xml;

    public class XmlWriterNoDefaultNs : XmlTextWriter
    {
        public XmlWriterNoDefaultNs(StreamWriter sw)
            : base(sw)
        {
        }

        public override void WriteStartElement(string prefix, string localName, string ns)
        {
            // Any namespace starting with the service URN prefix is written with the prefix "u".
            if (ns != null && ns.StartsWith("urn:schemas-dranetia-com:service"))
            {
                prefix = "u";
            }
            // These checks run after the prefix step, so names starting with evHeader, userID or
            // UCN lose their prefix and namespace even when the service URN matched.
            if (localName.StartsWith("evHeader")) {
                prefix = null;
                ns = null;
            }
            if (localName.StartsWith("userID")) {
                prefix = null;
                ns = null;
            }
            if (localName.StartsWith("UCN")) {
                prefix = null;
                ns = null;
            }
            base.WriteStartElement(prefix, localName, ns);
        }
    }
}
