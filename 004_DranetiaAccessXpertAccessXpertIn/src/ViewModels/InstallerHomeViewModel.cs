/*
 * The view model behind the first install page: it builds a title from the bundle's display name,
 * loads license text from a file beside the running assembly and exposes commands for
 * documentation, the website, exiting and starting the install. Starting the install is allowed
 * only once the license is accepted; it compares a version stored in the current user's registry
 * with the product version, then sets Install mode and asks the main view model to plan. The
 * constructor subscribes to the engine's PlanComplete and Error events. PlanComplete either shuts
 * down after a cancel or switches to the progress view and applies the plan. Dispose removes both
 * subscriptions.
 */
using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Properties;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Views;
using System;
using System.Diagnostics;
using System.IO;
using ErrorEventArgs = Microsoft.Tools.WindowsInstallerXml.Bootstrapper.ErrorEventArgs;
using System.Linq;
using System.Reflection;
using System.Windows.Input;
using Microsoft.Win32;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels
{
    using Enums;

    /// <summary>
    /// ViewModel for the installation likense and entry view
    /// </summary>
    public class InstallerHomeViewModel : ViewModelBase, IDisposable
    {
        #region Private Fields

        /// <summary>
        /// Built once when the object is created, by joining two resource strings around the
        /// product version with single spaces.
        /// </summary>
        private string _subHeadContent = string.Format("{0} {1} {2}", Resources.strInstallWizardWelcome, Properties.Settings.Default.ProductVersion, Resources.strInstallWizardWelcome4);

        /// <summary>
        /// Backing store for <see cref="ExitInstallerCommand"/>
        /// </summary>
        private ICommand _exitInstallerCommand;

        /// <summary>
        /// Backing store of <see cref="BeginInstallationCommand"/>.
        /// </summary>
        private ICommand _beginInstallationCommand;

        /// <summary>
        /// Backing store for <see cref="DocumentationClickCommand"/>
        /// </summary>
        private ICommand _documentationClickCommand;

        /// <summary>
        /// Backing store for <see cref="GotoDranetiaCommand"/>
        /// </summary>
        private ICommand _gotoDranetiaCommand;

        /// <summary>
        /// Reference to root MainWindow ViewModel
        /// </summary>
        private MainWindowViewModel _mainViewModel;

        /// <summary>
        /// Indicates whether the license as been accepted.
        /// </summary>
        private bool _licenseAccepted;

        #endregion
        /// <summary>
        /// Read-only and fixed after construction, so it never raises change notification.
        /// </summary>
        public string SubHeadContent
        {
            get { return _subHeadContent; }
        }

        public string LicenseText { get; set; }

        public string Title { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the license was accepted.
        /// </summary>
        public bool LicenseAccepted
        {
            get { return _licenseAccepted; }
            // Notifies on every set, even when the value is unchanged.
            set
            {
                _licenseAccepted = value;
                OnPropertyChanged("LicenseAccepted");

                // Also notifies InstallEnabled so that bindings to it re-read their value whenever
                // acceptance changes.
                OnPropertyChanged("InstallEnabled");
            }
        }

        /// <summary>
        /// Standard Constructor
        /// </summary>
        /// <param name="mainViewModel">Reference to application's ViewModelHelper</param>
        public InstallerHomeViewModel(MainWindowViewModel mainViewModel) : base(mainViewModel)
        {
            // The title is formatted from the bundle's display name in the engine's bundle info.
            Title = string.Format(Properties.Resources.strInstallLicenseTerms, Model.BundleInfo.BundleAttributes.DisplayName);
            var path = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            var filename = Path.Combine(path, "LicenseTerms.txt");

            // The license file must sit in the executing assembly's folder; if it cannot be read,
            // the exception leaves the constructor and the view model is not created.
            LicenseText = File.ReadAllText(filename);
            _mainViewModel = mainViewModel;
            // Engine events are wired only after _mainViewModel is stored, because the handlers
            // and commands work through the main view model.
            InitializeEvents();
        }

        /// <summary>
        /// Getter for DocumentationClickCommand
        /// </summary>
        public ICommand DocumentationClickCommand
        {
            get
            {
                // Created on first access and cached, so every later get returns the same command
                // instance.
                _documentationClickCommand = _documentationClickCommand ?? new RelayCommand(param =>
                {
                    try
                    {
                        var procDoc = new Process();
                        var pdfPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location),
                           "AccessXpert Integration with VideoXpert and DigitalSentry_Document.pdf");

                        // An absolute Uri's LocalPath gives back the full path, so FileName gets the
                        // same path as pdfPath.
                        var pdfUri = new Uri(pdfPath, UriKind.Absolute);
                        procDoc.StartInfo.FileName = pdfUri.LocalPath;
                        procDoc.Start();
                        // Blocks the calling thread until the started viewer process exits; any
                        // failure to start or wait is swallowed by the empty catch.
                        procDoc.WaitForExit();

                    }
                    catch
                    {
                        // ignored
                    }
                },
                param => true);

                return _documentationClickCommand;
            }
        }

        public ICommand GotoDranetiaCommand
        {
            get
            {
                _gotoDranetiaCommand = _gotoDranetiaCommand ?? new RelayCommand(param =>
                {
                    // Hands a web address to Process.Start; any exception is not caught here.
                    Process.Start("https://www.Dranetia.example");
                },
                param => true);

                return _gotoDranetiaCommand;
            }
        }

        /// <summary>
        /// Getter for BeginInstallationCommand
        /// </summary>
        public ICommand BeginInstallationCommand
        {
            get
            {
                // CanExecute returns LicenseAccepted, so the command is disabled until the license
                // checkbox is set.
                _beginInstallationCommand = _beginInstallationCommand ?? new RelayCommand(param =>
                {

                    // The intro page is hidden before any checks, so it stays hidden even if the
                    // version check fails or a downgrade is found.
                    _mainViewModel.ShowIntroPage = false;
                    try
                    {
                        // Opened for writing; it returns null when the key does not exist, and
                        // then the version check is skipped entirely.
                        var registry = Registry.CurrentUser.OpenSubKey(@"Software\Dranetia\AccessXpertVideoIntegration", true);
                        if (registry != null)
                        {
                            // Convert.ToString turns a missing value (null) into an empty string,
                            // which skips the comparison.
                            var installedversion = Convert.ToString(registry.GetValue("Version"));

                            var downGrade = false;
                            if (!string.IsNullOrEmpty(installedversion))
                            {
                                var currentversion = Properties.Settings.Default.ProductVersion.ToString();

                                var installedversions = installedversion.Split('.');
                                var currverions = currentversion.Split('.');

                                // Compares numerically part by part, over the installed version's
                                // part count. Example: installed 2.1.0 against current 2.0.5 gives
                                // 2 equal, then 1 > 0, so downGrade is true. Installed 2.0 against
                                // current 2.0.5 finds two equal parts and leaves downGrade false.
                                for (var i = 0; i < installedversions.Count(); i++)
                                {
                                    var installedVersionAtPosition = Convert.ToInt32(installedversions[i]);
                                    var currentversionAtPosition = Convert.ToInt32(currverions[i]);
                                    if (installedVersionAtPosition > currentversionAtPosition)
                                    {
                                        Bootstrapper.Engine.Log(LogLevel.Verbose, "Installed  version large. Downgrade case.");
                                        downGrade = true;
                                        break;
                                    }

                                    if (installedVersionAtPosition < currentversionAtPosition)
                                    {
                                        Bootstrapper.Engine.Log(LogLevel.Verbose, "Current version large. Upgrade case.");
                                        downGrade = false;
                                        break;
                                    }
                                    // Logged once for each equal part; the loop continues to the
                                    // next part.
                                    Bootstrapper.Engine.Log(LogLevel.Verbose, "Same version");
                                }

                                if (downGrade)
                                {
                                    MessageBoxModel box = new MessageBoxModel();
                                    // Shows the higher-version message with CheckCancel as its
                                    // callback, then requests shutdown of the engine dispatcher.
                                    box.ShowCustomMessage(Properties.Resources.strHiherVersionInstalled, "Exit", false, Properties.Settings.Default.ProductName, 300, null, CheckCancel);
                                    Model.Bootstrapper.Dispatcher.InvokeShutdown();
                                }
                            }
                            // Closed only on the path where the key was opened.
                            registry.Close();
                        }
                        // Install mode is set before planning; PlanComplete handles the plan's
                        // result.
                        InstallationMode = InstallationMode.Install;
                        MainWindowViewModel.PlanAction(LaunchAction.Install);


                    }
                    catch (Exception ex)
                    {
                        // A non-numeric version part or a registry failure lands here; it is
                        // logged at verbose level, and mode and planning are skipped.
                        Bootstrapper.Engine.Log(LogLevel.Verbose, "Installer version is not available in registry{}" + ex.ToString());
                    }

                },
                param => LicenseAccepted);

                return _beginInstallationCommand;
            }
        }

        /// <summary>
        /// Getter for ExitInstallerCommand
        /// </summary>
        public ICommand ExitInstallerCommand
        {
            get
            {
                _exitInstallerCommand = _exitInstallerCommand ?? new RelayCommand(param =>
                {
                    var box = new MessageBoxModel();
                    // Asks for Yes/No confirmation and passes CheckCancel as the callback that
                    // sets the shared cancel flag.
                    box.ShowCustomMessage(Resources.strInstallExitConfirm, "Yes", false, Properties.Settings.Default.ProductName, 300, "No", CheckCancel);                   
                },
                param => true);

                return _exitInstallerCommand;
            }
        }

        private void CheckCancel(string obj)
        {            
            // The callback's string argument is not used; it only sets Canceled.
            _mainViewModel.Canceled = true;
        }

        /// <summary>
        /// Wires up Burn engine events
        /// </summary>
        private void InitializeEvents()
        {
            // These subscriptions stay active until Dispose removes them.
            Bootstrapper.PlanComplete += PlanComplete;
            Bootstrapper.Error += ExecuteError; ;
        }

        /// <summary>
        /// Event handler for when the Burn engine has completed planning and is about to start executing the actions
        /// required by the caller.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The PlanCompleteEventArgs instance containing the event data.</param>
        private void PlanComplete(object sender, PlanCompleteEventArgs e)
        {
            // A cancel set by the exit dialog or by ExecuteError makes the handler shut down
            // instead of applying the plan.
            if (MainWindowViewModel.Canceled)
            {
                Bootstrapper.Dispatcher.InvokeShutdown();
                return;
            }

            // The view change is queued asynchronously on the engine dispatcher, and ApplyAction
            // is called without waiting for it.
            Model.Bootstrapper.Dispatcher.BeginInvoke(
               new Action(() =>
               {
                   MainWindowViewModel.CurrentView = new ProgressView(MainWindowViewModel.ProgressViewModel);
               }));

            MainWindowViewModel.ApplyAction();
        }

        private void ExecuteError(object sender, ErrorEventArgs e)
        {
            // Sets both flags under a lock on this instance, so they are written together.
            lock (this)
            {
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
        /// Releases unmanaged resources and performs other cleanup operations before the <see cref="InstallerHomeViewModel"/> is reclaimed by garbage collection.
        /// </summary>
        /// <param name="disposing">
        /// <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
            // Only an explicit Dispose() reaches here with true, and it detaches both engine
            // handlers added in InitializeEvents.
            if (disposing)
            {
                // Unwire events here.

                Bootstrapper.PlanComplete -= PlanComplete;
                Bootstrapper.Error -= ExecuteError;
            }
        }
    }
}
