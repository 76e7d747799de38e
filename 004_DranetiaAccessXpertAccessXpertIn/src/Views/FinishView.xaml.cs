using System.Windows.Controls;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Views
{
    public partial class FinishView : UserControl
    {
        public FinishView(FinishViewModel viewModel)
        {
            InitializeComponent();
            DataContext = viewModel;
        }
    }
}
