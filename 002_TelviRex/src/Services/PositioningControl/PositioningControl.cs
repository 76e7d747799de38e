namespace TelviRex.Services.PositioningControl
{
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="PositioningControl", Namespace="urn:schemas-dranetia-com:service:PositioningControl:1")]
    public class PositioningControl : RenvetecProxyBase
    {
        private System.Threading.SendOrPostCallback GetPositionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPositionEventIntervalOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPositionLimitsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetVelocityOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetVelocityLimitsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetVelocityURLOperationCompleted;
        
        private System.Threading.SendOrPostCallback InitializePositionOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetPositionOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetPositionEventIntervalOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetPositionLimitsOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetVelocityOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetVelocityLimitsOperationCompleted;
        
        private System.Threading.SendOrPostCallback ViewObjectOperationCompleted;

        public PositioningControl(string hostName, int port, uint channelNumber)
            :
            base(hostName, port, channelNumber)
        {
        }

        protected override string GetServiceName()
        {
            return "PositioningControl";
        }

        /// <remarks/>
        public PositioningControl() {
            this.Url = "http://localhost:49152/control/PositioningControl-1";
        }

        /// <remarks/>
        public event GetPositionCompletedEventHandler GetPositionCompleted;
        
        /// <remarks/>
        public event GetPositionEventIntervalCompletedEventHandler GetPositionEventIntervalCompleted;
        
        /// <remarks/>
        public event GetPositionLimitsCompletedEventHandler GetPositionLimitsCompleted;
        
        /// <remarks/>
        public event GetVelocityCompletedEventHandler GetVelocityCompleted;
        
        /// <remarks/>
        public event GetVelocityLimitsCompletedEventHandler GetVelocityLimitsCompleted;
        
        /// <remarks/>
        public event GetVelocityURLCompletedEventHandler GetVelocityURLCompleted;
        
        /// <remarks/>
        public event InitializePositionCompletedEventHandler InitializePositionCompleted;
        
        /// <remarks/>
        public event SetPositionCompletedEventHandler SetPositionCompleted;
        
        /// <remarks/>
        public event SetPositionEventIntervalCompletedEventHandler SetPositionEventIntervalCompleted;
        
        /// <remarks/>
        public event SetPositionLimitsCompletedEventHandler SetPositionLimitsCompleted;
        
        /// <remarks/>
        public event SetVelocityCompletedEventHandler SetVelocityCompleted;
        
        /// <remarks/>
        public event SetVelocityLimitsCompletedEventHandler SetVelocityLimitsCompleted;
        
        /// <remarks/>
        public event ViewObjectCompletedEventHandler ViewObjectCompleted;
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#GetPosition", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("position", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Velocity GetPosition() {
            object[] results = this.Invoke("GetPosition", new object[0]);
            return ((Velocity)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPosition(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPosition", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public Velocity EndGetPosition(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Velocity)(results[0]));
        }
        
        /// <remarks/>
        public void GetPositionAsync() {
            this.GetPositionAsync(null);
        }
        
        /// <remarks/>
        public void GetPositionAsync(object userState) {
            if ((this.GetPositionOperationCompleted == null)) {
                this.GetPositionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPositionOperationCompleted);
            }
            this.InvokeAsync("GetPosition", new object[0], this.GetPositionOperationCompleted, userState);
        }
        
        private void OnGetPositionOperationCompleted(object arg) {
            if ((this.GetPositionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPositionCompleted(this, new GetPositionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#GetPositionEventInterval", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("positionEventInterval", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetPositionEventInterval() {
            object[] results = this.Invoke("GetPositionEventInterval", new object[0]);
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPositionEventInterval(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPositionEventInterval", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public string EndGetPositionEventInterval(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void GetPositionEventIntervalAsync() {
            this.GetPositionEventIntervalAsync(null);
        }
        
        /// <remarks/>
        public void GetPositionEventIntervalAsync(object userState) {
            if ((this.GetPositionEventIntervalOperationCompleted == null)) {
                this.GetPositionEventIntervalOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPositionEventIntervalOperationCompleted);
            }
            this.InvokeAsync("GetPositionEventInterval", new object[0], this.GetPositionEventIntervalOperationCompleted, userState);
        }
        
        private void OnGetPositionEventIntervalOperationCompleted(object arg) {
            if ((this.GetPositionEventIntervalCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPositionEventIntervalCompleted(this, new GetPositionEventIntervalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#GetPositionLimits", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("positionLimits", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public AxisLimits GetPositionLimits() {
            object[] results = this.Invoke("GetPositionLimits", new object[0]);
            return ((AxisLimits)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPositionLimits(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPositionLimits", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public AxisLimits EndGetPositionLimits(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((AxisLimits)(results[0]));
        }
        
        /// <remarks/>
        public void GetPositionLimitsAsync() {
            this.GetPositionLimitsAsync(null);
        }
        
        /// <remarks/>
        public void GetPositionLimitsAsync(object userState) {
            if ((this.GetPositionLimitsOperationCompleted == null)) {
                this.GetPositionLimitsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPositionLimitsOperationCompleted);
            }
            this.InvokeAsync("GetPositionLimits", new object[0], this.GetPositionLimitsOperationCompleted, userState);
        }
        
        private void OnGetPositionLimitsOperationCompleted(object arg) {
            if ((this.GetPositionLimitsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPositionLimitsCompleted(this, new GetPositionLimitsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#GetVelocity", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("velocity", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Velocity GetVelocity() {
            object[] results = this.Invoke("GetVelocity", new object[0]);
            return ((Velocity)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetVelocity(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVelocity", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public Velocity EndGetVelocity(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Velocity)(results[0]));
        }
        
        /// <remarks/>
        public void GetVelocityAsync() {
            this.GetVelocityAsync(null);
        }
        
        /// <remarks/>
        public void GetVelocityAsync(object userState) {
            if ((this.GetVelocityOperationCompleted == null)) {
                this.GetVelocityOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetVelocityOperationCompleted);
            }
            this.InvokeAsync("GetVelocity", new object[0], this.GetVelocityOperationCompleted, userState);
        }
        
        private void OnGetVelocityOperationCompleted(object arg) {
            if ((this.GetVelocityCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetVelocityCompleted(this, new GetVelocityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#GetVelocityLimits", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("velocityLimits", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public VelocityLimits GetVelocityLimits() {
            object[] results = this.Invoke("GetVelocityLimits", new object[0]);
            return ((VelocityLimits)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetVelocityLimits(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVelocityLimits", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public VelocityLimits EndGetVelocityLimits(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VelocityLimits)(results[0]));
        }
        
        /// <remarks/>
        public void GetVelocityLimitsAsync() {
            this.GetVelocityLimitsAsync(null);
        }
        
        /// <remarks/>
        public void GetVelocityLimitsAsync(object userState) {
            if ((this.GetVelocityLimitsOperationCompleted == null)) {
                this.GetVelocityLimitsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetVelocityLimitsOperationCompleted);
            }
            this.InvokeAsync("GetVelocityLimits", new object[0], this.GetVelocityLimitsOperationCompleted, userState);
        }
        
        private void OnGetVelocityLimitsOperationCompleted(object arg) {
            if ((this.GetVelocityLimitsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetVelocityLimitsCompleted(this, new GetVelocityLimitsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#GetVelocityURL", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("velocityURL", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GetVelocityURL() {
            object[] results = this.Invoke("GetVelocityURL", new object[0]);
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetVelocityURL(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVelocityURL", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public string EndGetVelocityURL(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void GetVelocityURLAsync() {
            this.GetVelocityURLAsync(null);
        }
        
        /// <remarks/>
        public void GetVelocityURLAsync(object userState) {
            if ((this.GetVelocityURLOperationCompleted == null)) {
                this.GetVelocityURLOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetVelocityURLOperationCompleted);
            }
            this.InvokeAsync("GetVelocityURL", new object[0], this.GetVelocityURLOperationCompleted, userState);
        }
        
        private void OnGetVelocityURLOperationCompleted(object arg) {
            if ((this.GetVelocityURLCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetVelocityURLCompleted(this, new GetVelocityURLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#InitializePosition", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void InitializePosition([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Velocity position) {
            this.Invoke("InitializePosition", new object[] {
                        position});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginInitializePosition(Velocity position, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("InitializePosition", new object[] {
                        position}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndInitializePosition(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void InitializePositionAsync(Velocity position) {
            this.InitializePositionAsync(position, null);
        }
        
        /// <remarks/>
        public void InitializePositionAsync(Velocity position, object userState) {
            if ((this.InitializePositionOperationCompleted == null)) {
                this.InitializePositionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializePositionOperationCompleted);
            }
            this.InvokeAsync("InitializePosition", new object[] {
                        position}, this.InitializePositionOperationCompleted, userState);
        }
        
        private void OnInitializePositionOperationCompleted(object arg) {
            if ((this.InitializePositionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InitializePositionCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#SetPosition", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetPosition([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Velocity position) {
            this.Invoke("SetPosition", new object[] {
                        position});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetPosition(Velocity position, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetPosition", new object[] {
                        position}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndSetPosition(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void SetPositionAsync(Velocity position) {
            this.SetPositionAsync(position, null);
        }
        
        /// <remarks/>
        public void SetPositionAsync(Velocity position, object userState) {
            if ((this.SetPositionOperationCompleted == null)) {
                this.SetPositionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetPositionOperationCompleted);
            }
            this.InvokeAsync("SetPosition", new object[] {
                        position}, this.SetPositionOperationCompleted, userState);
        }
        
        private void OnSetPositionOperationCompleted(object arg) {
            if ((this.SetPositionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetPositionCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#SetPositionEventInterval", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetPositionEventInterval([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string positionEventInterval) {
            this.Invoke("SetPositionEventInterval", new object[] {
                        positionEventInterval});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetPositionEventInterval(string positionEventInterval, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetPositionEventInterval", new object[] {
                        positionEventInterval}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndSetPositionEventInterval(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void SetPositionEventIntervalAsync(string positionEventInterval) {
            this.SetPositionEventIntervalAsync(positionEventInterval, null);
        }
        
        /// <remarks/>
        public void SetPositionEventIntervalAsync(string positionEventInterval, object userState) {
            if ((this.SetPositionEventIntervalOperationCompleted == null)) {
                this.SetPositionEventIntervalOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetPositionEventIntervalOperationCompleted);
            }
            this.InvokeAsync("SetPositionEventInterval", new object[] {
                        positionEventInterval}, this.SetPositionEventIntervalOperationCompleted, userState);
        }
        
        private void OnSetPositionEventIntervalOperationCompleted(object arg) {
            if ((this.SetPositionEventIntervalCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetPositionEventIntervalCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#SetPositionLimits", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetPositionLimits([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] AxisLimits positionLimits) {
            this.Invoke("SetPositionLimits", new object[] {
                        positionLimits});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetPositionLimits(AxisLimits positionLimits, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetPositionLimits", new object[] {
                        positionLimits}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndSetPositionLimits(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void SetPositionLimitsAsync(AxisLimits positionLimits) {
            this.SetPositionLimitsAsync(positionLimits, null);
        }
        
        /// <remarks/>
        public void SetPositionLimitsAsync(AxisLimits positionLimits, object userState) {
            if ((this.SetPositionLimitsOperationCompleted == null)) {
                this.SetPositionLimitsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetPositionLimitsOperationCompleted);
            }
            this.InvokeAsync("SetPositionLimits", new object[] {
                        positionLimits}, this.SetPositionLimitsOperationCompleted, userState);
        }
        
        private void OnSetPositionLimitsOperationCompleted(object arg) {
            if ((this.SetPositionLimitsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetPositionLimitsCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#SetVelocity", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetVelocity([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Velocity velocity) {
            this.Invoke("SetVelocity", new object[] {
                        velocity});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetVelocity(Velocity velocity, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetVelocity", new object[] {
                        velocity}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndSetVelocity(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void SetVelocityAsync(Velocity velocity) {
            this.SetVelocityAsync(velocity, null);
        }
        
        /// <remarks/>
        public void SetVelocityAsync(Velocity velocity, object userState) {
            if ((this.SetVelocityOperationCompleted == null)) {
                this.SetVelocityOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetVelocityOperationCompleted);
            }
            this.InvokeAsync("SetVelocity", new object[] {
                        velocity}, this.SetVelocityOperationCompleted, userState);
        }
        
        private void OnSetVelocityOperationCompleted(object arg) {
            if ((this.SetVelocityCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetVelocityCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#SetVelocityLimits", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetVelocityLimits([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] VelocityLimits velocityLimits) {
            this.Invoke("SetVelocityLimits", new object[] {
                        velocityLimits});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetVelocityLimits(VelocityLimits velocityLimits, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetVelocityLimits", new object[] {
                        velocityLimits}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndSetVelocityLimits(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void SetVelocityLimitsAsync(VelocityLimits velocityLimits) {
            this.SetVelocityLimitsAsync(velocityLimits, null);
        }
        
        /// <remarks/>
        public void SetVelocityLimitsAsync(VelocityLimits velocityLimits, object userState) {
            if ((this.SetVelocityLimitsOperationCompleted == null)) {
                this.SetVelocityLimitsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetVelocityLimitsOperationCompleted);
            }
            this.InvokeAsync("SetVelocityLimits", new object[] {
                        velocityLimits}, this.SetVelocityLimitsOperationCompleted, userState);
        }
        
        private void OnSetVelocityLimitsOperationCompleted(object arg) {
            if ((this.SetVelocityLimitsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetVelocityLimitsCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:PositioningControl:1#ViewObject", RequestNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:PositioningControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ViewObject([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Velocity position, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] uint radius) {
            this.Invoke("ViewObject", new object[] {
                        position,
                        radius});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginViewObject(Velocity position, uint radius, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ViewObject", new object[] {
                        position,
                        radius}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndViewObject(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void ViewObjectAsync(Velocity position, uint radius) {
            this.ViewObjectAsync(position, radius, null);
        }
        
        /// <remarks/>
        public void ViewObjectAsync(Velocity position, uint radius, object userState) {
            if ((this.ViewObjectOperationCompleted == null)) {
                this.ViewObjectOperationCompleted = new System.Threading.SendOrPostCallback(this.OnViewObjectOperationCompleted);
            }
            this.InvokeAsync("ViewObject", new object[] {
                        position,
                        radius}, this.ViewObjectOperationCompleted, userState);
        }
        
        private void OnViewObjectOperationCompleted(object arg) {
            if ((this.ViewObjectCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ViewObjectCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
