namespace TelviRex.Services.AudioOutput
{

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void ConnectCompletedEventHandler(object sender, ConnectCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void DisconnectCompletedEventHandler(object sender, DisconnectCompletedEventArgs e);

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "EVENT-URN", Namespace = "urn:schemas-dranetia-com:service:AudioOutput:1")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public enum EVENTURN
    {

        AlarmRecord,

        MotionRecord,

        TimedRecord,

        MarkRecord,

        AllRecord,
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetActiveSessionIdsCompletedEventHandler(object sender, GetActiveSessionIdsCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetActiveSessionsCompletedEventHandler(object sender, GetActiveSessionsCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetSessionParametersCompletedEventHandler(object sender, GetSessionParametersCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetStreamPriorityCompletedEventHandler(object sender, GetStreamPriorityCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void QueryCompletedEventHandler(object sender, QueryCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void RefreshSessionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void SetStreamPriorityCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
}
