using System.Windows;
using System.Windows.Interop;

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
            Closed += (sender, e) => viewModel.Canceled = true;
        }
    }
}
