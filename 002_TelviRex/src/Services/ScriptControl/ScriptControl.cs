namespace TelviRex.Services.ScriptControl {
    using System;
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="ScriptControl", Namespace="urn:schemas-dranetia-com:service:ScriptControl:1")]
    public class ScriptControl : RenvetecProxyBase {

        private System.Threading.SendOrPostCallback BeginScriptOperationCompleted;

        private System.Threading.SendOrPostCallback EndScriptOperationCompleted;

        private System.Threading.SendOrPostCallback CancelScriptOperationCompleted;

        private System.Threading.SendOrPostCallback DeleteScriptOperationCompleted;

        private System.Threading.SendOrPostCallback QueryScriptsOperationCompleted;

        private System.Threading.SendOrPostCallback ExecuteScriptOperationCompleted;

        private System.Threading.SendOrPostCallback HaltScriptOperationCompleted;

        private System.Threading.SendOrPostCallback UploadScriptOperationCompleted;

        private System.Threading.SendOrPostCallback DownloadScriptOperationCompleted;

        private System.Threading.SendOrPostCallback SetScriptOwnerOperationCompleted;

        private System.Threading.SendOrPostCallback QueryActionsOperationCompleted;

        public ScriptControl(string hostName, int port, uint channelNumber)
            : 
                base(hostName, port, channelNumber) {
        }

        protected override string GetServiceName() {
            return ("ScriptControl");
        }
        
        public ScriptControl() {
            this.Url = "http://localhost:49152/control/ScriptControl-1";
        }
        
        public event BeginScriptCompletedEventHandler BeginScriptCompleted;
        
        public event EndScriptCompletedEventHandler EndScriptCompleted;
        
        public event CancelScriptCompletedEventHandler CancelScriptCompleted;
        
        public event DeleteScriptCompletedEventHandler DeleteScriptCompleted;
        
        public event QueryScriptsCompletedEventHandler QueryScriptsCompleted;
        
        public event ExecuteScriptCompletedEventHandler ExecuteScriptCompleted;
        
        public event HaltScriptCompletedEventHandler HaltScriptCompleted;
        
        public event UploadScriptCompletedEventHandler UploadScriptCompleted;
        
        public event DownloadScriptCompletedEventHandler DownloadScriptCompleted;
        
        public event SetScriptOwnerCompletedEventHandler SetScriptOwnerCompleted;
        
        public event QueryActionsCompletedEventHandler QueryActionsCompleted;
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#BeginScript", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void BeginScript([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName) {
            this.Invoke("BeginScript", new object[] {
                        scriptName});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginBeginScript(string scriptName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("BeginScript", new object[] {
                        scriptName}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndBeginScript(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void BeginScriptAsync(string scriptName) {
            this.BeginScriptAsync(scriptName, null);
        }
        
        /// <remarks/>
        public void BeginScriptAsync(string scriptName, object userState) {
            if ((this.BeginScriptOperationCompleted == null)) {
                this.BeginScriptOperationCompleted = new System.Threading.SendOrPostCallback(this.OnBeginScriptOperationCompleted);
            }
            this.InvokeAsync("BeginScript", new object[] {
                        scriptName}, this.BeginScriptOperationCompleted, userState);
        }
        
        private void OnBeginScriptOperationCompleted(object arg) {
            if ((this.BeginScriptCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.BeginScriptCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#EndScript", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void EndScript([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName) {
            this.Invoke("EndScript", new object[] {
                        scriptName});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginEndScript(string scriptName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("EndScript", new object[] {
                        scriptName}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndEndScript(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void EndScriptAsync(string scriptName) {
            this.EndScriptAsync(scriptName, null);
        }
        
        /// <remarks/>
        public void EndScriptAsync(string scriptName, object userState) {
            if ((this.EndScriptOperationCompleted == null)) {
                this.EndScriptOperationCompleted = new System.Threading.SendOrPostCallback(this.OnEndScriptOperationCompleted);
            }
            this.InvokeAsync("EndScript", new object[] {
                        scriptName}, this.EndScriptOperationCompleted, userState);
        }
        
        private void OnEndScriptOperationCompleted(object arg) {
            if ((this.EndScriptCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.EndScriptCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#CancelScript", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void CancelScript([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName) {
            this.Invoke("CancelScript", new object[] {
                        scriptName});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginCancelScript(string scriptName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CancelScript", new object[] {
                        scriptName}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndCancelScript(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void CancelScriptAsync(string scriptName) {
            this.CancelScriptAsync(scriptName, null);
        }
        
        /// <remarks/>
        public void CancelScriptAsync(string scriptName, object userState) {
            if ((this.CancelScriptOperationCompleted == null)) {
                this.CancelScriptOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCancelScriptOperationCompleted);
            }
            this.InvokeAsync("CancelScript", new object[] {
                        scriptName}, this.CancelScriptOperationCompleted, userState);
        }
        
        private void OnCancelScriptOperationCompleted(object arg) {
            if ((this.CancelScriptCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CancelScriptCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#DeleteScript", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void DeleteScript([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName) {
            this.Invoke("DeleteScript", new object[] {
                        scriptName});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDeleteScript(string scriptName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteScript", new object[] {
                        scriptName}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndDeleteScript(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void DeleteScriptAsync(string scriptName) {
            this.DeleteScriptAsync(scriptName, null);
        }
        
        /// <remarks/>
        public void DeleteScriptAsync(string scriptName, object userState) {
            if ((this.DeleteScriptOperationCompleted == null)) {
                this.DeleteScriptOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteScriptOperationCompleted);
            }
            this.InvokeAsync("DeleteScript", new object[] {
                        scriptName}, this.DeleteScriptOperationCompleted, userState);
        }
        
        private void OnDeleteScriptOperationCompleted(object arg) {
            if ((this.DeleteScriptCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteScriptCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#QueryScripts", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("scriptList", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ScriptList QueryScripts([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ScriptQuery scriptQuery) {
            object[] results = this.Invoke("QueryScripts", new object[] {
                        scriptQuery});
            return ((ScriptList)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginQueryScripts(ScriptQuery scriptQuery, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("QueryScripts", new object[] {
                        scriptQuery}, callback, asyncState);
        }
        
        /// <remarks/>
        public ScriptList EndQueryScripts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ScriptList)(results[0]));
        }
        
        /// <remarks/>
        public void QueryScriptsAsync(ScriptQuery scriptQuery) {
            this.QueryScriptsAsync(scriptQuery, null);
        }
        
        /// <remarks/>
        public void QueryScriptsAsync(ScriptQuery scriptQuery, object userState) {
            if ((this.QueryScriptsOperationCompleted == null)) {
                this.QueryScriptsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryScriptsOperationCompleted);
            }
            this.InvokeAsync("QueryScripts", new object[] {
                        scriptQuery}, this.QueryScriptsOperationCompleted, userState);
        }
        
        private void OnQueryScriptsOperationCompleted(object arg) {
            if ((this.QueryScriptsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryScriptsCompleted(this, new QueryScriptsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#ExecuteScript", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("pid", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int ExecuteScript([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName) {
            object[] results = this.Invoke("ExecuteScript", new object[] {
                        scriptName});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginExecuteScript(string scriptName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ExecuteScript", new object[] {
                        scriptName}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndExecuteScript(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void ExecuteScriptAsync(string scriptName) {
            this.ExecuteScriptAsync(scriptName, null);
        }
        
        /// <remarks/>
        public void ExecuteScriptAsync(string scriptName, object userState) {
            if ((this.ExecuteScriptOperationCompleted == null)) {
                this.ExecuteScriptOperationCompleted = new System.Threading.SendOrPostCallback(this.OnExecuteScriptOperationCompleted);
            }
            this.InvokeAsync("ExecuteScript", new object[] {
                        scriptName}, this.ExecuteScriptOperationCompleted, userState);
        }
        
        private void OnExecuteScriptOperationCompleted(object arg) {
            if ((this.ExecuteScriptCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ExecuteScriptCompleted(this, new ExecuteScriptCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#HaltScript", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void HaltScript(
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName, 
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int pid, 
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] bool pidSpecified) {
            this.Invoke("HaltScript", new object[] {
                        scriptName,
                        pid,
                        pidSpecified});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginHaltScript(string scriptName, int pid, bool pidSpecified, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("HaltScript", new object[] {
                        scriptName,
                        pid,
                        pidSpecified}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndHaltScript(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void HaltScriptAsync(string scriptName, int pid, bool pidSpecified) {
            this.HaltScriptAsync(scriptName, pid, pidSpecified, null);
        }
        
        /// <remarks/>
        public void HaltScriptAsync(string scriptName, int pid, bool pidSpecified, object userState) {
            if ((this.HaltScriptOperationCompleted == null)) {
                this.HaltScriptOperationCompleted = new System.Threading.SendOrPostCallback(this.OnHaltScriptOperationCompleted);
            }
            this.InvokeAsync("HaltScript", new object[] {
                        scriptName,
                        pid,
                        pidSpecified}, this.HaltScriptOperationCompleted, userState);
        }
        
        private void OnHaltScriptOperationCompleted(object arg) {
            if ((this.HaltScriptCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.HaltScriptCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#UploadScript", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("scriptId", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int UploadScript(
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName, 
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string description, 
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptURL, 
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int timeOut, 
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int overWrite) {
            object[] results = this.Invoke("UploadScript", new object[] {
                        scriptName,
                        description,
                        scriptURL,
                        timeOut,
                        overWrite});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginUploadScript(string scriptName, string description, string scriptURL, int timeOut, int overWrite, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UploadScript", new object[] {
                        scriptName,
                        description,
                        scriptURL,
                        timeOut,
                        overWrite}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndUploadScript(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void UploadScriptAsync(string scriptName, string description, string scriptURL, int timeOut, int overWrite) {
            this.UploadScriptAsync(scriptName, description, scriptURL, timeOut, overWrite, null);
        }
        
        /// <remarks/>
        public void UploadScriptAsync(string scriptName, string description, string scriptURL, int timeOut, int overWrite, object userState) {
            if ((this.UploadScriptOperationCompleted == null)) {
                this.UploadScriptOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUploadScriptOperationCompleted);
            }
            this.InvokeAsync("UploadScript", new object[] {
                        scriptName,
                        description,
                        scriptURL,
                        timeOut,
                        overWrite}, this.UploadScriptOperationCompleted, userState);
        }
        
        private void OnUploadScriptOperationCompleted(object arg) {
            if ((this.UploadScriptCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UploadScriptCompleted(this, new UploadScriptCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#DownloadScript", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("scriptURL", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DownloadScript([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int timeOut) {
            object[] results = this.Invoke("DownloadScript", new object[] {
                        scriptName});
            timeOut = ((int)(results[1]));
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDownloadScript(string scriptName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DownloadScript", new object[] {
                        scriptName}, callback, asyncState);
        }
        
        /// <remarks/>
        public string EndDownloadScript(System.IAsyncResult asyncResult, out int timeOut) {
            object[] results = this.EndInvoke(asyncResult);
            timeOut = ((int)(results[1]));
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void DownloadScriptAsync(string scriptName) {
            this.DownloadScriptAsync(scriptName, null);
        }
        
        /// <remarks/>
        public void DownloadScriptAsync(string scriptName, object userState) {
            if ((this.DownloadScriptOperationCompleted == null)) {
                this.DownloadScriptOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDownloadScriptOperationCompleted);
            }
            this.InvokeAsync("DownloadScript", new object[] {
                        scriptName}, this.DownloadScriptOperationCompleted, userState);
        }
        
        private void OnDownloadScriptOperationCompleted(object arg) {
            if ((this.DownloadScriptCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DownloadScriptCompleted(this, new DownloadScriptCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#SetScriptOwner", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetScriptOwner(
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string scriptName, 
                    [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int userId) {
            this.Invoke("SetScriptOwner", new object[] {
                        scriptName,
                        userId});
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetScriptOwner(string scriptName, int userId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SetScriptOwner", new object[] {
                        scriptName,
                        userId}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndSetScriptOwner(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <remarks/>
        public void SetScriptOwnerAsync(string scriptName, int userId) {
            this.SetScriptOwnerAsync(scriptName, userId, null);
        }
        
        /// <remarks/>
        public void SetScriptOwnerAsync(string scriptName, int userId, object userState) {
            if ((this.SetScriptOwnerOperationCompleted == null)) {
                this.SetScriptOwnerOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetScriptOwnerOperationCompleted);
            }
            this.InvokeAsync("SetScriptOwner", new object[] {
                        scriptName,
                        userId}, this.SetScriptOwnerOperationCompleted, userState);
        }
        
        private void OnSetScriptOwnerOperationCompleted(object arg) {
            if ((this.SetScriptOwnerCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetScriptOwnerCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:ScriptControl:1#QueryActions", RequestNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:ScriptControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void QueryActions([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref ScriptActionList scriptActionList) {
            object[] results = this.Invoke("QueryActions", new object[] {
                        scriptActionList});
            scriptActionList = ((ScriptActionList)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginQueryActions(ScriptActionList scriptActionList, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("QueryActions", new object[] {
                        scriptActionList}, callback, asyncState);
        }
        
        /// <remarks/>
        public void EndQueryActions(System.IAsyncResult asyncResult, out ScriptActionList scriptActionList) {
            object[] results = this.EndInvoke(asyncResult);
            scriptActionList = ((ScriptActionList)(results[0]));
        }
        
        /// <remarks/>
        public void QueryActionsAsync(ScriptActionList scriptActionList) {
            this.QueryActionsAsync(scriptActionList, null);
        }
        
        /// <remarks/>
        public void QueryActionsAsync(ScriptActionList scriptActionList, object userState) {
            if ((this.QueryActionsOperationCompleted == null)) {
                this.QueryActionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryActionsOperationCompleted);
            }
            this.InvokeAsync("QueryActions", new object[] {
                        scriptActionList}, this.QueryActionsOperationCompleted, userState);
        }
        
        private void OnQueryActionsOperationCompleted(object arg) {
            if ((this.QueryActionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryActionsCompleted(this, new QueryActionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        new public void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
