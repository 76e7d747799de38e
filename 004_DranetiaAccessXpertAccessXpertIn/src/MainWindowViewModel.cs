/*
 * Drives the installer window's state from engine events. It subscribes to the bootstrapper's
 * DetectBegin, DetectComplete and Error events and records whether the bundle is installed. When
 * detection completes, it queues work on the UI dispatcher that shows the home view, shows the
 * maintenance view, or plans an uninstall. In upgrade mode it plans and applies an uninstall, then
 * shuts the dispatcher down without showing any view. The DSClientSDKIsInstalled flag lives in an
 * engine numeric variable rather than a field. Errors and cancellation both go through the
 * Canceled setter, which can stop the message loop that BootstrapperApplication.Run is blocked in.
 */
using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Helpers;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.ViewModels;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Views;
using System;
using System.IO;
using ErrorEventArgs = Microsoft.Tools.WindowsInstallerXml.Bootstrapper.ErrorEventArgs;
using System.Reflection;
using System.Windows;
using System.Windows.Threading;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI
{
        /// <summary>
        /// Main Window View Model class
        /// </summary>
        public class MainWindowViewModel : NotifyPropertyChanged, System.IDisposable
        {
                #region data member

                //Resource
                private static FrameworkElement _currentView = null;

                /// <summary>
                /// _currentView and _introView are static, so every instance reads and writes the
                /// same two views, while PropertyChanged is raised only by the instance whose
                /// setter ran.
                /// </summary>
                private static FrameworkElement _introView = null;
                private Model _model;
                private string _title = "AccessXpert Video Integration Setup";
                private BurnInstallationState _burnInstallationState;
                private InstallationMode installationMode;
                /// <summary>
                /// Public field that also backs InstallerUpgrade; neither a direct write nor the
                /// property setter raises a change notification.
                /// </summary>
                public bool _installerUpgrade;
                private bool _canceled;
                private bool _showIntroPage;
                private bool _isUninstall;

                #endregion data member

                #region Constructor

                /// <summary>
                /// Constructor accept Model as parameter
                /// </summary>
                /// <param name="model">Model passed as parameter</param>
                public MainWindowViewModel(Model model, bool Upgrade)
                {
                       this. _model = model;
                       Hwnd = IntPtr.Zero;
                       // Both setters ignore unchanged values, so these assignments raise
                       // PropertyChanged only if the value differs from the field's default.
                       BurnInstallationState = BurnInstallationState.Initializing;
                       InstallationMode = InstallationMode.Undefined;
                       InstallerUpgrade = Upgrade;
                       MaintenanceWelcomeViewModel = new MaintenanceWelcomeViewModel(this);
                       ProgressViewModel = new ProgressViewModel(this);
                       FinishViewModel = new FinishViewModel(this);
                       InstallerHomeViewModel = new InstallerHomeViewModel(this);
                       // Writes 0 to the engine variable through the model's bootstrapper, so
                       // _model must already be set; Run may later raise it to 1.
                       DSClientSDKIsInstalled = false;
                        // Subscribing goes through the Bootstrapper property, which reads _model,
                        // so this call has to follow the assignment of _model.
                        InitializeEvents();
                }

                #endregion Constructor

                #region Properties

                /// <summary>
                /// pass true if you want to do the upgrade otherwise false
                /// </summary>
                public bool InstallerUpgrade
                {
                        get
                        { return _installerUpgrade; }
                        set
                        { _installerUpgrade = value; }
                }

                /// <summary>
                /// Title of BootstrapperApplication Window
                /// </summary>
                public string Title
                {
                        get
                        {
                                return this._title;
                        }
                }

                /// <summary>
                /// Model
                /// </summary>
                public Model Model
                {
                        get { return this._model; }
                }

                /// <summary>
                /// Reads _model.Bootstrapper on each access; its Dispatcher and Engine are used by
                /// every handler below.
                /// </summary>
                public BootstrapperApplication Bootstrapper
                {
                        get
                        {
                                return this._model.Bootstrapper;
                        }
                }

                /// <summary>
                /// Window handle passed to Engine.Apply by ApplyAction; the constructor sets it to
                /// IntPtr.Zero, and nothing in this class changes it.
                /// </summary>
                public System.IntPtr Hwnd { get; set; }

                //Resource
                /// <summary>
                /// CurrentView
                /// </summary>
                public FrameworkElement CurrentView
                {
                        get
                        {
                                return _currentView;
                        }
                        set
                        {
                                _currentView = value;
                                OnPropertyChanged("CurrentView");
                        }
                }

                public FrameworkElement IntroView
                {
                        get
                        {
                                return _introView;
                        }
                        set
                        {
                                _introView = value;
                                OnPropertyChanged("IntroView");
                        }
                }

                /// <summary>
                /// DetectBegin sets this to Present or NotPresent, and DetectComplete and the
                /// Canceled setter read it; assigning the current value again raises no
                /// notification.
                /// </summary>
                public BurnInstallationState BurnInstallationState
                {
                        get
                        {
                                return _burnInstallationState;
                        }
                        set
                        {
                                if (this._burnInstallationState != value)
                                {
                                        this._burnInstallationState = value;
                                        OnPropertyChanged("BurnInstallationState");
                                }
                        }
                }

                public InstallationMode InstallationMode
                {
                        get
                        {
                                return installationMode;
                        }
                        set
                        {
                                if (this.installationMode != value)
                                {
                                        this.installationMode = value;
                                        OnPropertyChanged("InstallationMode");
                                }
                        }
                }

                public bool IsUninstall
                {
                        get
                        {
                                return _isUninstall;
                        }
                        set
                        {
                                _isUninstall = value;
                                OnPropertyChanged("IsUninstall");
                        }
                }

                /// <summary>
                /// MaintenanceWelcomeViewModel
                /// </summary>
                public MaintenanceWelcomeViewModel MaintenanceWelcomeViewModel
                {
                        get;
                        private set;
                }

                public ProgressViewModel ProgressViewModel
                {
                        get;
                        private set;
                }

                public FinishViewModel FinishViewModel
                {
                        get;
                        private set;
                }

                public InstallerHomeViewModel InstallerHomeViewModel
                {
                        get;
                        private set;
                }

                public bool Canceled
                {
                        get
                        {
                                return this._canceled;
                        }
                        set
                        {
                                // Acts only on a change of value, so a second error or cancel
                                // request does nothing more. Any change, including a change back
                                // to false, sets InstallationMode to Cancel.
                                if (this._canceled != value)
                                {
                                        this._canceled = value;
                                        this.InstallationMode = InstallationMode.Cancel;
                                        OnPropertyChanged("Canceled");
                                        // Outside the Applying state, shutdown is queued on the
                                        // dispatcher, which ends Dispatcher.Run in
                                        // BootstrapperApplication.Run and leads to Engine.Quit;
                                        // while applying, no shutdown is requested here.
                                        if (BurnInstallationState != BurnInstallationState.Applying)
                                        {
                                                this.Model.Bootstrapper.Dispatcher.BeginInvoke(new Action(() => { Bootstrapper.Dispatcher.InvokeShutdown(); }));
                                        }
                                }
                        }
                }

                public bool ShowIntroPage
                {
                        get
                        {
                                return _showIntroPage;
                        }
                        set
                        {
                                _showIntroPage = value;
                                OnPropertyChanged("ShowIntroPage");
                        }
                }

                /// <summary>
                /// Backed by the engine's numeric variable rather than a field, so the engine
                /// itself holds the value and every view-model instance sees the same one.
                /// </summary>
                public bool DSClientSDKIsInstalled
                {
                        get
                        {
                                long symbol = this.Model.Bootstrapper.Engine.NumericVariables["DSClientSDKIsInstalled"];
                                // Only exactly 1 counts as installed; 0, 2 or any other value
                                // gives false.
                                if (symbol == 1)
                                        return true;
                                else
                                        return false;
                        }
                        set
                        {
                                this.Model.Bootstrapper.Engine.NumericVariables["DSClientSDKIsInstalled"] = value ? 1 : 0;
                        }
                }

                #endregion Properties

                #region private methods

                /// <summary>
                /// Records the action on the model before calling Engine.Plan; DetectBegin resets
                /// this record to Unknown at the next detection.
                /// </summary>
                public void PlanAction(LaunchAction action)
                {
                        this.Model.PlannedAction = action;
                        this.Model.Bootstrapper.Engine.Plan(action);
                }

                public void ApplyAction()
                {
                        this.Model.Bootstrapper.Engine.Apply(Hwnd);
                }

                /// <summary>
                /// This method is used initilaize the event registration
                /// </summary>
                public void InitializeEvents()
                {
                        // Dispose removes these same three handlers; calling this method a second
                        // time would subscribe each of them again.
                        this.Bootstrapper.DetectBegin += new System.EventHandler<DetectBeginEventArgs>(this.DetectBegin);
                        this.Bootstrapper.DetectComplete += new System.EventHandler<DetectCompleteEventArgs>(this.DetectComplete);
                        this.Bootstrapper.Error += new EventHandler<ErrorEventArgs>(this.ExecuteError);
                }

                /// <summary>
                /// Event Handler for Detect complete event
                /// </summary>
                /// <param name="sender">Sender of this event.</param>
                /// <param name="e">Event arguments.</param>
                private void DetectComplete(object sender, DetectCompleteEventArgs e)
                {
                        // DetectBegin has set the state by the time detection completes. UI work
                        // is queued on the bootstrapper's Dispatcher with BeginInvoke, since this
                        // handler is raised by the engine. NotPresent is the fresh-install case:
                        // the home view is created and the intro page is shown.
                        if (this.BurnInstallationState == BurnInstallationState.NotPresent)
                        {
                                this.Model.Bootstrapper.Dispatcher.BeginInvoke(new System.Action(() =>
                                {
                                        IntroView = new InstallerHomeView(InstallerHomeViewModel);
                                        ShowIntroPage = true;
                                }));
                        }
                        else
                        {
                                this.Model.Bootstrapper.Dispatcher.BeginInvoke(new System.Action(() =>
                                {
                                        // InstallerUpgrade is true only in Run's non-full-display
                                        // uninstall branch; there the uninstall is planned and
                                        // applied here, and no view is set.
                                        if (InstallerUpgrade)
                                        {
                                                // If an error or cancel already set Canceled, the
                                                // loop is shut down without planning anything.
                                                if (this.Canceled)
                                                {
                                                        Bootstrapper.Dispatcher.InvokeShutdown();
                                                }
                                                else
                                                {
                                                        this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, "Entering Upgrade process");
                                                        // Model.Upgrade starts false and is not set in this
                                                        // class. Because this code already runs as a
                                                        // dispatcher operation, the nested BeginInvoke runs
                                                        // after it returns, not immediately.
                                                        if (!this.Model.Upgrade)
                                                        {
                                                                this.Model.Bootstrapper.Dispatcher.BeginInvoke(new System.Action(() =>
                                                                {
                                                                        ProgressViewModel.InstallationMode = InstallationMode.Uninstall;
                                                                }));
                                                        }
                                                        this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, "Starting ApplyAction");
                                                        //Look for DSClientSDK if installed
                                                        if (File.Exists(@"C:\Program Files (x86)\Dranetia\VideoSDK\Merge Module\ZenvitoClientSDK.msm"))
                                                        {
                                                                // Only the true case is written here; when the file
                                                                // is absent, the variable keeps the 0 from the
                                                                // constructor, or the 1 that Run wrote if the file
                                                                // existed at that time.
                                                                DSClientSDKIsInstalled = true;
                                                        }
                                                        this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, "ShouldInstallDSClientSDK =  " + DSClientSDKIsInstalled.ToString() + this.Model.Bootstrapper.Engine.NumericVariables["DSClientSDKIsInstalled"]);
                                                        // The engine handles requests in the order they
                                                        // are made and applies only what was planned, so
                                                        // the uninstall is planned first.
                                                        this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, "Starting PlanAction");
                                                        PlanAction(LaunchAction.Uninstall);
                                                        ApplyAction();
                                                        // Shutdown is requested right after the Plan and
                                                        // Apply calls. This class handles no plan- or
                                                        // apply-complete event, so Dispatcher.Run in
                                                        // BootstrapperApplication.Run returns and
                                                        // Engine.Quit follows.
                                                        Bootstrapper.Dispatcher.InvokeShutdown();
                                                }
                                        }
                                        else
                                        {
                                                //Look for DSClientSDK if installed
                                                if (File.Exists(@"C:\Program Files (x86)\Dranetia\VideoSDK\Merge Module\ZenvitoClientSDK.msm"))
                                                {
                                                        // Unlike the upgrade path, both outcomes are
                                                        // written, so the engine variable matches whether
                                                        // the file exists at this moment; each log line
                                                        // shows the bool followed by the raw variable, as in
                                                        // False0.
                                                        DSClientSDKIsInstalled = true;
                                                        this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, "On normal uninstall: ShouldInstallDSClientSDK =  " + DSClientSDKIsInstalled.ToString() + this.Model.Bootstrapper.Engine.NumericVariables["DSClientSDKIsInstalled"]);
                                                }
                                                else
                                                {
                                                        DSClientSDKIsInstalled = false;
                                                        this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, "On normal uninstall: ShouldInstallDSClientSDK =  " + DSClientSDKIsInstalled.ToString() + this.Model.Bootstrapper.Engine.NumericVariables["DSClientSDKIsInstalled"]);
                                                }
                                                // With Model.Upgrade false, the maintenance welcome
                                                // view becomes the current view and the intro page
                                                // is hidden; nothing is planned in this branch.
                                                if (!this.Model.Upgrade)
                                                {
                                                        this.Model.Bootstrapper.Dispatcher.BeginInvoke(new System.Action(() =>
                                                        {
                                                                IntroView = new InstallerHomeView(InstallerHomeViewModel);
                                                                ShowIntroPage = false;
                                                                CurrentView = new MaintenanceWelcomeView(MaintenanceWelcomeViewModel);
                                                        }));
                                                }
                                                else //Normal uninstall flow
                                                {
                                                        // The mode is set before planning, and Apply is not
                                                        // called in this branch.
                                                        InstallationMode = InstallationMode.Uninstall;
                                                        PlanAction(LaunchAction.Uninstall);
                                                }
                                        }
                                }));
                        }
                }

                /// <summary>
                /// Event Handler for Detect begin event
                /// </summary>
                /// <param name="sender">Sender of this event.</param>
                /// <param name="e">Event arguments.</param>
                private void DetectBegin(object sender, DetectBeginEventArgs e)
                {
                        // Installed is the engine's report of whether this bundle is already
                        // present; DetectComplete uses the resulting state to choose between the
                        // home view and the maintenance or upgrade paths.
                        if (e.Installed)
                        {
                                BurnInstallationState = BurnInstallationState.Present;
                        }
                        else
                        {
                                BurnInstallationState = BurnInstallationState.NotPresent;
                        }
                        // Resets the recorded action at each detection start, so an action
                        // recorded earlier does not carry over.
                        this.Model.PlannedAction = LaunchAction.Unknown;
                }

                /// <summary>
                /// Event Handler for execution error.
                /// </summary>
                /// <param name="sender">Sender of this event.</param>
                /// <param name="e">Event arguments.</param>
                private void ExecuteError(object sender, ErrorEventArgs e)
                {
                        // Locking this instance serializes concurrent error callbacks, and the
                        // Canceled setter runs inside the lock. ErrorHandled is backed by a static
                        // field on Model, so setting it sets it for every Model instance.
                        lock (this)
                        {
                                this.Model.ErrorHandled = true;
                                Canceled = true;
                        }
                }

                /// <summary>
                /// This method is used to create the registry key post installation
                /// </summary>
                public void CreateRegistryKey()
                {
                        try
                        {
                                // CreateSubKey opens the key for writing if it exists and creates
                                // it otherwise; Version is stored as a string value, replacing any
                                // earlier one. Any failure is only logged.
                                var key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\Dranetia\AccessXpertVideoIntegration", true);
                                key.SetValue("Version", "3.3.0.0");
                                key.Close();
                        }
                        catch (Exception ex)
                        {
                                this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, "Creating LanmerelVMS Registry key.");
                                this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, ex.Message);
                        }
                }

                /// <summary>
                /// This method is used for deleting the registry key.
                /// </summary>
                public void DeleteRegistryKey()
                {
                        try
                        {
                                var key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Dranetia\AccessXpertVideoIntegration", true);
                                // When the key is absent, OpenSubKey returns null and
                                // DeleteSubKeyTree throws ArgumentException, so control goes to
                                // the catch and a debug log before key.Close is reached.
                                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\\Dranetia\\AccessXpertVideoIntegration");
                                key.Close();
                        }
                        catch (Exception ex)
                        {
                                this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, "Deleting LanmerelVMS Registry key.");
                                this.Model.Bootstrapper.Engine.Log(LogLevel.Debug, ex.Message);
                        }
                }

                #endregion private methods

                public void Dispose()
                {
                        Dispose(true);
                }

                protected virtual void Dispose(bool disposing)
                {
                        if (disposing)
                        {
                                // A newly built delegate still removes the one added in
                                // InitializeEvents, because delegate equality compares the target
                                // and the method.
                                this.Bootstrapper.DetectBegin -= new System.EventHandler<DetectBeginEventArgs>(this.DetectBegin);
                                this.Bootstrapper.DetectComplete -= new System.EventHandler<DetectCompleteEventArgs>(this.DetectComplete);
                                this.Bootstrapper.Error -= new EventHandler<ErrorEventArgs>(this.ExecuteError);
                        }
                }
        }
}
