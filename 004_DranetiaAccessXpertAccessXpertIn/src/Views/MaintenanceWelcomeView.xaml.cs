using System.Windows.Controls;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Views
{
    public partial class MaintenanceWelcomeView : UserControl
    {
        public MaintenanceWelcomeView(MaintenanceWelcomeViewModel viewModel)
        {
            InitializeComponent();
            DataContext = viewModel;
        }
    }
}
