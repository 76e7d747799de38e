/*
 * Code-behind for a modal dialog with a title, a message, an accept button and an optional reject
 * button. After the dialog closes, the caller reads UserClickedButton to see the choice. It stays
 * None if the window closes without a click, such as by the auto-close timer.
 */
using System;
using System.Timers;
using System.Windows;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities
{
    /// <summary>
    /// Interaction logic for MessageBoxDialog.xaml
    /// </summary>
    public partial class MessageBoxDialog
    {
        public enum ButtonClicked { None, ButtonAccept, ButtonReject };

        public ButtonClicked UserClickedButton;
        public MessageBoxDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// A null or empty buttonRejectText collapses the reject button, which leaves a
        /// single-button dialog.
        /// </summary>
        public MessageBoxDialog(string messageTitle, string messageContent, string buttonAcceptText, bool autoClose, string buttonRejectText = "")
        {
            InitializeComponent();

            // The timer is hooked to Loaded so the three-second countdown starts once the window
            // shows, not at construction.
            if (autoClose)
            {
                Loaded += CustomMessageBox_Loaded;
            }
            txtTitle.Text = messageTitle;
            txtContent.Text = messageContent;

            btnAccept.Content = buttonAcceptText;

            if (String.IsNullOrEmpty(buttonRejectText))
            {
                btnReject.Visibility = Visibility.Collapsed;
            }
            else
            {
                btnReject.Content = buttonRejectText;
            }
        }

        private void CustomMessageBox_Loaded(object sender, RoutedEventArgs e)
        {
            // System.Timers.Timer raises Elapsed on a thread-pool thread, not the UI thread, so
            // closing must go through CloseWindow. The timer keeps its 3000 ms interval.
            Timer timer = new Timer { Interval = 3000 };
            timer.Elapsed += AutoCloseTimerElapsed;
            timer.Start();
        }

        private void AutoCloseTimerElapsed(object sender, ElapsedEventArgs e)
        {
            CloseWindow();
        }

        private void buttonAccept_Click(object sender, RoutedEventArgs e)
        {
            UserClickedButton = ButtonClicked.ButtonAccept;
            CloseWindow();
        }

        private void buttonRejectClick(object sender, RoutedEventArgs e)
        {
            UserClickedButton = ButtonClicked.ButtonReject;
            CloseWindow();
        }

        private void CloseWindow()
        {
            // Invoke moves Close onto the window's UI thread, which the timer callback needs.
            // Button handlers already run there.
            Dispatcher.Invoke(() =>
            {
                Close();
            });
        }
    }
}
