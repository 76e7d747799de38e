using System.Windows;
using System.Windows.Interop;
using System.Windows.Threading;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI
{
    /// <summary>
    /// The setup window: shows the intro screen while ShowIntroPage is set, else the current
    /// screen, and gives the engine its handle as the owner of what Apply shows.
    /// </summary>
    public partial class MainWindow : Window
    {
        /// <summary>The window the message boxes belong to.</summary>
        public static MainWindow _mainWindow;

        public MainWindow(MainWindowViewModel viewModel)
        {
            InitializeComponent();
            DataContext = viewModel;
            _mainWindow = this;
            SourceInitialized += (sender, e) => viewModel.Hwnd = new WindowInteropHelper(this).Handle;
            Closing += (sender, e) =>
            {
                // While applying, the window stays open so that the engine can finish or roll
                // back; once the apply is complete, closing ends setup.
                bool applying = viewModel.BurnInstallationState == BurnInstallationState.Applying;
                if (!applying && viewModel.Canceled)
                    Dispatcher.BeginInvokeShutdown(DispatcherPriority.Normal);
                viewModel.Canceled = true;
                e.Cancel = applying;
            };
        }
    }
}
