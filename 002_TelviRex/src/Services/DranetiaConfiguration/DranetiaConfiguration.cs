namespace TelviRex.Services.DranetiaConfiguration {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="DranetiaConfiguration", Namespace="urn:schemas-dranetia-com:service:DranetiaConfiguration:1")]
    public class DranetiaConfiguration : RenvetecProxyBase {

        public DranetiaConfiguration(string hostName, int port, uint channelNumber) : base(hostName, port, channelNumber) {
        }

        protected override string GetServiceName() {
            return "DranetiaConfiguration";
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DranetiaConfiguration:1#GetModelNumber", RequestNamespace="urn:schemas-dranetia-com:service:DranetiaConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:DranetiaConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("modelNumber", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetModelNumber() {
            object[] results = this.Invoke("GetModelNumber", new object[] {});
            return ((string)(results[0]));
        }
    }

}
