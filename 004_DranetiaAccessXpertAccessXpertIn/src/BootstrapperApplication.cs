/*
 * Runs the installer's user interface on the thread the engine calls Run on. It guards against a
 * second instance with a named mutex and stops if one registry key exists. It records whether a
 * merge-module file exists in an engine variable, then calls Engine.Detect and pumps a WPF
 * dispatcher until a view-model handler shuts it down. Interactive runs, and any run whose action
 * is not Uninstall, show the main window. A non-full-display uninstall builds the view model in
 * upgrade mode and leaves the work to its detect-complete handler. After the loop stops,
 * Engine.Quit receives Model.FinalResult, and the finally block tries to release the mutex.
 */
using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities;
using System;
using System.IO;
using System.Threading;
using System.Windows.Threading;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI
{
        /// <summary>
        /// Bootstrapper Application
        /// </summary>
        public class BootstrapperApplication : Microsoft.Tools.WindowsInstallerXml.Bootstrapper.BootstrapperApplication, System.IDisposable
        {
                /// <summary>
                /// Captured in Run before Engine.Detect; view-model handlers queue UI work on it
                /// with BeginInvoke and end the message loop with InvokeShutdown.
                /// </summary>
                public Dispatcher Dispatcher { get; private set; }

                /// <summary>
                /// Has no body, so Dispose(true) releases nothing of this class's own.
                /// </summary>
                protected virtual void Dispose(bool managed)
                {
                }

                /// <summary>
                /// Bootstrapper application entry point method.
                /// </summary>
                protected override void Run()
                {
                        try
                        {
                                // Creates the named mutex without taking ownership; MutexCheck
                                // later opens the same name and tries to own it. The using block
                                // closes this handle on every exit from the block, the early
                                // returns included.
                                using (new Mutex(false, "75517BAA-24B8-4E04-AC7B-BD02C616118E"))
                                {
                                        Dispatcher = Dispatcher.CurrentDispatcher;
                                        Model model = new Model(this);
                                        // A full-display uninstall still takes this branch; only a
                                        // non-full display combined with LaunchAction.Uninstall
                                        // reaches the else branch.
                                        if (Command.Display == Display.Full || Command.Action != LaunchAction.Uninstall)
                                        {
                                                var viewModel = new MainWindowViewModel(model, false);
                                                // True only when the zero-timeout wait fails because
                                                // another instance owns the mutex; when the wait
                                                // succeeds, this thread keeps ownership for the rest
                                                // of Run.
                                                if (MutexCheck())//getting mutex if we are not coming from fresh install or upgrade flow.            
                                                {
                                                        MessageBoxModel messageBoxModel = new MessageBoxModel();
                                                        messageBoxModel.ShowCustomMessage("Another instance of this setup is already running and cannot be launched more than once at a time.", "Exit", false, "AccessXpert Video Integration");
                                                        // Engine.Quit does not return from Run, so Run
                                                        // returns here itself.
                                                        Engine.Quit(0);
                                                        return;
                                                }
                                                // A non-null result means the key exists under the
                                                // current user, and setup stops after the message.
                                                // If opening it throws, the outer catch shows the
                                                // exception message instead.
                                                var keepgenericAXkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Dranetia\KeepGenericVideoIntegration", true);
                                                if (keepgenericAXkey != null)
                                                {
                                                        MessageBoxModel messageBoxModel = new MessageBoxModel();
                                                        messageBoxModel.ShowCustomMessage("You must uninstall KeepGenericVideoIntegration to continue with the installation.", "Exit", false, "AccessXpert Video Integration");
                                                        keepgenericAXkey.Close();
                                                        Engine.Quit(0);
                                                        return;
                                                }
                                                var window = new MainWindow(viewModel);
                                                window.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
                                                //Look for DSClientSDK if installed
                                                if (File.Exists(@"C:\Program Files (x86)\Dranetia\VideoSDK\Merge Module\ZenvitoClientSDK.msm"))
                                                {
                                                        // The view-model setter writes 1 to the engine
                                                        // variable before Detect runs; when the file is
                                                        // absent, the variable keeps the 0 that the
                                                        // view-model constructor wrote.
                                                        viewModel.DSClientSDKIsInstalled = true;
                                                }
                                                // Detection results arrive through DetectBegin and
                                                // DetectComplete, which the view model subscribed to
                                                // in its constructor; the work those handlers queue
                                                // on Dispatcher is processed once Dispatcher.Run
                                                // starts.
                                                Engine.Detect();
                                                Engine.Log(LogLevel.Debug, "Creating UI");
                                                window.Show();
                                                // Blocks until a handler calls InvokeShutdown, for
                                                // example the Canceled setter; only then is
                                                // Engine.Quit reached, with FinalResult, which is 0
                                                // unless something assigns it.
                                                Dispatcher.Run();
                                                Engine.Quit(model.FinalResult);
                                        }
                                        else //Upgrade flow
                                        {
                                                // Upgrade mode makes DetectComplete plan and apply
                                                // the uninstall itself; the window is constructed
                                                // but never shown in this branch.
                                                var viewModel = new MainWindowViewModel(model, true);
                                                var window = new MainWindow(viewModel);
                                                window.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
                                                //Look for DSClientSDK if installed
                                                if (File.Exists(@"C:\Program Files (x86)\Dranetia\VideoSDK\Merge Module\ZenvitoClientSDK.msm"))
                                                {
                                                        viewModel.DSClientSDKIsInstalled = true;
                                                }
                                                // The parts are joined without a separator, so with
                                                // the file present this logs the bool followed by
                                                // the raw variable, as in True1.
                                                Engine.Log(LogLevel.Debug, "On upgrade: ShouldInstallDSClientSDK =  " + viewModel.DSClientSDKIsInstalled.ToString() + model.Engine.NumericVariables["DSClientSDKIsInstalled"]);
                                                Engine.Detect();
                                                Engine.Log(LogLevel.Debug, "Previous Version found.Installer is upgrading.");
                                                Dispatcher.Run();
                                                Engine.Quit(model.FinalResult);
                                        }
                                        Dispatcher.InvokeShutdown();
                                }
                        }
                        catch (Exception ex)
                        {
                                // Engine.Quit is not called on this path.
                                System.Windows.MessageBox.Show(ex.Message);
                        }
                        finally
                        {
                                try
                                {
                                        Mutex bootStrappermutex;
                                        // Opens a new handle by name; ReleaseMutex succeeds only
                                        // if this thread owns the mutex, which is the case after
                                        // MutexCheck's wait succeeded, and otherwise it throws and
                                        // the message is logged below.
                                        Mutex.TryOpenExisting("75517BAA-24B8-4E04-AC7B-BD02C616118E", out bootStrappermutex);
                                        if (bootStrappermutex != null)
                                        {
                                                bootStrappermutex.ReleaseMutex();
                                        }
                                }
                                catch (Exception exception)
                                {
                                        Engine.Log(LogLevel.Debug, exception.Message);
                                }
                        }
                }

                /// <summary>
                /// Dispose method
                /// </summary>
                public void Dispose()
                {
                        Dispose(true);
                        GC.SuppressFinalize(this);
                }

                /// <summary>
                /// Returns true if another instance holds the setup mutex.
                /// </summary>
                public bool MutexCheck()
                {
                        try
                        {
                                Mutex m = null;
                                // Leaves m null when no mutex of this name exists, which counts as
                                // no other instance; in Run the mutex is always created first, so
                                // a handle is found.
                                Mutex.TryOpenExisting(@"75517BAA-24B8-4E04-AC7B-BD02C616118E", out m);
                                if (m != null)
                                {
                                        // The zero timeout makes this a non-blocking try. If a
                                        // former owner exited without releasing, WaitOne throws
                                        // AbandonedMutexException, and the catch turns that into
                                        // false.
                                        if (!m.WaitOne(TimeSpan.Zero, true))
                                        {
                                                return true;
                                        }
                                        else
                                        {
                                                return false;
                                        }
                                }
                                else
                                {
                                        return false;
                                }
                        }
                        catch (Exception ex)
                        {
                                Engine.Log(LogLevel.Debug, "Mutex check exception");
                                Engine.Log(LogLevel.Debug, ex.Message);
                                return false;
                        }
                }
        }
}
