namespace TelviRex.Services.SoftwareUpdate {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetModulesCompletedEventHandler(object sender, GetModulesCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void UpdateCompletedEventHandler(object sender, UpdateCompletedEventArgs e);
}
