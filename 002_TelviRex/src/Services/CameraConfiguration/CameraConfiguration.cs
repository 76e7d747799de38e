namespace TelviRex.Services.CameraConfiguration {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="CameraConfiguration", Namespace="urn:schemas-dranetia-com:service:CameraConfiguration:1")]
    public class CameraConfiguration : RenvetecProxyBase {

        public CameraConfiguration(string hostName, int port, uint channelNumber) : base(hostName, port, channelNumber) {
        }

        protected override string GetServiceName() {
            return "CameraConfiguration";
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:CameraConfiguration:1#GetConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:CameraConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:CameraConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("cameraConfig", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public CameraConfig GetConfiguration() {
            object[] results = this.Invoke("GetConfiguration", new object[] {});
            return ((CameraConfig)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:CameraConfiguration:1#SetConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:CameraConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:CameraConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] CameraConfig cameraConfig) {
            this.Invoke("SetConfiguration", new object[] {cameraConfig});
        }
    }

}
namespace TelviRex.Services.CameraConfiguration {

    /// <summary>A camera's configuration: its video quality, whether that quality is local, and its video pair.</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:CameraConfiguration:1")]
    public partial class CameraConfig {

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public CameraConfigVideoQuality videoQuality;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int localQuality;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public VideoPair videopair;
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="urn:schemas-dranetia-com:service:CameraConfiguration:1")]
    public partial class CameraConfigVideoQuality {

        [System.Xml.Serialization.XmlTextAttribute()]
        public string Value;
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:CameraConfiguration:1")]
    public partial class VideoPair {
    }
}
