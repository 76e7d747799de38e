using System.Windows.Controls;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Views
{
    public partial class InstallerHomeView : UserControl
    {
        public InstallerHomeView(InstallerHomeViewModel viewModel)
        {
            InitializeComponent();
            DataContext = viewModel;
        }
    }
}
