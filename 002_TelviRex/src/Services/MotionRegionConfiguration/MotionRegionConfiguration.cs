namespace TelviRex.Services.MotionRegionConfiguration {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="MotionRegionConfiguration", Namespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1")]
    public class MotionRegionConfiguration : RenvetecProxyBase {
        
        private System.Threading.SendOrPostCallback GetRegionListOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetRegionConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetRegionConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback ClearRegionOperationCompleted;
        
        /// <remarks/>
        public event GetRegionListCompletedEventHandler GetRegionListCompleted;
        
        /// <remarks/>
        public event GetRegionConfigurationCompletedEventHandler GetRegionConfigurationCompleted;
        
        /// <remarks/>
        public event SetRegionConfigurationCompletedEventHandler SetRegionConfigurationCompleted;
        
        /// <remarks/>
        public event ClearRegionCompletedEventHandler ClearRegionCompleted;        
        
        public MotionRegionConfiguration(string hostName, int port, UInt32 channelNumber): base(hostName, port, channelNumber)
        {
        }

        protected override string GetServiceName()
        {
            return "MotionRegionConfiguration";
        }

        public MotionRegionConfiguration() {
            this.Url = "http://localhost:49152/control/MotionRegionConfiguration-1";
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionRegionConfiguration:1#GetRegionList", RequestNamespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("regionElement", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=false)]
        [return: System.Xml.Serialization.XmlArrayAttribute("regionList", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RegionElement[] GetRegionList() {
            object[] results = this.Invoke("GetRegionList", new object[0]);
            return ((RegionElement[])(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetRegionList(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetRegionList", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public RegionElement[] EndGetRegionList(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RegionElement[])(results[0]));
        }
        
        /// <remarks/>
        public void GetRegionListAsync() {
            this.GetRegionListAsync(null);
        }
        
        /// <remarks/>
        public void GetRegionListAsync(object userState) {
            if ((this.GetRegionListOperationCompleted == null)) {
                this.GetRegionListOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetRegionListOperationCompleted);
            }
            this.InvokeAsync("GetRegionList", new object[0], this.GetRegionListOperationCompleted, userState);
        }
        
        private void OnGetRegionListOperationCompleted(object arg) {
            if ((this.GetRegionListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetRegionListCompleted(this, new GetRegionListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionRegionConfiguration:1#GetRegionConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("result", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Region GetRegionConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int id) {
            object[] results = this.Invoke("GetRegionConfiguration", new object[] {
                        id});
            return ((Region)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetRegionConfiguration(int id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetRegionConfiguration", new object[] {
                        id}, callback, asyncState);
        }
        
        /// <remarks/>
        public Region EndGetRegionConfiguration(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Region)(results[0]));
        }
        
        /// <remarks/>
        public void GetRegionConfigurationAsync(int id) {
            this.GetRegionConfigurationAsync(id, null);
        }
        
        /// <remarks/>
        public void GetRegionConfigurationAsync(int id, object userState) {
            if ((this.GetRegionConfigurationOperationCompleted == null)) {
                this.GetRegionConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetRegionConfigurationOperationCompleted);
            }
            this.InvokeAsync("GetRegionConfiguration", new object[] {
                        id}, this.GetRegionConfigurationOperationCompleted, userState);
        }
        
        private void OnGetRegionConfigurationOperationCompleted(object arg) {
            if ((this.GetRegionConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetRegionConfigurationCompleted(this, new GetRegionConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionRegionConfiguration:1#SetRegionConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetRegionConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int id, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Region region) {
            this.Invoke("SetRegionConfiguration", new object[] {
                        id,
                        region});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetRegionConfiguration(int id, Region region, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetRegionConfiguration", new object[] {
                        id,
                        region}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndSetRegionConfiguration(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void SetRegionConfigurationAsync(int id, Region region) {
            this.SetRegionConfigurationAsync(id, region, null);
        }
        
        /// <remarks/>
        public void SetRegionConfigurationAsync(int id, Region region, object userState) {
            if ((this.SetRegionConfigurationOperationCompleted == null)) {
                this.SetRegionConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetRegionConfigurationOperationCompleted);
            }
            this.InvokeAsync("SetRegionConfiguration", new object[] {
                        id,
                        region}, this.SetRegionConfigurationOperationCompleted, userState);
        }
        
        private void OnSetRegionConfigurationOperationCompleted(object arg) {
            if ((this.SetRegionConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetRegionConfigurationCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionRegionConfiguration:1#ClearRegion", RequestNamespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionRegionConfiguration:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ClearRegion([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int id) {
            this.Invoke("ClearRegion", new object[] {
                        id});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginClearRegion(int id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ClearRegion", new object[] {
                        id}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndClearRegion(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void ClearRegionAsync(int id) {
            this.ClearRegionAsync(id, null);
        }
        
        /// <remarks/>
        public void ClearRegionAsync(int id, object userState) {
            if ((this.ClearRegionOperationCompleted == null)) {
                this.ClearRegionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnClearRegionOperationCompleted);
            }
            this.InvokeAsync("ClearRegion", new object[] {
                        id}, this.ClearRegionOperationCompleted, userState);
        }
        
        private void OnClearRegionOperationCompleted(object arg) {
            if ((this.ClearRegionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ClearRegionCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }        

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetRegionListCompletedEventHandler(object sender, GetRegionListCompletedEventArgs e);
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetRegionConfigurationCompletedEventHandler(object sender, GetRegionConfigurationCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void SetRegionConfigurationCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void ClearRegionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
}
