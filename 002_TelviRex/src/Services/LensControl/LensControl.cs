namespace TelviRex.Services.LensControl {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="LensControl", Namespace="urn:schemas-dranetia-com:service:LensControl:1")]
    public class LensControl : RenvetecProxyBase {

        public LensControl(string hostName, int port, uint channelNumber) : base(hostName, port, channelNumber) {
        }

        protected override string GetServiceName() {
            return "LensControl";
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#AutoIris", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void AutoIris([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] bool onOff) {
            this.Invoke("AutoIris", new object[] {onOff});
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#Iris", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void Iris([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] uint iris) {
            this.Invoke("Iris", new object[] {iris});
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#Zoom", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void Zoom([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] uint zoom) {
            this.Invoke("Zoom", new object[] {zoom});
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#AutoFocus", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void AutoFocus([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] bool onOff) {
            this.Invoke("AutoFocus", new object[] {onOff});
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#Focus", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void Focus([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] uint focus) {
            this.Invoke("Focus", new object[] {focus});
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#GetMag", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("magnification", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public uint GetMag() {
            object[] results = this.Invoke("GetMag", new object[] {});
            return ((uint)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#GetMaxMag", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("magnification", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public uint GetMaxMag() {
            object[] results = this.Invoke("GetMaxMag", new object[] {});
            return ((uint)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#GetMaxAOV", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("angleOfView", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public uint GetMaxAOV() {
            object[] results = this.Invoke("GetMaxAOV", new object[] {});
            return ((uint)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#GetMaxDigitalMag", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("magnification", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public uint GetMaxDigitalMag() {
            object[] results = this.Invoke("GetMaxDigitalMag", new object[] {});
            return ((uint)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#GetMaxOpticalMag", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("magnification", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public uint GetMaxOpticalMag() {
            object[] results = this.Invoke("GetMaxOpticalMag", new object[] {});
            return ((uint)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#SetMag", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetMag([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] uint magnification) {
            this.Invoke("SetMag", new object[] {magnification});
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:LensControl:1#SetMaxMag", RequestNamespace="urn:schemas-dranetia-com:service:LensControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:LensControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetMaxMag([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] uint magnification) {
            this.Invoke("SetMaxMag", new object[] {magnification});
        }
    }

}
