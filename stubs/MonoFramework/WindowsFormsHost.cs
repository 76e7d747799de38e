// Stand-in for WindowsFormsIntegration's System.Windows.Forms.Integration.WindowsFormsHost, the WPF
// element that hosts a WinForms control; that assembly is not in Mono. Compiled into a part only
// when the build is not on Windows. It holds the hosted control and shows it nowhere.
namespace System.Windows.Forms.Integration
{
    public class WindowsFormsHost : IDisposable
    {
        public Control Child { get; set; }

        public void Dispose()
        {
            Child?.Dispose();
            Child = null;
        }
    }
}
