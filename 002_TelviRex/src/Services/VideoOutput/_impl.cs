namespace TelviRex.Services.VideoOutput {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void ConnectCompletedEventHandler(object sender, ConnectCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void DisconnectCompletedEventHandler(object sender, DisconnectCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetActiveSessionIdsCompletedEventHandler(object sender, GetActiveSessionIdsCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetActiveSessionsCompletedEventHandler(object sender, GetActiveSessionsCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetSessionParametersCompletedEventHandler(object sender, GetSessionParametersCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetStreamPriorityCompletedEventHandler(object sender, GetStreamPriorityCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void QueryCompletedEventHandler(object sender, QueryCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void RefreshSessionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void SetStreamPriorityCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:VideoOutput:1")]
    [System.SerializableAttribute()]
    public enum RESOLUTIONS {

        /// <remarks/>
        SIF,

        /// <remarks/>
        QSIF,

        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("2SIF")]
        Item2SIF,

        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("4SIF")]
        Item4SIF,

        /// <remarks/>
        D1,

        /// <remarks/>
        CIF,

        /// <remarks/>
        QCIF,

        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("2CIF")]
        Item2CIF,

        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("4CIF")]
        Item4CIF,

        /// <remarks/>
        PALD1,
    }

    /// <remarks/>
    public enum eTVFormat
    {

        /// <remarks/>
        Unknown = -1,

        /// <remarks/>
        NTSC,

        /// <remarks/>
        PAL,
    }
}
