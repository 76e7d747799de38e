namespace TelviRex.Services.StreamDiscovery {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void StreamQueryCompletedEventHandler(object sender, StreamQueryCompletedEventArgs e);
}
