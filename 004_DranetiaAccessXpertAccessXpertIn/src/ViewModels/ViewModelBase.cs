using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Helpers;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels
{
    /// <summary>
    /// Base of the screens' view models: they reach the bootstrapper through the main window's
    /// view model and share its installation state and mode.
    /// </summary>
    public abstract class ViewModelBase : NotifyPropertyChanged
    {
        protected ViewModelBase(MainWindowViewModel mainViewModel)
        {
            MainWindowViewModel = mainViewModel;
        }

        public MainWindowViewModel MainWindowViewModel { get; private set; }

        public Model Model
        {
            get { return MainWindowViewModel.Model; }
        }

        public BootstrapperApplication Bootstrapper
        {
            get { return Model.Bootstrapper; }
        }

        public Engine Engine
        {
            get { return Model.Engine; }
        }

        public BurnInstallationState BurnInstallationState
        {
            get { return MainWindowViewModel.BurnInstallationState; }
        }

        public InstallationMode InstallationMode
        {
            get { return MainWindowViewModel.InstallationMode; }
            set { MainWindowViewModel.InstallationMode = value; }
        }
    }
}
