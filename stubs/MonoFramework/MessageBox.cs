// Stand-in for PresentationFramework's System.Windows.MessageBox and its enums; that assembly is
// not in Mono. Compiled into a part only when the build is not on Windows. It shows the WinForms
// message box, whose buttons and icons have the same values.
namespace System.Windows
{
    public enum MessageBoxButton
    {
        OK = 0,
    }

    public enum MessageBoxImage
    {
        Hand = 16,
        Error = 16,
        Information = 64,
    }

    public static class MessageBox
    {
        public static void Show(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon)
        {
            Forms.MessageBox.Show(messageBoxText, caption, (Forms.MessageBoxButtons)button, (Forms.MessageBoxIcon)icon);
        }
    }
}
