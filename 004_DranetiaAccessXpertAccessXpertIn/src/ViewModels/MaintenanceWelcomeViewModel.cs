using System;
using System.Windows.Input;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums;
using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Views;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Properties;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels
{
    /// <summary>
    /// Maintenance option page ViewModel
    /// </summary>
    public class MaintenanceWelcomeViewModel : ViewModelBase, IDisposable
    {
        #region Private Members

        /// <summary>
        /// Backing store for the <see cref="RepairCommand"/> property.
        /// </summary>
        private ICommand _repairCommand;

        /// <summary>
        /// Backing store for the <see cref="UninstallCommand"/> property.
        /// </summary>
        private ICommand _uninstallCommand;

        /// <summary>
        /// Backing store for the <see cref="CancelCommand"/> property.
        /// </summary>
        private ICommand _cancelCommand;
        /// <summary>
        /// Sub header content.
        /// </summary>
        private string _subHeadContent = string.Format("{0} {1} {2}", Resources.strUnInstWizardWelcome, Properties.Settings.Default.ProductVersion, Resources.strUnInstWizardWelcome4);
        #endregion

        /// <summary>
        /// Standard Constructor
        /// </summary>
        /// <param name="mainViewModel">Reference to the main view model</param>
        public MaintenanceWelcomeViewModel(MainWindowViewModel mainViewModel) : base(mainViewModel)
        {
            // This subscription refreshes the button states when the detected install state
            // changes, and is removed in Dispose.
            MainWindowViewModel.PropertyChanged += MainWindowViewModel_PropertyChanged;
            // Engine events are attached here and detached in Dispose.
            InitializeEvents();
        }

        /// <summary>
        /// Gets a bool value indicating whether RepairCommand can execute.  Used by View.
        /// </summary>
        public bool RepairEnabled { get { return RepairCommand.CanExecute(this); } }

        /// <summary>
        /// Gets a bool value indicating whether UninstallCommand can execute. Used by View.
        /// </summary>
        public bool UninstallEnabled { get { return UninstallCommand.CanExecute(this); } }

        /// <summary>
        /// Gets the message to be displayed at the top of the view
        /// </summary>
        public string SubHeadContent
        {
            get { return _subHeadContent; }
        }

        /// <summary>
        /// Gets the ICommand to invoke when "Repair" button is clicked
        /// </summary>
        public ICommand RepairCommand
        {
            get
            {
                _repairCommand = _repairCommand ?? new RelayCommand(param =>
                {
                    InstallationMode = InstallationMode.Repair;
                    MainWindowViewModel.PlanAction(LaunchAction.Repair);
                },
                param => BurnInstallationState == BurnInstallationState.Present);

                return _repairCommand;
            }
        }

        /// <summary>
        /// Gets the ICommand to invoke when the "Uninstall" button is clicked
        /// </summary>
        public ICommand UninstallCommand
        {
            get
            {
                _uninstallCommand = _uninstallCommand ?? new RelayCommand(param =>
                {
                    InstallationMode = InstallationMode.Uninstall;
                    // IsUninstall is set before planning so it is already true when planning
                    // starts.
                    MainWindowViewModel.IsUninstall = true;
                    MainWindowViewModel.PlanAction(LaunchAction.Uninstall);
                },
                param => BurnInstallationState == BurnInstallationState.Present);

                return _uninstallCommand;
            }
        }

        /// <summary>
        /// Gets the ICommand to invoke when "Cancel" button is clicked
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                _cancelCommand = _cancelCommand ?? new RelayCommand(param =>
                {
                    // Locking this serializes clicks on this instance only; the dialog is shown
                    // while the lock is held.
                    lock (this)
                    {
                        var box = new MessageBoxModel();
                        box.ShowCustomMessage(Resources.strInstallCancelConfirm, "Yes", false, Properties.Settings.Default.ProductName, 300, "No", CheckCancel);
                    }

                },
                param => true);

                return _cancelCommand;
            }
        }
        private void CheckCancel(string obj)
        {
            MainWindowViewModel.Canceled = true;
        }

        /// <summary>
        /// Event handler for when a property of the <see cref="MainWindowViewModel"/> changes.
        /// </summary>
        /// <param name="sender">event sender</param>
        /// <param name="e">Property changed event args</param>
        private void MainWindowViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // The enabled properties are computed, so bindings must be told when the underlying
            // install state changes.
            if (e.PropertyName == "BurnInstallationState")
            {
                OnPropertyChanged("Title");
                OnPropertyChanged("RepairEnabled");
                OnPropertyChanged("UninstallEnabled");               
            }
        }

        /// <summary>
        /// Wires up Burn engine events
        /// </summary>
        private void InitializeEvents()
        {
            Bootstrapper.PlanComplete += PlanComplete;
            Bootstrapper.Error += ExecuteError; ;
        }

        private void PlanComplete(object sender, PlanCompleteEventArgs e)
        {
            // A cancel confirmed during planning shuts the application down instead of applying
            // the plan.
            if (MainWindowViewModel.Canceled)
            {
                Bootstrapper.Dispatcher.InvokeShutdown();
                return;
            }
            // In an upgrade run the progress view is not switched in here, but the action is still
            // applied.
            if (!Model.Upgrade)
            {
                Model.Bootstrapper.Dispatcher.BeginInvoke(
                    new Action(() =>
                    {
                        MainWindowViewModel.CurrentView = new ProgressView(MainWindowViewModel.ProgressViewModel);
                    }));

            }

            // The action is applied in every case that is not cancelled, whether or not the view
            // changed.
            MainWindowViewModel.ApplyAction();
        }

        /// <summary>
        /// Event handler for when an error has occured
        /// </summary>
        /// <param name="sender">event sender</param>
        /// <param name="e">Error event arg</param>
        private void ExecuteError(object sender, ErrorEventArgs e)
        {
            lock (this)
            {
                // The engine error is flagged as handled and the run is marked cancelled, so later
                // planning shuts down.
                Model.ErrorHandled = true;
                MainWindowViewModel.Canceled = true;
            }
        }

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Releases unmanaged resources and performs other cleanup operations before the <see cref="MaintenanceWelcomeViewModel"/> is reclaimed by garbage collection.
        /// </summary>
        /// <param name="disposing">
        /// <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unwire events here.

                Bootstrapper.PlanComplete -= PlanComplete;
                Bootstrapper.Error -= ExecuteError;
            }
        }
    }
}
