namespace TelviRex.Services.AudioOutput {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    using System.Xml.Schema;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="AudioOutput", Namespace="urn:schemas-dranetia-com:service:AudioOutput:1")]
    public class AudioOutput : RenvetecProxyBase {
        
        private System.Threading.SendOrPostCallback QueryOperationCompleted;
        
        private System.Threading.SendOrPostCallback ConnectOperationCompleted;
        
        private System.Threading.SendOrPostCallback DisconnectOperationCompleted;
        
        private System.Threading.SendOrPostCallback RefreshSessionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetActiveSessionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetActiveSessionIdsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSessionParametersOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetStreamPriorityOperationCompleted;

        private System.Threading.SendOrPostCallback GetStreamPriorityOperationCompleted;

        public AudioOutput(string hostName, int port, uint channelNumber)
            : base(hostName, port, channelNumber) {
        }

        // Override base method
        protected override String GetServiceName() {
            return ("AudioOutput");
        }

        public StreamCatalog Query(StreamQuery streamQuery) {
            int asyncId = 1; // Hard code the async id as 1, since we are not really doing asynch calls.
            bool asyncIdSpecified = false;
            return Query(streamQuery, ref asyncId, ref asyncIdSpecified);
        }

        public void Connect(ref StreamParameters param) {
            int asyncId = 1; // Hard code the async id as 1, since we are not really doing asynch calls.
            bool asyncIdSpecified = false;
            Connect(ref param, ref asyncId, ref asyncIdSpecified);
        }
        
        public void Disconnect(string sessionId) {
            int asyncId = 1; // Hard code the async id as 1, since we are not really doing asynch calls.
            bool asyncIdSpecified = false;
            Disconnect(sessionId, ref asyncId, ref asyncIdSpecified);
        }

        /// <remarks/>
        public AudioOutput() {
            this.Url = "http://localhost:49152/control/AudioOutput-1";
        }

        /// <remarks/>
        public event QueryCompletedEventHandler QueryCompleted;

        /// <remarks/>
        public event ConnectCompletedEventHandler ConnectCompleted;

        /// <remarks/>
        public event DisconnectCompletedEventHandler DisconnectCompleted;

        /// <remarks/>
        public event RefreshSessionCompletedEventHandler RefreshSessionCompleted;

        /// <remarks/>
        public event GetActiveSessionsCompletedEventHandler GetActiveSessionsCompleted;

        /// <remarks/>
        public event GetActiveSessionIdsCompletedEventHandler GetActiveSessionIdsCompleted;

        /// <remarks/>
        public event GetSessionParametersCompletedEventHandler GetSessionParametersCompleted;

        /// <remarks/>
        public event SetStreamPriorityCompletedEventHandler SetStreamPriorityCompleted;

        /// <remarks/>
        public event GetStreamPriorityCompletedEventHandler GetStreamPriorityCompleted;

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#Query", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("streamCatalog", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public StreamCatalog Query([System.Xml.Serialization.XmlElementAttribute("streamQuery", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] StreamQuery streamQuery, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlIgnoreAttribute()] [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("Query", new object[] {
                        streamQuery,
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((StreamCatalog)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginQuery(StreamQuery streamQuery, int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Query", new object[] {
                        streamQuery,
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        /// <remarks/>
        public StreamCatalog EndQuery(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
            return ((StreamCatalog)(results[0]));
        }
        
        /// <remarks/>
        public void QueryAsync(StreamQuery streamQuery, int asyncId, bool asyncIdSpecified) {
            this.QueryAsync(streamQuery, asyncId, asyncIdSpecified, null);
        }
        
        /// <remarks/>
        public void QueryAsync(StreamQuery streamQuery, int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.QueryOperationCompleted == null)) {
                this.QueryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryOperationCompleted);
            }
            this.InvokeAsync("Query", new object[] {
                        streamQuery,
                        asyncId,
                        asyncIdSpecified}, this.QueryOperationCompleted, userState);
        }
        
        private void OnQueryOperationCompleted(object arg) {
            if ((this.QueryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryCompleted(this, new QueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#Connect", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void Connect([System.Xml.Serialization.XmlElementAttribute("streamParameters", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref StreamParameters streamParameters, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("Connect", new object[] {
                        streamParameters,
                        asyncId,
                        asyncIdSpecified});
            streamParameters = ((StreamParameters)(results[0]));
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginConnect(StreamParameters streamParameters, int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Connect", new object[] {
                        streamParameters,
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndConnect(System.IAsyncResult asyncResult, out StreamParameters streamParameters, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            streamParameters = ((StreamParameters)(results[0]));
            asyncId = ((int)(results[1]));
            asyncIdSpecified = ((bool)(results[2]));
        }
        
        /// <remarks/>
        public void ConnectAsync(StreamParameters streamParameters, int asyncId, bool asyncIdSpecified) {
            this.ConnectAsync(streamParameters, asyncId, asyncIdSpecified, null);
        }
        
        /// <remarks/>
        public void ConnectAsync(StreamParameters streamParameters, int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.ConnectOperationCompleted == null)) {
                this.ConnectOperationCompleted = new System.Threading.SendOrPostCallback(this.OnConnectOperationCompleted);
            }
            this.InvokeAsync("Connect", new object[] {
                        streamParameters,
                        asyncId,
                        asyncIdSpecified}, this.ConnectOperationCompleted, userState);
        }
        
        private void OnConnectOperationCompleted(object arg) {
            if ((this.ConnectCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ConnectCompleted(this, new ConnectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#Disconnect", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void Disconnect([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] ref bool asyncIdSpecified) {
            object[] results = this.Invoke("Disconnect", new object[] {
                        sessionId,
                        asyncId,
                        asyncIdSpecified});
            asyncId = ((int)(results[0]));
            asyncIdSpecified = ((bool)(results[1]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDisconnect(string sessionId, int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Disconnect", new object[] {
                        sessionId,
                        asyncId,
                        asyncIdSpecified}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndDisconnect(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified) {
            object[] results = this.EndInvoke(asyncResult);
            asyncId = ((int)(results[0]));
            asyncIdSpecified = ((bool)(results[1]));
        }
        
        /// <remarks/>
        public void DisconnectAsync(string sessionId, int asyncId, bool asyncIdSpecified) {
            this.DisconnectAsync(sessionId, asyncId, asyncIdSpecified, null);
        }
        
        /// <remarks/>
        public void DisconnectAsync(string sessionId, int asyncId, bool asyncIdSpecified, object userState) {
            if ((this.DisconnectOperationCompleted == null)) {
                this.DisconnectOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDisconnectOperationCompleted);
            }
            this.InvokeAsync("Disconnect", new object[] {
                        sessionId,
                        asyncId,
                        asyncIdSpecified}, this.DisconnectOperationCompleted, userState);
        }
        
        private void OnDisconnectOperationCompleted(object arg) {
            if ((this.DisconnectCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DisconnectCompleted(this, new DisconnectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#RefreshSession", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void RefreshSession([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int refreshInterval) {
            this.Invoke("RefreshSession", new object[] {
                        sessionId,
                        refreshInterval});
        }

        /// <remarks/>
        public System.IAsyncResult BeginRefreshSession(string sessionId, int refreshInterval, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RefreshSession", new object[] {
                        sessionId,
                        refreshInterval}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndRefreshSession(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void RefreshSessionAsync(string sessionId, int refreshInterval) {
            this.RefreshSessionAsync(sessionId, refreshInterval, null);
        }
        
        /// <remarks/>
        public void RefreshSessionAsync(string sessionId, int refreshInterval, object userState) {
            if ((this.RefreshSessionOperationCompleted == null)) {
                this.RefreshSessionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRefreshSessionOperationCompleted);
            }
            this.InvokeAsync("RefreshSession", new object[] {
                        sessionId,
                        refreshInterval}, this.RefreshSessionOperationCompleted, userState);
        }
        
        private void OnRefreshSessionOperationCompleted(object arg) {
            if ((this.RefreshSessionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RefreshSessionCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#GetActiveSessions", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("activeSessions", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int GetActiveSessions([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int maxSessions) {
            object[] results = this.Invoke("GetActiveSessions", new object[0]);
            maxSessions = ((int)(results[1]));
            return ((int)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetActiveSessions(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetActiveSessions", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public int EndGetActiveSessions(System.IAsyncResult asyncResult, out int maxSessions) {
            object[] results = this.EndInvoke(asyncResult);
            maxSessions = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void GetActiveSessionsAsync() {
            this.GetActiveSessionsAsync(null);
        }
        
        /// <remarks/>
        public void GetActiveSessionsAsync(object userState) {
            if ((this.GetActiveSessionsOperationCompleted == null)) {
                this.GetActiveSessionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetActiveSessionsOperationCompleted);
            }
            this.InvokeAsync("GetActiveSessions", new object[0], this.GetActiveSessionsOperationCompleted, userState);
        }
        
        private void OnGetActiveSessionsOperationCompleted(object arg) {
            if ((this.GetActiveSessionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetActiveSessionsCompleted(this, new GetActiveSessionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#GetActiveSessionIds", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlArray("sessionIds", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [return: System.Xml.Serialization.XmlArrayItem("session", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=false)]
        public string[] GetActiveSessionIds() {
            object[] results = this.Invoke("GetActiveSessionIds", new object[0]);
            return ((string[])(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetActiveSessionIds(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetActiveSessionIds", new object[0], callback, asyncState);
        }

        /// <remarks/>
        public string[] EndGetActiveSessionIds(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string[])(results[0]));
        }

        /// <remarks/>
        public void GetActiveSessionIdsAsync() {
            this.GetActiveSessionIdsAsync(null);
        }
        
        /// <remarks/>
        public void GetActiveSessionIdsAsync(object userState) {
            if ((this.GetActiveSessionIdsOperationCompleted == null)) {
                this.GetActiveSessionIdsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetActiveSessionIdsOperationCompleted);
            }
            this.InvokeAsync("GetActiveSessionIds", new object[0], this.GetActiveSessionIdsOperationCompleted, userState);
        }
        
        private void OnGetActiveSessionIdsOperationCompleted(object arg) {
            if ((this.GetActiveSessionIdsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetActiveSessionIdsCompleted(this, new GetActiveSessionIdsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#GetSessionParameters", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("streamParameters", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public StreamParameters GetSessionParameters([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId) {
            object[] results = this.Invoke("GetSessionParameters", new object[] {
                        sessionId});
            return ((StreamParameters)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetSessionParameters(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetSessionParameters", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        /// <remarks/>
        public StreamParameters EndGetSessionParameters(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((StreamParameters)(results[0]));
        }
        
        /// <remarks/>
        public void GetSessionParametersAsync(string sessionId) {
            this.GetSessionParametersAsync(sessionId, null);
        }
        
        /// <remarks/>
        public void GetSessionParametersAsync(string sessionId, object userState) {
            if ((this.GetSessionParametersOperationCompleted == null)) {
                this.GetSessionParametersOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetSessionParametersOperationCompleted);
            }
            this.InvokeAsync("GetSessionParameters", new object[] {
                        sessionId}, this.GetSessionParametersOperationCompleted, userState);
        }
        
        private void OnGetSessionParametersOperationCompleted(object arg) {
            if ((this.GetSessionParametersCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetSessionParametersCompleted(this, new GetSessionParametersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#SetStreamPriority", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetStreamPriority([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sourceUDN, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string startTime, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string endTime, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int priority, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string comment) {
            this.Invoke("SetStreamPriority", new object[] {
                        sourceUDN,
                        startTime,
                        endTime,
                        priority,
                        comment});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetStreamPriority(string sourceUDN, string startTime, string endTime, int priority, string comment, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetStreamPriority", new object[] {
                        sourceUDN,
                        startTime,
                        endTime,
                        priority,
                        comment}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndSetStreamPriority(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void SetStreamPriorityAsync(string sourceUDN, string startTime, string endTime, int priority, string comment) {
            this.SetStreamPriorityAsync(sourceUDN, startTime, endTime, priority, comment, null);
        }
        
        /// <remarks/>
        public void SetStreamPriorityAsync(string sourceUDN, string startTime, string endTime, int priority, string comment, object userState) {
            if ((this.SetStreamPriorityOperationCompleted == null)) {
                this.SetStreamPriorityOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetStreamPriorityOperationCompleted);
            }
            this.InvokeAsync("SetStreamPriority", new object[] {
                        sourceUDN,
                        startTime,
                        endTime,
                        priority,
                        comment}, this.SetStreamPriorityOperationCompleted, userState);
        }
        
        private void OnSetStreamPriorityOperationCompleted(object arg) {
            if ((this.SetStreamPriorityCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetStreamPriorityCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:AudioOutput:1#GetStreamPriority", RequestNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", ResponseNamespace="urn:schemas-dranetia-com:service:AudioOutput:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("streamCatalog", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public StreamCatalog GetStreamPriority([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sourceUDN, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string startTime, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string endTime) {
            object[] results = this.Invoke("GetStreamPriority", new object[] {
                        sourceUDN,
                        startTime,
                        endTime});
            return ((StreamCatalog)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetStreamPriority(string sourceUDN, string startTime, string endTime, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetStreamPriority", new object[] {
                        sourceUDN,
                        startTime,
                        endTime}, callback, asyncState);
        }
        
        /// <remarks/>
        public StreamCatalog EndGetStreamPriority(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((StreamCatalog)(results[0]));
        }
        
        /// <remarks/>
        public void GetStreamPriorityAsync(string sourceUDN, string startTime, string endTime) {
            this.GetStreamPriorityAsync(sourceUDN, startTime, endTime, null);
        }
        
        /// <remarks/>
        public void GetStreamPriorityAsync(string sourceUDN, string startTime, string endTime, object userState) {
            if ((this.GetStreamPriorityOperationCompleted == null)) {
                this.GetStreamPriorityOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetStreamPriorityOperationCompleted);
            }
            this.InvokeAsync("GetStreamPriority", new object[] {
                        sourceUDN,
                        startTime,
                        endTime}, this.GetStreamPriorityOperationCompleted, userState);
        }
        
        private void OnGetStreamPriorityOperationCompleted(object arg) {
            if ((this.GetStreamPriorityCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetStreamPriorityCompleted(this, new GetStreamPriorityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
