using System.Windows.Controls;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Views
{
    public partial class ProgressView : UserControl
    {
        public ProgressView(ProgressViewModel viewModel)
        {
            InitializeComponent();
            DataContext = viewModel;
        }
    }
}
