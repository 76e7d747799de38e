namespace TelviRex.Services.DiagnosticReporting
{

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    public delegate void GetPdDiagnosticsCompletedEventHandler(object sender, GetPdDiagnosticsCompletedEventArgs e);
}
