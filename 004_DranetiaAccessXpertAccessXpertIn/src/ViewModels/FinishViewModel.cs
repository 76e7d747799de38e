using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums;
using System;
using System.Windows.Input;
using System.IO;


namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels
{
    /// <summary>
    /// ViewModel for the final view. Reports whether the installation completed successfully or not.
    /// </summary>
    public class FinishViewModel : ViewModelBase, IDisposable
    {
        private string _title;
        private string _subTitle;
        private ICommand _closeCommand;

        /// <summary>
        /// Standard constructor
        /// </summary>
        /// <param name="mainViewModel"><see cref="MainWindowViewModel"/> instance</param>
        public FinishViewModel(MainWindowViewModel mainViewModel)
            : base(mainViewModel)
        {
            // Strings are built once here for the mode at construction time, and rebuilt by the
            // PropertyChanged handler whenever the main view model reports a new InstallationMode.
            BuildStrings();
            // This subscription keeps this instance reachable from the main view model until
            // Dispose removes it.
            MainWindowViewModel.PropertyChanged += MainWindowViewModel_PropertyChanged;
        }

        /// <summary>
        /// Gets or sets the main message displayed at the top of the view
        /// </summary>
        public string Title
        {
            get { return _title; }

            set
            {
                if (_title != value)
                {
                    _title = value;
                    OnPropertyChanged("Title");
                }
            }
        }

        /// <summary>
        /// Gets or sets the message displayed under the <see cref="Title"/>
        /// </summary>
        public string Subtitle
        {
            get { return _subTitle; }
            set
            {
                if (_subTitle != value)
                {
                    _subTitle = value;
                    OnPropertyChanged("Subtitle");
                }
            }
        }

        /// <summary>
        /// The command to close the root window
        /// </summary>
        public ICommand CloseCommand
        {
            get
            {
                // The command is created lazily on first read and cached, so every binding shares
                // one instance.
                _closeCommand = _closeCommand ?? new RelayCommand(param =>
                {
                    // InvokeShutdown only asks the dispatcher to stop; the file work below still
                    // runs in this handler after the call.
                    Model.Bootstrapper.Dispatcher.InvokeShutdown();
                    if (InstallationMode == InstallationMode.Install)
                    {
                        try
                        {
                            var srcPath = @"C:\ProgramData\Lanmerel\Plugins\Dranetia\Configuration\ControlPointCache.xml";

                            // Combine gets a single element here, so the result is just the
                            // application data folder plus the appended subfolder.
                            var destination = System.IO.Path.Combine(new string[]
                            {
                                System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) +  @"\Dranetia"
                            });

                            var destinationFile = destination + @"\ControlPointCache.xml";

                            // An existing cached file in the destination is never overwritten, so
                            // a reinstall keeps the user's current copy.
                            if (!File.Exists(destinationFile))
                            {
                                // CreateDirectory does nothing if the folder already exists, so it
                                // is needed only for a first install.
                                System.IO.Directory.CreateDirectory(destination);
                                File.Copy(srcPath, destinationFile);
                            }

                        }
                        catch (Exception ex)
                        {
                            // Any failure, such as a missing source file, is logged at verbose
                            // level only; the wizard still closes.
                            Engine.Log(LogLevel.Verbose, ex.Message);
                        }
                    }
                    else if (InstallationMode == InstallationMode.Uninstall)
                    {
                        try
                        {
                            string pathToDelete = @"C:\ProgramData\Lanmerel\Plugins\Dranetia";
                            // The check lets an uninstall proceed quietly when the plugin data
                            // folder was never created.
                            if (Directory.Exists(pathToDelete))
                            {
                                // Recursive delete removes the whole plugin data tree, including
                                // the cached configuration file copied on install.
                                Directory.Delete(pathToDelete, true);
                            }

                        }
                        catch (Exception ex)
                        {
                            Engine.Log(LogLevel.Verbose, @"Deleting LanmerelVMS Folder from ProgramData.");
                            Engine.Log(LogLevel.Verbose, ex.Message);
                        }
                    }
                },
                param => true);

                return _closeCommand;
            }
        }

        /// <summary>
        /// Sets the text that is displayed on the view
        /// </summary>
        private void BuildStrings()
        {
            // Any mode not listed, including one not yet set, falls to the default branch with an
            // empty subtitle.
            switch (InstallationMode)
            {
                default:
                    Title = Properties.Resources.strInstallationStateUnknown;
                    Subtitle = "";
                    break;
                case InstallationMode.Install:
                    Title = Properties.Resources.strInstallComplete;
                    Subtitle = string.Format(Properties.Resources.strInstallThankyou, Properties.Settings.Default.ProductName);
                    break;
                case InstallationMode.Uninstall:
                    Title = Properties.Resources.strUninstallComplete;
                    Subtitle = string.Format(Properties.Resources.strUninstallThankyou, Properties.Settings.Default.ProductName);
                    break;
                case InstallationMode.Repair:
                    Title = Properties.Resources.strRepairComplete;
                    Subtitle = string.Format(Properties.Resources.strRepairThankyou, Properties.Settings.Default.ProductName);
                    break;
                case InstallationMode.Cancel:
                    Title = Properties.Resources.strActionCanceled;
                    Subtitle = "";
                    break;
            }
        }

        /// <summary>
        /// Event handler for when a property of the <see cref="MainWindowViewModel"/> changes.
        /// </summary>
        /// <param name="sender">event sender</param>
        /// <param name="e">Property change event args</param>
        private void MainWindowViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Only InstallationMode changes matter here; other main view model property changes
            // are ignored.
            if (e.PropertyName == "InstallationMode")
            {
                BuildStrings();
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
        /// Releases unmanaged resources and performs other cleanup operations before the <see cref="FinishViewModel"/> is reclaimed by garbage collection.
        /// </summary>
        /// <param name="disposing">
        /// <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unsubscribing releases this view model from the main view model's event list.
                MainWindowViewModel.PropertyChanged -= MainWindowViewModel_PropertyChanged;
            }
        }
    }
}
