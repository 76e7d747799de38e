namespace TelviRex.Services.StreamControl {
using System.Diagnostics;
using System.Web.Services;
using System.ComponentModel;
using System.Web.Services.Protocols;
using System;
using System.Xml.Serialization;


[System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
[System.Diagnostics.DebuggerStepThroughAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Web.Services.WebServiceBindingAttribute(Name="StreamControl", Namespace="urn:schemas-dranetia-com:service:StreamControl:1")]
public class StreamControl : RenvetecProxyBase {
    
    private System.Threading.SendOrPostCallback FrameAdvanceOperationCompleted;
    
    private System.Threading.SendOrPostCallback FrameReverseOperationCompleted;
    
    private System.Threading.SendOrPostCallback MarkEventOperationCompleted;
    
    private System.Threading.SendOrPostCallback PlayOperationCompleted;
    
    private System.Threading.SendOrPostCallback PauseOperationCompleted;
    
    private System.Threading.SendOrPostCallback ReverseOperationCompleted;
    
    private System.Threading.SendOrPostCallback SeekOperationCompleted;
    
    private System.Threading.SendOrPostCallback SeekEventOperationCompleted;
    
    public StreamControl(string hostName, int port, uint channelNumber) : base(hostName, port, channelNumber) { }
    
    protected override string GetServiceName() {
        return "StreamControl";
    }

    public int Play(string sessionId, int speed, int maxBytes)
    {
        int asyncID = 0;
        int streamPos = 1;
        bool bStreamPosSpecified = false;
        bool bAsyncIdSpecified = false;

        Play(sessionId, speed, maxBytes, 0, false, ref asyncID, ref bAsyncIdSpecified, out streamPos, out bStreamPosSpecified);

        return asyncID;
    }


    public int Play(string sessionId, int speed)
    {
        return Play(sessionId, speed, 0);
    }

    public int Play(string sessionId)
    {
        return Play(sessionId, 1);
    }

    public int Reverse(string sessionId, int speed, int maxBytes)
    {
        int asyncID = 0;
        int streamPos = 1;
        bool bStreamPosSpecified = false;
        bool bAsyncIdSpecified = false;


        Reverse(sessionId, speed, maxBytes, 0, false, ref asyncID, ref bAsyncIdSpecified, out streamPos, out bStreamPosSpecified);

        return asyncID;
    }

    public int Reverse(string sessionId, int speed)
    {
        return Reverse(sessionId, speed, 0);
    }

    public int Reverse(string sessionId)
    {
        return Reverse(sessionId, 1);
    }

    public long Seek(string sessionId, long time)
    {
        TelviRexTime clientTime = new TelviRexTime(time);

        string returnTimeString = Seek(sessionId, clientTime.ToString());
        TelviRexTime returnTime = new TelviRexTime(returnTimeString);

        return returnTime.ToFileTimeUtc();
    }

    public StreamControl() {
        this.Url = "http://localhost:49152/control/StreamControl-1";
    }
    
    public event FrameAdvanceCompletedEventHandler FrameAdvanceCompleted;
    
    public event FrameReverseCompletedEventHandler FrameReverseCompleted;
    
    public event MarkEventCompletedEventHandler MarkEventCompleted;
    
    public event PlayCompletedEventHandler PlayCompleted;
    
    public event PauseCompletedEventHandler PauseCompleted;
    
    public event ReverseCompletedEventHandler ReverseCompleted;
    
    public event SeekCompletedEventHandler SeekCompleted;
    
    public event SeekEventCompletedEventHandler SeekEventCompleted;

    [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamControl:1#FrameAdvance", RequestNamespace="urn:schemas-dranetia-com:service:StreamControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:StreamControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
    public void FrameAdvance([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int streamPos, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] out bool streamPosSpecified) {
        object[] results = this.Invoke("FrameAdvance", new object[] {
                    sessionId});
        streamPos = ((int)(results[0]));
        streamPosSpecified = ((bool)(results[1]));
    }
    
    public System.IAsyncResult BeginFrameAdvance(string sessionId, System.AsyncCallback callback, object asyncState) {
        return this.BeginInvoke("FrameAdvance", new object[] {
                    sessionId}, callback, asyncState);
    }
    
    public void EndFrameAdvance(System.IAsyncResult asyncResult, out int streamPos, out bool streamPosSpecified) {
        object[] results = this.EndInvoke(asyncResult);
        streamPos = ((int)(results[0]));
        streamPosSpecified = ((bool)(results[1]));
    }
    
    public void FrameAdvanceAsync(string sessionId) {
        this.FrameAdvanceAsync(sessionId, null);
    }
    
    public void FrameAdvanceAsync(string sessionId, object userState) {
        if ((this.FrameAdvanceOperationCompleted == null)) {
            this.FrameAdvanceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFrameAdvanceOperationCompleted);
        }
        this.InvokeAsync("FrameAdvance", new object[] {
                    sessionId}, this.FrameAdvanceOperationCompleted, userState);
    }
    
    private void OnFrameAdvanceOperationCompleted(object arg) {
        if ((this.FrameAdvanceCompleted != null)) {
            System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
            this.FrameAdvanceCompleted(this, new FrameAdvanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
    }
    
    [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamControl:1#FrameReverse", RequestNamespace="urn:schemas-dranetia-com:service:StreamControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:StreamControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
    public void FrameReverse([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int streamPos, [System.Xml.Serialization.XmlIgnoreAttribute()] [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out bool streamPosSpecified) {
        object[] results = this.Invoke("FrameReverse", new object[] {
                    sessionId});
        streamPos = ((int)(results[0]));
        streamPosSpecified = ((bool)(results[1]));
    }
    
    public System.IAsyncResult BeginFrameReverse(string sessionId, System.AsyncCallback callback, object asyncState) {
        return this.BeginInvoke("FrameReverse", new object[] {
                    sessionId}, callback, asyncState);
    }
    
    public void EndFrameReverse(System.IAsyncResult asyncResult, out int streamPos, out bool streamPosSpecified) {
        object[] results = this.EndInvoke(asyncResult);
        streamPos = ((int)(results[0]));
        streamPosSpecified = ((bool)(results[1]));
    }
    
    public void FrameReverseAsync(string sessionId) {
        this.FrameReverseAsync(sessionId, null);
    }
    
    public void FrameReverseAsync(string sessionId, object userState) {
        if ((this.FrameReverseOperationCompleted == null)) {
            this.FrameReverseOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFrameReverseOperationCompleted);
        }
        this.InvokeAsync("FrameReverse", new object[] {
                    sessionId}, this.FrameReverseOperationCompleted, userState);
    }
    
    private void OnFrameReverseOperationCompleted(object arg) {
        if ((this.FrameReverseCompleted != null)) {
            System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
            this.FrameReverseCompleted(this, new FrameReverseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
    }
    
    [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamControl:1#MarkEvent", RequestNamespace="urn:schemas-dranetia-com:service:StreamControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:StreamControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
    public void MarkEvent([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string mark, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string timeStamp) {
        this.Invoke("MarkEvent", new object[] {
                    sessionId,
                    mark,
                    timeStamp});
    }
    
    public System.IAsyncResult BeginMarkEvent(string sessionId, string mark, string timeStamp, System.AsyncCallback callback, object asyncState) {
        return this.BeginInvoke("MarkEvent", new object[] {
                    sessionId,
                    mark,
                    timeStamp}, callback, asyncState);
    }
    
    public void EndMarkEvent(System.IAsyncResult asyncResult) {
        this.EndInvoke(asyncResult);
    }
    
    public void MarkEventAsync(string sessionId, string mark, string timeStamp) {
        this.MarkEventAsync(sessionId, mark, timeStamp, null);
    }
    
    public void MarkEventAsync(string sessionId, string mark, string timeStamp, object userState) {
        if ((this.MarkEventOperationCompleted == null)) {
            this.MarkEventOperationCompleted = new System.Threading.SendOrPostCallback(this.OnMarkEventOperationCompleted);
        }
        this.InvokeAsync("MarkEvent", new object[] {
                    sessionId,
                    mark,
                    timeStamp}, this.MarkEventOperationCompleted, userState);
    }
    
    private void OnMarkEventOperationCompleted(object arg) {
        if ((this.MarkEventCompleted != null)) {
            System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
            this.MarkEventCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
    }
    
    [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamControl:1#Play", RequestNamespace="urn:schemas-dranetia-com:service:StreamControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:StreamControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
    public void Play([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int speed, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int maxBytes, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int actionVersion, [System.Xml.Serialization.XmlIgnoreAttribute()] [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] bool actionVersionSpecified, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlIgnoreAttribute()] [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref bool asyncIdSpecified, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int streamPos, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] out bool streamPosSpecified) {
        object[] results = this.Invoke("Play", new object[] {
                    sessionId,
                    speed,
                    maxBytes,
                    actionVersion,
                    actionVersionSpecified,
                    asyncId,
                    asyncIdSpecified});
        asyncId = ((int)(results[0]));
        asyncIdSpecified = ((bool)(results[1]));
        streamPos = ((int)(results[2]));
        streamPosSpecified = ((bool)(results[3]));
    }
    
    public System.IAsyncResult BeginPlay(string sessionId, int speed, int maxBytes, int actionVersion, bool actionVersionSpecified, int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
        return this.BeginInvoke("Play", new object[] {
                    sessionId,
                    speed,
                    maxBytes,
                    actionVersion,
                    actionVersionSpecified,
                    asyncId,
                    asyncIdSpecified}, callback, asyncState);
    }
    
    public void EndPlay(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified, out int streamPos, out bool streamPosSpecified) {
        object[] results = this.EndInvoke(asyncResult);
        asyncId = ((int)(results[0]));
        asyncIdSpecified = ((bool)(results[1]));
        streamPos = ((int)(results[2]));
        streamPosSpecified = ((bool)(results[3]));
    }
    
    public void PlayAsync(string sessionId, int speed, int maxBytes, int actionVersion, bool actionVersionSpecified, int asyncId, bool asyncIdSpecified) {
        this.PlayAsync(sessionId, speed, maxBytes, actionVersion, actionVersionSpecified, asyncId, asyncIdSpecified, null);
    }
    
    public void PlayAsync(string sessionId, int speed, int maxBytes, int actionVersion, bool actionVersionSpecified, int asyncId, bool asyncIdSpecified, object userState) {
        if ((this.PlayOperationCompleted == null)) {
            this.PlayOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPlayOperationCompleted);
        }
        this.InvokeAsync("Play", new object[] {
                    sessionId,
                    speed,
                    maxBytes,
                    actionVersion,
                    actionVersionSpecified,
                    asyncId,
                    asyncIdSpecified}, this.PlayOperationCompleted, userState);
    }
    
    private void OnPlayOperationCompleted(object arg) {
        if ((this.PlayCompleted != null)) {
            System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
            this.PlayCompleted(this, new PlayCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
    }
    
    [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamControl:1#Pause", RequestNamespace="urn:schemas-dranetia-com:service:StreamControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:StreamControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
    public void Pause([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId) {
        this.Invoke("Pause", new object[] {
                    sessionId});
    }
    
    public System.IAsyncResult BeginPause(string sessionId, System.AsyncCallback callback, object asyncState) {
        return this.BeginInvoke("Pause", new object[] {
                    sessionId}, callback, asyncState);
    }
    
    public void EndPause(System.IAsyncResult asyncResult) {
        this.EndInvoke(asyncResult);
    }
    
    public void PauseAsync(string sessionId) {
        this.PauseAsync(sessionId, null);
    }
    
    public void PauseAsync(string sessionId, object userState) {
        if ((this.PauseOperationCompleted == null)) {
            this.PauseOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPauseOperationCompleted);
        }
        this.InvokeAsync("Pause", new object[] {
                    sessionId}, this.PauseOperationCompleted, userState);
    }
    
    private void OnPauseOperationCompleted(object arg) {
        if ((this.PauseCompleted != null)) {
            System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
            this.PauseCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
    }
    
    [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamControl:1#Reverse", RequestNamespace="urn:schemas-dranetia-com:service:StreamControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:StreamControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
    public void Reverse([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int speed, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int maxBytes, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] int actionVersion, [System.Xml.Serialization.XmlIgnoreAttribute()] [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] bool actionVersionSpecified, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref int asyncId, [System.Xml.Serialization.XmlIgnoreAttribute()] [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] ref bool asyncIdSpecified, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] out int streamPos, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] [System.Xml.Serialization.XmlIgnoreAttribute()] out bool streamPosSpecified) {
        object[] results = this.Invoke("Reverse", new object[] {
                    sessionId,
                    speed,
                    maxBytes,
                    actionVersion,
                    actionVersionSpecified,
                    asyncId,
                    asyncIdSpecified});
        asyncId = ((int)(results[0]));
        asyncIdSpecified = ((bool)(results[1]));
        streamPos = ((int)(results[2]));
        streamPosSpecified = ((bool)(results[3]));
    }
    
    public System.IAsyncResult BeginReverse(string sessionId, int speed, int maxBytes, int actionVersion, bool actionVersionSpecified, int asyncId, bool asyncIdSpecified, System.AsyncCallback callback, object asyncState) {
        return this.BeginInvoke("Reverse", new object[] {
                    sessionId,
                    speed,
                    maxBytes,
                    actionVersion,
                    actionVersionSpecified,
                    asyncId,
                    asyncIdSpecified}, callback, asyncState);
    }
    
    public void EndReverse(System.IAsyncResult asyncResult, out int asyncId, out bool asyncIdSpecified, out int streamPos, out bool streamPosSpecified) {
        object[] results = this.EndInvoke(asyncResult);
        asyncId = ((int)(results[0]));
        asyncIdSpecified = ((bool)(results[1]));
        streamPos = ((int)(results[2]));
        streamPosSpecified = ((bool)(results[3]));
    }
    
    public void ReverseAsync(string sessionId, int speed, int maxBytes, int actionVersion, bool actionVersionSpecified, int asyncId, bool asyncIdSpecified) {
        this.ReverseAsync(sessionId, speed, maxBytes, actionVersion, actionVersionSpecified, asyncId, asyncIdSpecified, null);
    }
    
    public void ReverseAsync(string sessionId, int speed, int maxBytes, int actionVersion, bool actionVersionSpecified, int asyncId, bool asyncIdSpecified, object userState) {
        if ((this.ReverseOperationCompleted == null)) {
            this.ReverseOperationCompleted = new System.Threading.SendOrPostCallback(this.OnReverseOperationCompleted);
        }
        this.InvokeAsync("Reverse", new object[] {
                    sessionId,
                    speed,
                    maxBytes,
                    actionVersion,
                    actionVersionSpecified,
                    asyncId,
                    asyncIdSpecified}, this.ReverseOperationCompleted, userState);
    }
    
    private void OnReverseOperationCompleted(object arg) {
        if ((this.ReverseCompleted != null)) {
            System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
            this.ReverseCompleted(this, new ReverseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
    }
    
    [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamControl:1#Seek", RequestNamespace="urn:schemas-dranetia-com:service:StreamControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:StreamControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
    [return: System.Xml.Serialization.XmlElementAttribute("seekTime", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
    public string Seek([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string startTime) {
        object[] results = this.Invoke("Seek", new object[] {
                    sessionId,
                    startTime});
        return ((string)(results[0]));
    }
    
    public System.IAsyncResult BeginSeek(string sessionId, string startTime, System.AsyncCallback callback, object asyncState) {
        return this.BeginInvoke("Seek", new object[] {
                    sessionId,
                    startTime}, callback, asyncState);
    }
    
    public string EndSeek(System.IAsyncResult asyncResult) {
        object[] results = this.EndInvoke(asyncResult);
        return ((string)(results[0]));
    }
    
    public void SeekAsync(string sessionId, string startTime) {
        this.SeekAsync(sessionId, startTime, null);
    }
    
    public void SeekAsync(string sessionId, string startTime, object userState) {
        if ((this.SeekOperationCompleted == null)) {
            this.SeekOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSeekOperationCompleted);
        }
        this.InvokeAsync("Seek", new object[] {
                    sessionId,
                    startTime}, this.SeekOperationCompleted, userState);
    }
    
    private void OnSeekOperationCompleted(object arg) {
        if ((this.SeekCompleted != null)) {
            System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
            this.SeekCompleted(this, new SeekCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
    }
    
    [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:schemas-dranetia-com:service:StreamControl:1#SeekEvent", RequestNamespace="urn:schemas-dranetia-com:service:StreamControl:1", ResponseNamespace="urn:schemas-dranetia-com:service:StreamControl:1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
    [return: System.Xml.Serialization.XmlElementAttribute("seekTime", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
    public string SeekEvent([System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string sessionId, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string mark, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string timeStamp, [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)] string next) {
        object[] results = this.Invoke("SeekEvent", new object[] {
                    sessionId,
                    mark,
                    timeStamp,
                    next});
        return ((string)(results[0]));
    }
    
    public System.IAsyncResult BeginSeekEvent(string sessionId, string mark, string timeStamp, string next, System.AsyncCallback callback, object asyncState) {
        return this.BeginInvoke("SeekEvent", new object[] {
                    sessionId,
                    mark,
                    timeStamp,
                    next}, callback, asyncState);
    }
    
    public string EndSeekEvent(System.IAsyncResult asyncResult) {
        object[] results = this.EndInvoke(asyncResult);
        return ((string)(results[0]));
    }
    
    public void SeekEventAsync(string sessionId, string mark, string timeStamp, string next) {
        this.SeekEventAsync(sessionId, mark, timeStamp, next, null);
    }
    
    public void SeekEventAsync(string sessionId, string mark, string timeStamp, string next, object userState) {
        if ((this.SeekEventOperationCompleted == null)) {
            this.SeekEventOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSeekEventOperationCompleted);
        }
        this.InvokeAsync("SeekEvent", new object[] {
                    sessionId,
                    mark,
                    timeStamp,
                    next}, this.SeekEventOperationCompleted, userState);
    }
    
    private void OnSeekEventOperationCompleted(object arg) {
        if ((this.SeekEventCompleted != null)) {
            System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
            this.SeekEventCompleted(this, new SeekEventCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
        }
    }
    
    public new void CancelAsync(object userState) {
        base.CancelAsync(userState);
    }
}
}
