/*
 * Rewrites element prefixes as SOAP XML is written: elements in namespaces starting with the
 * service URN get prefix "u", while elements whose local names start with evHeader, userID or UCN
 * get neither prefix nor namespace.
 */
namespace TelviRex
{
    public class RenvetecSoapXmlWriter : System.Xml.XmlTextWriter
    {
        public RenvetecSoapXmlWriter(System.IO.StreamWriter sw)
            : base(sw)
        {

        }

        public override void WriteStartElement(string prefix, string localName, string ns)
        {
            if (ns != null && ns.StartsWith("urn:schemas-dranetia-com:service"))
            {
                prefix = "u";
            }

            // Runs after the namespace rule, so these names drop the "u" prefix too.
            if (localName.StartsWith("evHeader"))
            {
                prefix = null;
                ns = null;
            }

            if (localName.StartsWith("userID"))
            {
                prefix = null;
                ns = null;
            }
            if (localName.StartsWith("UCN"))
            {
                prefix = null;
                ns = null;
            }

            base.WriteStartElement(prefix, localName, ns);
        }
    }
}
