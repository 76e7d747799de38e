using System;
using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Properties;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Views;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels
{
    /// <summary>
    /// The progress screen: follows the engine's caching and execution while the plan is applied,
    /// and on completion keeps the result for the engine, records or removes the product's
    /// registry key and shows the finish screen.
    /// </summary>
    public class ProgressViewModel : ViewModelBase, IDisposable
    {
        private int _cacheProgress;
        private int _executeProgress;

        public ProgressViewModel(MainWindowViewModel mainViewModel) : base(mainViewModel)
        {
            MainWindowViewModel.PropertyChanged += MainWindowViewModel_PropertyChanged;
            Bootstrapper.ApplyBegin += ApplyBegin;
            Bootstrapper.CacheAcquireProgress += CacheAcquireProgress;
            Bootstrapper.ExecuteProgress += ExecuteProgress;
            Bootstrapper.ApplyComplete += ApplyComplete;
        }

        public string Title
        {
            get
            {
                switch (InstallationMode)
                {
                    case InstallationMode.Install: return Resources.strInstalling;
                    case InstallationMode.Uninstall: return Resources.strUninstalling;
                    case InstallationMode.Repair: return Resources.strRepairing;
                    case InstallationMode.Cancel: return Resources.strCanceling;
                    default: return Resources.strMessageInitialize;
                }
            }
        }

        public string Message
        {
            get
            {
                switch (InstallationMode)
                {
                    case InstallationMode.Install: return Resources.strPleaseWaitWhileInstalling;
                    case InstallationMode.Uninstall: return Resources.strPleaseWaitWhileUninstalling;
                    case InstallationMode.Repair: return Resources.strPleaseWaitWhileRepairing;
                    case InstallationMode.Cancel: return Resources.strPleaseWaitWhileCanceling;
                    default: return "";
                }
            }
        }

        /// <summary>Overall percentage: caching and execution count half each.</summary>
        public int Progress
        {
            get { return (_cacheProgress + _executeProgress) / 2; }
        }

        private void ApplyBegin(object sender, ApplyBeginEventArgs e)
        {
            MainWindowViewModel.BurnInstallationState = BurnInstallationState.Applying;
        }

        private void CacheAcquireProgress(object sender, CacheAcquireProgressEventArgs e)
        {
            _cacheProgress = e.OverallPercentage;
            OnPropertyChanged("Progress");
            if (MainWindowViewModel.Canceled)
                e.Result = Result.Cancel;
        }

        private void ExecuteProgress(object sender, ExecuteProgressEventArgs e)
        {
            _executeProgress = e.OverallPercentage;
            OnPropertyChanged("Progress");
            if (MainWindowViewModel.Canceled)
                e.Result = Result.Cancel;
        }

        private void ApplyComplete(object sender, ApplyCompleteEventArgs e)
        {
            Model.FinalResult = e.Status;
            MainWindowViewModel.BurnInstallationState = BurnInstallationState.Applied;
            if (e.Status >= 0 && !MainWindowViewModel.Canceled)
            {
                if (Model.PlannedAction == LaunchAction.Uninstall)
                    MainWindowViewModel.DeleteRegistryKey();
                else
                    MainWindowViewModel.CreateRegistryKey();
            }
            if (MainWindowViewModel.InstallerUpgrade)
                return;
            Bootstrapper.Dispatcher.BeginInvoke(new Action(() =>
            {
                MainWindowViewModel.CurrentView = new FinishView(MainWindowViewModel.FinishViewModel);
            }));
        }

        private void MainWindowViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "InstallationMode")
            {
                OnPropertyChanged("Title");
                OnPropertyChanged("Message");
            }
        }

        public void Dispose()
        {
            MainWindowViewModel.PropertyChanged -= MainWindowViewModel_PropertyChanged;
            Bootstrapper.ApplyBegin -= ApplyBegin;
            Bootstrapper.CacheAcquireProgress -= CacheAcquireProgress;
            Bootstrapper.ExecuteProgress -= ExecuteProgress;
            Bootstrapper.ApplyComplete -= ApplyComplete;
        }
    }
}
