/*
 * Shows a MessageBoxDialog modally, owned by MainWindow._mainWindow and centred on screen. It then
 * may run a callback, depending on which button the user clicked.
 */
using System;
using System.Windows;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities
{
    public class MessageBoxModel
    {
        public void ShowCustomMessage(string message, string buttonText, bool autoClose, string title,
            double width = 300, string button2Text = "", Action<string> AfterHideCallback = null, string parameter = null)
        {
            var customMessageBox = new MessageBoxDialog(title, message, buttonText, autoClose, button2Text)
            {
                Owner = MainWindow._mainWindow,
                WindowStartupLocation = WindowStartupLocation.CenterScreen
            };
            customMessageBox.ShowDialog();

            // ShowDialog blocks until the window closes, so UserClickedButton is final here. The
            // callback gets parameter only after an accept click. Reject or auto-close skips it.
            if (AfterHideCallback != null)
            {
                if (customMessageBox.UserClickedButton == MessageBoxDialog.ButtonClicked.ButtonAccept)
                {
                    AfterHideCallback(parameter);
                }
            }
        }
    }
}
