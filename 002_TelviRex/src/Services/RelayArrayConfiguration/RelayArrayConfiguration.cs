namespace TelviRex.Services.RelayArrayConfiguration {
    

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="RelayArrayConfiguration", Namespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1")]
    public class RelayArrayConfiguration : RenvetecProxyBase {
        
        private System.Threading.SendOrPostCallback GetArraySizeOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetRelayStatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback ResetConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback TriggerRelayOperationCompleted;
        
        public RelayArrayConfiguration(string hostName, int port, uint channelNumber) :
            base(hostName, port, channelNumber) {
        }

        protected override string GetServiceName()
        {
            return "RelayArrayConfiguration";
        }

        public RelayArrayConfiguration() {
            this.Url = "http://localhost:49152/control/RelayArrayConfiguration-1";
        }
        
        public event GetArraySizeCompletedEventHandler GetArraySizeCompleted;
        
        public event GetConfigurationCompletedEventHandler GetConfigurationCompleted;
        
        public event GetRelayStatesCompletedEventHandler GetRelayStatesCompleted;
        
        public event ResetConfigurationCompletedEventHandler ResetConfigurationCompleted;
        
        public event SetConfigurationCompletedEventHandler SetConfigurationCompleted;
        
        public event TriggerRelayCompletedEventHandler TriggerRelayCompleted;
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:RelayArrayConfiguration:1#GetArraySize", RequestNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("size", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetArraySize() {
            object[] results = this.Invoke("GetArraySize", new object[0]);
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginGetArraySize(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetArraySize", new object[0], callback, asyncState);
        }
        
        public int EndGetArraySize(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void GetArraySizeAsync() {
            this.GetArraySizeAsync(null);
        }
        
        public void GetArraySizeAsync(object userState) {
            if ((this.GetArraySizeOperationCompleted == null)) {
                this.GetArraySizeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetArraySizeOperationCompleted);
            }
            this.InvokeAsync("GetArraySize", new object[0], this.GetArraySizeOperationCompleted, userState);
        }
        
        private void OnGetArraySizeOperationCompleted(object arg) {
            if ((this.GetArraySizeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetArraySizeCompleted(this, new GetArraySizeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:RelayArrayConfiguration:1#GetConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("relayConfig", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RelayConfig GetConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int relayID) {
            object[] results = this.Invoke("GetConfiguration", new object[] {
                        relayID});
            return ((RelayConfig)(results[0]));
        }
        
        public System.IAsyncResult BeginGetConfiguration(int relayID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetConfiguration", new object[] {
                        relayID}, callback, asyncState);
        }
        
        public RelayConfig EndGetConfiguration(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RelayConfig)(results[0]));
        }
        
        public void GetConfigurationAsync(int relayID) {
            this.GetConfigurationAsync(relayID, null);
        }
        
        public void GetConfigurationAsync(int relayID, object userState) {
            if ((this.GetConfigurationOperationCompleted == null)) {
                this.GetConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetConfigurationOperationCompleted);
            }
            this.InvokeAsync("GetConfiguration", new object[] {
                        relayID}, this.GetConfigurationOperationCompleted, userState);
        }
        
        private void OnGetConfigurationOperationCompleted(object arg) {
            if ((this.GetConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetConfigurationCompleted(this, new GetConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:RelayArrayConfiguration:1#GetRelayStates", RequestNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("relayStates", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RelayStates GetRelayStates() {
            object[] results = this.Invoke("GetRelayStates", new object[0]);
            return ((RelayStates)(results[0]));
        }
        
        public System.IAsyncResult BeginGetRelayStates(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetRelayStates", new object[0], callback, asyncState);
        }
        
        public RelayStates EndGetRelayStates(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RelayStates)(results[0]));
        }
        
        public void GetRelayStatesAsync() {
            this.GetRelayStatesAsync(null);
        }
        
        public void GetRelayStatesAsync(object userState) {
            if ((this.GetRelayStatesOperationCompleted == null)) {
                this.GetRelayStatesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetRelayStatesOperationCompleted);
            }
            this.InvokeAsync("GetRelayStates", new object[0], this.GetRelayStatesOperationCompleted, userState);
        }
        
        private void OnGetRelayStatesOperationCompleted(object arg) {
            if ((this.GetRelayStatesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetRelayStatesCompleted(this, new GetRelayStatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:RelayArrayConfiguration:1#ResetConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ResetConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int relayID) {
            this.Invoke("ResetConfiguration", new object[] {
                        relayID});
        }
        
        public System.IAsyncResult BeginResetConfiguration(int relayID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ResetConfiguration", new object[] {
                        relayID}, callback, asyncState);
        }
        
        public void EndResetConfiguration(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void ResetConfigurationAsync(int relayID) {
            this.ResetConfigurationAsync(relayID, null);
        }
        
        public void ResetConfigurationAsync(int relayID, object userState) {
            if ((this.ResetConfigurationOperationCompleted == null)) {
                this.ResetConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnResetConfigurationOperationCompleted);
            }
            this.InvokeAsync("ResetConfiguration", new object[] {
                        relayID}, this.ResetConfigurationOperationCompleted, userState);
        }
        
        private void OnResetConfigurationOperationCompleted(object arg) {
            if ((this.ResetConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ResetConfigurationCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:RelayArrayConfiguration:1#SetConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int relayID, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] RelayConfig relayConfig) {
            this.Invoke("SetConfiguration", new object[] {
                        relayID,
                        relayConfig});
        }
        
        public System.IAsyncResult BeginSetConfiguration(int relayID, RelayConfig relayConfig, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetConfiguration", new object[] {
                        relayID,
                        relayConfig}, callback, asyncState);
        }
        
        public void EndSetConfiguration(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void SetConfigurationAsync(int relayID, RelayConfig relayConfig) {
            this.SetConfigurationAsync(relayID, relayConfig, null);
        }
        
        public void SetConfigurationAsync(int relayID, RelayConfig relayConfig, object userState) {
            if ((this.SetConfigurationOperationCompleted == null)) {
                this.SetConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetConfigurationOperationCompleted);
            }
            this.InvokeAsync("SetConfiguration", new object[] {
                        relayID,
                        relayConfig}, this.SetConfigurationOperationCompleted, userState);
        }
        
        private void OnSetConfigurationOperationCompleted(object arg) {
            if ((this.SetConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetConfigurationCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:RelayArrayConfiguration:1#TriggerRelay", RequestNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:RelayArrayConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void TriggerRelay([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int relayID, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int mode, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] RelayConfig relayConfig) {
            this.Invoke("TriggerRelay", new object[] {
                        relayID,
                        mode,
                        relayConfig});
        }
        
        public System.IAsyncResult BeginTriggerRelay(int relayID, int mode, RelayConfig relayConfig, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("TriggerRelay", new object[] {
                        relayID,
                        mode,
                        relayConfig}, callback, asyncState);
        }
        
        public void EndTriggerRelay(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void TriggerRelayAsync(int relayID, int mode, RelayConfig relayConfig) {
            this.TriggerRelayAsync(relayID, mode, relayConfig, null);
        }
        
        public void TriggerRelayAsync(int relayID, int mode, RelayConfig relayConfig, object userState) {
            if ((this.TriggerRelayOperationCompleted == null)) {
                this.TriggerRelayOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTriggerRelayOperationCompleted);
            }
            this.InvokeAsync("TriggerRelay", new object[] {
                        relayID,
                        mode,
                        relayConfig}, this.TriggerRelayOperationCompleted, userState);
        }
        
        private void OnTriggerRelayOperationCompleted(object arg) {
            if ((this.TriggerRelayCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TriggerRelayCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
