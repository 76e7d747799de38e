namespace TelviRex.Services.DiagnosticReporting
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DiagnosticReporting:1")]
    public partial class PDDiagQuery {
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="urn:schemas-dranetia-com:service:DiagnosticReporting:1")]
    public partial class RequestEntriesEntry {
    }
}
