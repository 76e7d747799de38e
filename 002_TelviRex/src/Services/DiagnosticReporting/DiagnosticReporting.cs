#pragma warning disable 1591

namespace TelviRex.Services.DiagnosticReporting {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;

    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="DiagnosticReporting", Namespace="urn:schemas-dranetia-com:service:DiagnosticReporting:1")]
    public class DiagnosticReporting : RenvetecProxyBase {

        private System.Threading.SendOrPostCallback GetPdDiagnosticsOperationCompleted;

        public event GetPdDiagnosticsCompletedEventHandler GetPdDiagnosticsCompleted;

        public DiagnosticReporting(string hostName, int port, uint channelNumber) : base(hostName, port, channelNumber)
        {
        }

        protected override string GetServiceName()
        {
            return "DiagnosticReporting";
        }

        public string[] Result { get; set; }

        public void GetDeviceState()
        {
            Result = new string[] { };
            try
            {
                PDDiagQuery query = new PDDiagQuery();
                var entry = new RequestEntriesEntry();
                Result = this.GetPdDiagnostics(query);
            }
            catch (SoapException)
            {

            }
        }

        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
        public DiagnosticReporting() {
            this.Url = "http://localhost:49152/control/DiagnosticReporting-1";
        }
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:DiagnosticReporting:1#GetPdDiagnostics", RequestNamespace="urn:schemas-dranetia-com:service:DiagnosticReporting:1", ResponseNamespace="urn:schemas-dranetia-com:service:DiagnosticReporting:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayAttribute("pdDiagnostics", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("pdDiag", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string[] GetPdDiagnostics([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] PDDiagQuery pdDiagQuery) {
            object[] results = this.Invoke("GetPdDiagnostics", new object[] {
                        pdDiagQuery});
            return ((string[])(results[0]));
        }
        
        [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
        public System.IAsyncResult BeginGetPdDiagnostics(PDDiagQuery pdDiagQuery, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPdDiagnostics", new object[] {
                        pdDiagQuery}, callback, asyncState);
        }
        
        [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
        public string[] EndGetPdDiagnostics(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string[])(results[0]));
        }
        
        [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
        public void GetPdDiagnosticsAsync(PDDiagQuery pdDiagQuery) {
            this.GetPdDiagnosticsAsync(pdDiagQuery, null);
        }
        
        [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
        public void GetPdDiagnosticsAsync(PDDiagQuery pdDiagQuery, object userState) {
            if ((this.GetPdDiagnosticsOperationCompleted == null)) {
                this.GetPdDiagnosticsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPdDiagnosticsOperationCompleted);
            }
            this.InvokeAsync("GetPdDiagnostics", new object[] {
                        pdDiagQuery}, this.GetPdDiagnosticsOperationCompleted, userState);
        }
        
        private void OnGetPdDiagnosticsOperationCompleted(object arg) {
            if ((this.GetPdDiagnosticsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPdDiagnosticsCompleted(this, new GetPdDiagnosticsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}

#pragma warning restore 1591
