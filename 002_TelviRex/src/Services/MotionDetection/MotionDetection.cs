namespace TelviRex.Services.MotionDetection
{
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;


    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="MotionDetectionSOAP", Namespace="urn:schemas-dranetia-com:service:MotionDetection:1")]
    public class MotionDetection : RenvetecProxyBase 
    {

        private System.Threading.SendOrPostCallback GetMDRegionsOperationCompleted;

        private System.Threading.SendOrPostCallback SetMDRegionsOperationCompleted;

        private System.Threading.SendOrPostCallback ClearMDRegionsOperationCompleted;

        private System.Threading.SendOrPostCallback GetAlarmStateOperationCompleted;

        private System.Threading.SendOrPostCallback SetMDConfigurationOperationCompleted;

        private System.Threading.SendOrPostCallback GetMDConfigurationOperationCompleted;

        private System.Threading.SendOrPostCallback ResetMDConfigurationOperationCompleted;

        private System.Threading.SendOrPostCallback GetGridSizeOperationCompleted;

        private System.Threading.SendOrPostCallback GetMaxSensitivityOperationCompleted;

        private System.Threading.SendOrPostCallback GetMaxRegionsOperationCompleted;

        private System.Threading.SendOrPostCallback GetEnabledOperationCompleted;

        private System.Threading.SendOrPostCallback SetEnabledOperationCompleted;

        public event GetMDRegionsCompletedEventHandler GetMDRegionsCompleted;

        public event SetMDRegionsCompletedEventHandler SetMDRegionsCompleted;

        public event ClearMDRegionsCompletedEventHandler ClearMDRegionsCompleted;

        public event GetAlarmStateCompletedEventHandler GetAlarmStateCompleted;

        public event SetMDConfigurationCompletedEventHandler SetMDConfigurationCompleted;

        public event GetMDConfigurationCompletedEventHandler GetMDConfigurationCompleted;

        public event ResetMDConfigurationCompletedEventHandler ResetMDConfigurationCompleted;

        public event GetGridSizeCompletedEventHandler GetGridSizeCompleted;

        public event GetMaxSensitivityCompletedEventHandler GetMaxSensitivityCompleted;

        public event GetMaxRegionsCompletedEventHandler GetMaxRegionsCompleted;

        public event GetEnabledCompletedEventHandler GetEnabledCompleted;

        public event SetEnabledCompletedEventHandler SetEnabledCompleted;
        
        #region Constructors

        public MotionDetection(string hostName, int port, uint channelNumber) 
                : base(hostName, port, channelNumber)
        {
        }

        public MotionDetection() 
        {
            this.Url = "http://localhost:49152/control/MotionDetection-1";
        }

        /// <summary>
        ///   Gets The service name.</summary>
        ///
        /// <returns>
        ///   The service name.</returns>
        protected override string GetServiceName()
        {
            return "MotionDetection";
        }

        #endregion

        #region HelperMethods

        public Region[] GetMDRegions()
        {
            int asyncId = 0;
            bool asyncIdSpecified = false;

            return this.GetMDRegions(ref asyncId, ref asyncIdSpecified);
        }

        public void SetMDRegions(Region[] regionList)
        {
            int asyncId = 0;
            bool asyncIdSpecified = false;
            
            this.SetMDRegions(regionList, ref asyncId, ref asyncIdSpecified);
        }

        public void GetGridSize(out int rows, out int cols)
        {
            int asyncId = 0;
            bool asyncIdSpecified = false;
            rows = this.GetGridSize(ref asyncId, ref asyncIdSpecified, out cols);
        }

        public int GetMaxSensitivity()
        {
            int asyncId = 0;
            bool asyncIdSpecified = false;

            return this.GetMaxSensitivity(ref asyncId, ref asyncIdSpecified);
        }
        
        #endregion

        #region GetMDRegions

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#GetMDRegions", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArrayItemAttribute("region", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=false)]
        [return: System.Xml.Serialization.XmlArrayAttribute("regionList", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Region[] GetMDRegions([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("GetMDRegions", new object[] {
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((Region[])(results[0]));
        }

        public System.IAsyncResult BeginGetMDRegions(int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetMDRegions", new object[] {
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        public Region[] EndGetMDRegions(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((Region[])(results[0]));
        }

        public void GetMDRegionsAsync(int asyncId, bool asyncIdSpecified) {
            this.GetMDRegionsAsync(asyncId, asyncIdSpecified, null);
        }
        
        public void GetMDRegionsAsync(int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.GetMDRegionsOperationCompleted == null)) {
                this.GetMDRegionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetMDRegionsOperationCompleted);
            }
            this.InvokeAsync("GetMDRegions", new object[] {
                        asyncId,
                        asyncIdSpecified}, this.GetMDRegionsOperationCompleted, userState);
        }
        
        private void OnGetMDRegionsOperationCompleted(object arg) {
            if ((this.GetMDRegionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetMDRegionsCompleted(this, new GetMDRegionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        #endregion

        #region SetMDRegions

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#SetMDRegions", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetMDRegions([System.Xml.Serialization.XmlArrayItemAttribute("region", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=false)] [System.Xml.Serialization.XmlArrayAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Region[] regionList, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("SetMDRegions", new object[] {
                        regionList,
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[0]));
            asyncIdSpecified = ((bool)(results[1]));
        }
        
        public System.IAsyncResult BeginSetMDRegions(Region[] regionList, int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetMDRegions", new object[] {
                        regionList,
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        public void EndSetMDRegions(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[0]));
            asyncIdSpecified = ((bool)(results[1]));
        }
        
        public void SetMDRegionsAsync(Region[] regionList, int asyncId, bool asyncIdSpecified) {
            this.SetMDRegionsAsync(regionList, asyncId, asyncIdSpecified, null);
        }
        
        public void SetMDRegionsAsync(Region[] regionList, int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.SetMDRegionsOperationCompleted == null)) {
                this.SetMDRegionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetMDRegionsOperationCompleted);
            }
            this.InvokeAsync("SetMDRegions", new object[] {
                        regionList,
                        asyncId,
                        asyncIdSpecified}, this.SetMDRegionsOperationCompleted, userState);
        }
        
        private void OnSetMDRegionsOperationCompleted(object arg) {
            if ((this.SetMDRegionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetMDRegionsCompleted(this, new SetMDRegionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        #endregion

        #region ClearMDRegions

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#ClearMDRegions", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ClearMDRegions([System.Xml.Serialization.XmlArrayItemAttribute("region", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=false)] [System.Xml.Serialization.XmlArrayAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] Region[] regionList) {
            this.Invoke("ClearMDRegions", new object[] {
                        regionList});
        }
        
        public System.IAsyncResult BeginClearMDRegions(Region[] regionList, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ClearMDRegions", new object[] {
                        regionList}, callback, asyncState);
        }
        
        public void EndClearMDRegions(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void ClearMDRegionsAsync(Region[] regionList) {
            this.ClearMDRegionsAsync(regionList, null);
        }
        
        public void ClearMDRegionsAsync(Region[] regionList, object userState) {
            if ((this.ClearMDRegionsOperationCompleted == null)) {
                this.ClearMDRegionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnClearMDRegionsOperationCompleted);
            }
            this.InvokeAsync("ClearMDRegions", new object[] {
                        regionList}, this.ClearMDRegionsOperationCompleted, userState);
        }
        
        private void OnClearMDRegionsOperationCompleted(object arg) {
            if ((this.ClearMDRegionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ClearMDRegionsCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
        }

        #endregion

        #region GetAlarmState

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#GetAlarmState", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("alarmState", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetAlarmState() {
            object[] results = this.Invoke("GetAlarmState", new object[0]);
            return ((int)(results[0]));
        }

        public System.IAsyncResult BeginGetAlarmState(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAlarmState", new object[0], callback, asyncState);
        }
        
        public int EndGetAlarmState(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }

        public void GetAlarmStateAsync() {
            this.GetAlarmStateAsync(null);
        }
        
        public void GetAlarmStateAsync(object userState) {
            if ((this.GetAlarmStateOperationCompleted == null)) {
                this.GetAlarmStateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAlarmStateOperationCompleted);
            }
            this.InvokeAsync("GetAlarmState", new object[0], this.GetAlarmStateOperationCompleted, userState);
        }
        
        private void OnGetAlarmStateOperationCompleted(object arg) {
            if ((this.GetAlarmStateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAlarmStateCompleted(this, new GetAlarmStateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        #endregion

        #region SetMDConfiguration

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#SetMDConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetMDConfiguration([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] MDConfig mdConfig) {
            this.Invoke("SetMDConfiguration", new object[] {
                        mdConfig});
        }
        
        public System.IAsyncResult BeginSetMDConfiguration(MDConfig mdConfig, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetMDConfiguration", new object[] {
                        mdConfig}, callback, asyncState);
        }
        
        public void EndSetMDConfiguration(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void SetMDConfigurationAsync(MDConfig mdConfig) {
            this.SetMDConfigurationAsync(mdConfig, null);
        }
        
        public void SetMDConfigurationAsync(MDConfig mdConfig, object userState) {
            if ((this.SetMDConfigurationOperationCompleted == null)) {
                this.SetMDConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetMDConfigurationOperationCompleted);
            }
            this.InvokeAsync("SetMDConfiguration", new object[] {
                        mdConfig}, this.SetMDConfigurationOperationCompleted, userState);
        }
        
        private void OnSetMDConfigurationOperationCompleted(object arg) {
            if ((this.SetMDConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetMDConfigurationCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
        }

        #endregion

        #region GetMDConfiguration

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#GetMDConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("mdConfig", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public MDConfig GetMDConfiguration() {
            object[] results = this.Invoke("GetMDConfiguration", new object[0]);
            return ((MDConfig)(results[0]));
        }

        public System.IAsyncResult BeginGetMDConfiguration(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetMDConfiguration", new object[0], callback, asyncState);
        }
        
        public MDConfig EndGetMDConfiguration(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((MDConfig)(results[0]));
        }

        public void GetMDConfigurationAsync() {
            this.GetMDConfigurationAsync(null);
        }
        
        public void GetMDConfigurationAsync(object userState) {
            if ((this.GetMDConfigurationOperationCompleted == null)) {
                this.GetMDConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetMDConfigurationOperationCompleted);
            }
            this.InvokeAsync("GetMDConfiguration", new object[0], this.GetMDConfigurationOperationCompleted, userState);
        }
        
        private void OnGetMDConfigurationOperationCompleted(object arg) {
            if ((this.GetMDConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetMDConfigurationCompleted(this, new GetMDConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        #endregion

        #region ResetMDConfiguration

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#ResetMDConfiguration", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ResetMDConfiguration() {
            this.Invoke("ResetMDConfiguration", new object[0]);
        }
        
        public System.IAsyncResult BeginResetMDConfiguration(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ResetMDConfiguration", new object[0], callback, asyncState);
        }
        
        public void EndResetMDConfiguration(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        public void ResetMDConfigurationAsync() {
            this.ResetMDConfigurationAsync(null);
        }
        
        public void ResetMDConfigurationAsync(object userState) {
            if ((this.ResetMDConfigurationOperationCompleted == null)) {
                this.ResetMDConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnResetMDConfigurationOperationCompleted);
            }
            this.InvokeAsync("ResetMDConfiguration", new object[0], this.ResetMDConfigurationOperationCompleted, userState);
        }
        
        private void OnResetMDConfigurationOperationCompleted(object arg) {
            if ((this.ResetMDConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ResetMDConfigurationCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
        }

        #endregion

        #region GetGridSize

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#GetGridSize", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("rows", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetGridSize([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlIgnoreAttribute()] [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref bool asyncIdSpecified, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int columns) {
            object[] results = this.Invoke("GetGridSize", new object[] {
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            columns = ((int)(results[3]));
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginGetGridSize(int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetGridSize", new object[] {
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        public int EndGetGridSize(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified, out int columns) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            columns = ((int)(results[3]));
            return ((int)(results[0]));
        }
        
        public void GetGridSizeAsync(int asyncId, bool asyncIdSpecified) {
            this.GetGridSizeAsync(asyncId, asyncIdSpecified, null);
        }
        
        public void GetGridSizeAsync(int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.GetGridSizeOperationCompleted == null)) {
                this.GetGridSizeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetGridSizeOperationCompleted);
            }
            this.InvokeAsync("GetGridSize", new object[] {
                        asyncId,
                        asyncIdSpecified}, this.GetGridSizeOperationCompleted, userState);
        }
        
        private void OnGetGridSizeOperationCompleted(object arg) {
            if ((this.GetGridSizeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetGridSizeCompleted(this, new GetGridSizeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        #endregion

        #region GetMaxSensitivity

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#GetMaxSensitivity", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("maxSensitivity", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetMaxSensitivity([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("GetMaxSensitivity", new object[] {
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginGetMaxSensitivity(int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetMaxSensitivity", new object[] {
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        public int EndGetMaxSensitivity(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((int)(results[0]));
        }
        
        public void GetMaxSensitivityAsync(int asyncId, bool asyncIdSpecified) {
            this.GetMaxSensitivityAsync(asyncId, asyncIdSpecified, null);
        }
        
        public void GetMaxSensitivityAsync(int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.GetMaxSensitivityOperationCompleted == null)) {
                this.GetMaxSensitivityOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetMaxSensitivityOperationCompleted);
            }
            this.InvokeAsync("GetMaxSensitivity", new object[] {
                        asyncId,
                        asyncIdSpecified}, this.GetMaxSensitivityOperationCompleted, userState);
        }
        
        private void OnGetMaxSensitivityOperationCompleted(object arg) {
            if ((this.GetMaxSensitivityCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetMaxSensitivityCompleted(this, new GetMaxSensitivityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
        }

        #endregion

        #region GetMaxRegions

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#GetMaxRegions", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("maxRegions", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetMaxRegions([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("GetMaxRegions", new object[] {
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginGetMaxRegions(int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetMaxRegions", new object[] {
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        public int EndGetMaxRegions(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((int)(results[0]));
        }
        
        public void GetMaxRegionsAsync(int asyncId, bool asyncIdSpecified) {
            this.GetMaxRegionsAsync(asyncId, asyncIdSpecified, null);
        }
        
        public void GetMaxRegionsAsync(int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.GetMaxRegionsOperationCompleted == null)) {
                this.GetMaxRegionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetMaxRegionsOperationCompleted);
            }
            this.InvokeAsync("GetMaxRegions", new object[] {
                        asyncId,
                        asyncIdSpecified}, this.GetMaxRegionsOperationCompleted, userState);
        }
        
        private void OnGetMaxRegionsOperationCompleted(object arg) {
            if ((this.GetMaxRegionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetMaxRegionsCompleted(this, new GetMaxRegionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        #endregion

        #region GetEnabled

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#GetEnabled", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("enabled", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetEnabled([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("GetEnabled", new object[] {
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((int)(results[0]));
        }
        
        public System.IAsyncResult BeginGetEnabled(int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetEnabled", new object[] {
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        public int EndGetEnabled(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((int)(results[0]));
        }
        
        public void GetEnabledAsync(int asyncId, bool asyncIdSpecified) {
            this.GetEnabledAsync(asyncId, asyncIdSpecified, null);
        }
        
        public void GetEnabledAsync(int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.GetEnabledOperationCompleted == null)) {
                this.GetEnabledOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetEnabledOperationCompleted);
            }
            this.InvokeAsync("GetEnabled", new object[] {
                        asyncId,
                        asyncIdSpecified}, this.GetEnabledOperationCompleted, userState);
        }
        
        private void OnGetEnabledOperationCompleted(object arg) {
            if ((this.GetEnabledCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetEnabledCompleted(this, new GetEnabledCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        #endregion

        #region SetEnabled 

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:MotionDetection:1#SetEnabled", RequestNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", ResponseNamespace="urn:schemas-dranetia-com:service:MotionDetection:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetEnabled([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int enabled, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("SetEnabled", new object[] {
                        enabled,
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[0]));
            asyncIdSpecified = ((bool)(results[1]));
        }
        
        public System.IAsyncResult BeginSetEnabled(int enabled, int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetEnabled", new object[] {
                        enabled,
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        public void EndSetEnabled(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[0]));
            asyncIdSpecified = ((bool)(results[1]));
        }
        
        public void SetEnabledAsync(int enabled, int asyncId, bool asyncIdSpecified) {
            this.SetEnabledAsync(enabled, asyncId, asyncIdSpecified, null);
        }
        
        public void SetEnabledAsync(int enabled, int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.SetEnabledOperationCompleted == null)) {
                this.SetEnabledOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetEnabledOperationCompleted);
            }
            this.InvokeAsync("SetEnabled", new object[] {
                        enabled,
                        asyncId,
                        asyncIdSpecified}, this.SetEnabledOperationCompleted, userState);
        }
        
        private void OnSetEnabledOperationCompleted(object arg) {
            if ((this.SetEnabledCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetEnabledCompleted(this, new SetEnabledCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        #endregion

        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
