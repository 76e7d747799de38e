namespace TelviRex.Services.MonitorConfiguration
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    
    
    [GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="MonitorConfiguration", Namespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1")]
    public class MonitorConfiguration : RenvetecProxyBase {
        
        private System.Threading.SendOrPostCallback GetMonitorConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetMonitorConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetChannelConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetChannelConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback ResetConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetActiveChannelOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetActiveChannelOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLayoutOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetLayoutOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetVolumeOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetVolumeOperationCompleted;
        
        private System.Threading.SendOrPostCallback ClearAlertOperationCompleted;
        
        private System.Threading.SendOrPostCallback IdentifyOperationCompleted;
        
        public event GetMonitorConfigurationCompletedEventHandler GetMonitorConfigurationCompleted;
        
        public event SetMonitorConfigurationCompletedEventHandler SetMonitorConfigurationCompleted;
        
        public event GetChannelConfigurationCompletedEventHandler GetChannelConfigurationCompleted;
        
        public event SetChannelConfigurationCompletedEventHandler SetChannelConfigurationCompleted;
        
        public event ResetConfigurationCompletedEventHandler ResetConfigurationCompleted;
        
        public event GetActiveChannelCompletedEventHandler GetActiveChannelCompleted;
        
        public event SetActiveChannelCompletedEventHandler SetActiveChannelCompleted;
        
        public event GetLayoutCompletedEventHandler GetLayoutCompleted;
        
        public event SetLayoutCompletedEventHandler SetLayoutCompleted;
        
        public event GetVolumeCompletedEventHandler GetVolumeCompleted;
        
        public event SetVolumeCompletedEventHandler SetVolumeCompleted;
        
        public event ClearAlertCompletedEventHandler ClearAlertCompleted;
        
        public event IdentifyCompletedEventHandler IdentifyCompleted;
        
        public MonitorConfiguration(string hostName, int port, uint channelNumber): base(hostName, port, channelNumber) {
        }

        protected override string GetServiceName()
        {
            return "MonitorConfiguration";
        }

        public MonitorConfiguration() {
            this.Url = "http://localhost:49152/control/MonitorConfiguration-1";
        }

        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#GetMonitorConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("monitorConfig", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public MonitorConfig GetMonitorConfiguration() {
            object[] results = this.Invoke("GetMonitorConfiguration", new object[0]);
            return ((MonitorConfig)(results[0]));
        }
        
        public System.IAsyncResult BeginGetMonitorConfiguration(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetMonitorConfiguration", new object[0], callback, asyncState);
        }
        
        public MonitorConfig EndGetMonitorConfiguration(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((MonitorConfig)(results[0]));
        }
        
        public void GetMonitorConfigurationAsync() {
            this.GetMonitorConfigurationAsync(null);
        }
        
        public void GetMonitorConfigurationAsync(object userState) {
            if ((this.GetMonitorConfigurationOperationCompleted == null)) {
                this.GetMonitorConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetMonitorConfigurationOperationCompleted);
            }
            this.InvokeAsync("GetMonitorConfiguration", new object[0], this.GetMonitorConfigurationOperationCompleted, userState);
        }
        
        private void OnGetMonitorConfigurationOperationCompleted(object arg) {
            if ((this.GetMonitorConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetMonitorConfigurationCompleted(this, new GetMonitorConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#SetMonitorConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetMonitorConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] MonitorConfig monitorConfig) {
            this.Invoke("SetMonitorConfiguration", new object[] {
                        monitorConfig});
        }
        
        public System.IAsyncResult BeginSetMonitorConfiguration(MonitorConfig monitorConfig, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetMonitorConfiguration", new object[] {
                        monitorConfig}, callback, asyncState);
        }
        
        public void EndSetMonitorConfiguration(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void SetMonitorConfigurationAsync(MonitorConfig monitorConfig) {
            this.SetMonitorConfigurationAsync(monitorConfig, null);
        }
        
        public void SetMonitorConfigurationAsync(MonitorConfig monitorConfig, object userState) {
            if ((this.SetMonitorConfigurationOperationCompleted == null)) {
                this.SetMonitorConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetMonitorConfigurationOperationCompleted);
            }
            this.InvokeAsync("SetMonitorConfiguration", new object[] {
                        monitorConfig}, this.SetMonitorConfigurationOperationCompleted, userState);
        }
        
        private void OnSetMonitorConfigurationOperationCompleted(object arg) {
            if ((this.SetMonitorConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetMonitorConfigurationCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#GetChannelConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("channelConfig", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ChannelConfig GetChannelConfiguration() {
            object[] results = this.Invoke("GetChannelConfiguration", new object[0]);
            return ((ChannelConfig)(results[0]));
        }
        
        public System.IAsyncResult BeginGetChannelConfiguration(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetChannelConfiguration", new object[0], callback, asyncState);
        }
        
        public ChannelConfig EndGetChannelConfiguration(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ChannelConfig)(results[0]));
        }
        
        public void GetChannelConfigurationAsync() {
            this.GetChannelConfigurationAsync(null);
        }
        
        public void GetChannelConfigurationAsync(object userState) {
            if ((this.GetChannelConfigurationOperationCompleted == null)) {
                this.GetChannelConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetChannelConfigurationOperationCompleted);
            }
            this.InvokeAsync("GetChannelConfiguration", new object[0], this.GetChannelConfigurationOperationCompleted, userState);
        }
        
        private void OnGetChannelConfigurationOperationCompleted(object arg) {
            if ((this.GetChannelConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetChannelConfigurationCompleted(this, new GetChannelConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#SetChannelConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetChannelConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ChannelConfig channelConfig) {
            this.Invoke("SetChannelConfiguration", new object[] {
                        channelConfig});
        }
        
        public System.IAsyncResult BeginSetChannelConfiguration(ChannelConfig channelConfig, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetChannelConfiguration", new object[] {
                        channelConfig}, callback, asyncState);
        }
        
        public void EndSetChannelConfiguration(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void SetChannelConfigurationAsync(ChannelConfig channelConfig) {
            this.SetChannelConfigurationAsync(channelConfig, null);
        }
        
        public void SetChannelConfigurationAsync(ChannelConfig channelConfig, object userState) {
            if ((this.SetChannelConfigurationOperationCompleted == null)) {
                this.SetChannelConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetChannelConfigurationOperationCompleted);
            }
            this.InvokeAsync("SetChannelConfiguration", new object[] {
                        channelConfig}, this.SetChannelConfigurationOperationCompleted, userState);
        }
        
        private void OnSetChannelConfigurationOperationCompleted(object arg) {
            if ((this.SetChannelConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetChannelConfigurationCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#ResetConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ResetConfiguration() {
            this.Invoke("ResetConfiguration", new object[0]);
        }
        
        public System.IAsyncResult BeginResetConfiguration(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ResetConfiguration", new object[0], callback, asyncState);
        }
        
        public void EndResetConfiguration(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void ResetConfigurationAsync() {
            this.ResetConfigurationAsync(null);
        }
        
        public void ResetConfigurationAsync(object userState) {
            if ((this.ResetConfigurationOperationCompleted == null)) {
                this.ResetConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnResetConfigurationOperationCompleted);
            }
            this.InvokeAsync("ResetConfiguration", new object[0], this.ResetConfigurationOperationCompleted, userState);
        }
        
        private void OnResetConfigurationOperationCompleted(object arg) {
            if ((this.ResetConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ResetConfigurationCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#GetActiveChannel", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("activeChannel", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetActiveChannel() {
            object[] results = this.Invoke("GetActiveChannel", new object[0]);
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginGetActiveChannel(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetActiveChannel", new object[0], callback, asyncState);
        }
        
        public int EndGetActiveChannel(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void GetActiveChannelAsync() {
            this.GetActiveChannelAsync(null);
        }
        
        public void GetActiveChannelAsync(object userState) {
            if ((this.GetActiveChannelOperationCompleted == null)) {
                this.GetActiveChannelOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetActiveChannelOperationCompleted);
            }
            this.InvokeAsync("GetActiveChannel", new object[0], this.GetActiveChannelOperationCompleted, userState);
        }
        
        private void OnGetActiveChannelOperationCompleted(object arg) {
            if ((this.GetActiveChannelCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetActiveChannelCompleted(this, new GetActiveChannelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#SetActiveChannel", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetActiveChannel([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int activeChannel) {
            this.Invoke("SetActiveChannel", new object[] {
                        activeChannel});
        }
        
        public System.IAsyncResult BeginSetActiveChannel(int activeChannel, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetActiveChannel", new object[] {
                        activeChannel}, callback, asyncState);
        }
        
        public void EndSetActiveChannel(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void SetActiveChannelAsync(int activeChannel) {
            this.SetActiveChannelAsync(activeChannel, null);
        }
        
        public void SetActiveChannelAsync(int activeChannel, object userState) {
            if ((this.SetActiveChannelOperationCompleted == null)) {
                this.SetActiveChannelOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetActiveChannelOperationCompleted);
            }
            this.InvokeAsync("SetActiveChannel", new object[] {
                        activeChannel}, this.SetActiveChannelOperationCompleted, userState);
        }
        
        private void OnSetActiveChannelOperationCompleted(object arg) {
            if ((this.SetActiveChannelCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetActiveChannelCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#GetLayout", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("layout", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetLayout() {
            object[] results = this.Invoke("GetLayout", new object[0]);
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginGetLayout(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLayout", new object[0], callback, asyncState);
        }
        
        public int EndGetLayout(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void GetLayoutAsync() {
            this.GetLayoutAsync(null);
        }
        
        public void GetLayoutAsync(object userState) {
            if ((this.GetLayoutOperationCompleted == null)) {
                this.GetLayoutOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLayoutOperationCompleted);
            }
            this.InvokeAsync("GetLayout", new object[0], this.GetLayoutOperationCompleted, userState);
        }
        
        private void OnGetLayoutOperationCompleted(object arg) {
            if ((this.GetLayoutCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLayoutCompleted(this, new GetLayoutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#SetLayout", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetLayout([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int layout) {
            this.Invoke("SetLayout", new object[] {
                        layout});
        }
        
        public System.IAsyncResult BeginSetLayout(int layout, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetLayout", new object[] {
                        layout}, callback, asyncState);
        }
        
        public void EndSetLayout(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void SetLayoutAsync(int layout) {
            this.SetLayoutAsync(layout, null);
        }
        
        public void SetLayoutAsync(int layout, object userState) {
            if ((this.SetLayoutOperationCompleted == null)) {
                this.SetLayoutOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetLayoutOperationCompleted);
            }
            this.InvokeAsync("SetLayout", new object[] {
                        layout}, this.SetLayoutOperationCompleted, userState);
        }
        
        private void OnSetLayoutOperationCompleted(object arg) {
            if ((this.SetLayoutCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetLayoutCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#GetVolume", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("volume", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetVolume() {
            object[] results = this.Invoke("GetVolume", new object[0]);
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginGetVolume(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVolume", new object[0], callback, asyncState);
        }
        
        public int EndGetVolume(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        public void GetVolumeAsync() {
            this.GetVolumeAsync(null);
        }
        
        public void GetVolumeAsync(object userState) {
            if ((this.GetVolumeOperationCompleted == null)) {
                this.GetVolumeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetVolumeOperationCompleted);
            }
            this.InvokeAsync("GetVolume", new object[0], this.GetVolumeOperationCompleted, userState);
        }
        
        private void OnGetVolumeOperationCompleted(object arg) {
            if ((this.GetVolumeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetVolumeCompleted(this, new GetVolumeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#SetVolume", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetVolume([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int volume) {
            this.Invoke("SetVolume", new object[] {
                        volume});
        }
        
        public System.IAsyncResult BeginSetVolume(int volume, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetVolume", new object[] {
                        volume}, callback, asyncState);
        }
        
        public void EndSetVolume(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void SetVolumeAsync(int volume) {
            this.SetVolumeAsync(volume, null);
        }
        
        public void SetVolumeAsync(int volume, object userState) {
            if ((this.SetVolumeOperationCompleted == null)) {
                this.SetVolumeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetVolumeOperationCompleted);
            }
            this.InvokeAsync("SetVolume", new object[] {
                        volume}, this.SetVolumeOperationCompleted, userState);
        }
        
        private void OnSetVolumeOperationCompleted(object arg) {
            if ((this.SetVolumeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetVolumeCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#ClearAlert", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ClearAlert([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int channelId) {
            this.Invoke("ClearAlert", new object[] {
                        channelId});
        }
        
        public System.IAsyncResult BeginClearAlert(int channelId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ClearAlert", new object[] {
                        channelId}, callback, asyncState);
        }
        
        public void EndClearAlert(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void ClearAlertAsync(int channelId) {
            this.ClearAlertAsync(channelId, null);
        }
        
        public void ClearAlertAsync(int channelId, object userState) {
            if ((this.ClearAlertOperationCompleted == null)) {
                this.ClearAlertOperationCompleted = new System.Threading.SendOrPostCallback(this.OnClearAlertOperationCompleted);
            }
            this.InvokeAsync("ClearAlert", new object[] {
                        channelId}, this.ClearAlertOperationCompleted, userState);
        }
        
        private void OnClearAlertOperationCompleted(object arg) {
            if ((this.ClearAlertCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ClearAlertCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MonitorConfiguration:1#Identify", RequestNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MonitorConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("displayName", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Identify() {
            object[] results = this.Invoke("Identify", new object[0]);
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginIdentify(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Identify", new object[0], callback, asyncState);
        }
        
        public string EndIdentify(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void IdentifyAsync() {
            this.IdentifyAsync(null);
        }
        
        public void IdentifyAsync(object userState) {
            if ((this.IdentifyOperationCompleted == null)) {
                this.IdentifyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnIdentifyOperationCompleted);
            }
            this.InvokeAsync("Identify", new object[0], this.IdentifyOperationCompleted, userState);
        }
        
        private void OnIdentifyOperationCompleted(object arg) {
            if ((this.IdentifyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.IdentifyCompleted(this, new IdentifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
