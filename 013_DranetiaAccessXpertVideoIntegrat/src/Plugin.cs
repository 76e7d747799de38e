/*
 * Routes each video player command from the host to one active backend control, built as a
 * VideoXpertControl or a DigitalSentryControl depending on the server picked in a login dialog.
 * Server logins come from that VmsLogin dialog or from a JSON credential string given by the host.
 * They are kept in one list matched by UniqueKey, and the whole list goes back to the host through
 * SaveUserCredentials after each successful login. ShowVideoPlayer should run before cameras are
 * imported or set, because each new control is handed the stored host. Player calls log and
 * swallow exceptions, and return a neutral value when no control exists.
 */
using Feenics.Keep.Windows.Contracts.VideoPlayer;
using Dranetia.Keep.VideoIntegration.Common;
using Dranetia.Keep.VideoIntegration.DigitalSentry;
using Dranetia.Keep.VideoIntegration.Utils;
using Dranetia.Keep.VideoIntegration.VideoXpert;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using System.Windows.Threading;

namespace Dranetia.AccessXpertVideoIntegration.Common
{
    /// <summary>
    /// MEF discovers this class through the export as an IVideoPlayerPlugin, so the host builds it
    /// with the public parameterless constructor and calls it through that interface.
    /// </summary>
    [Export(typeof(IVideoPlayerPlugin))]
    public class Plugin : IVideoPlayerPlugin, IDisposable
    {      
        #region Constructor
        public Plugin()
        {
            AppLogger.Trace("Constructor: DranetiaPlugin() : ");

            // The three handlers are attached to process-wide events and are not detached anywhere
            // in this class, so they keep logging for the rest of the process. The WPF line needs
            // System.Windows.Application.Current to exist; without a running WPF application the
            // constructor throws a NullReferenceException.
            AppDomain.CurrentDomain.UnhandledException += CurrentDomainUnhandledException;
            System.Windows.Application.Current.DispatcherUnhandledException += CurrentDispatcherUnhandledException;
            System.Windows.Forms.Application.ThreadException += Application_ThreadException;

            string strDllPath = "C:\\ProgramData\\Feenics\\Plugins\\Dranetia";
            // Puts this folder in front of the process PATH, so native libraries are looked up
            // there first and every earlier entry is still searched.
            Environment.SetEnvironmentVariable("PATH", strDllPath + System.IO.Path.PathSeparator + Environment.GetEnvironmentVariable("PATH"));

        }
        #endregion Constructor

        #region Private Variables
        /// <summary>
        /// Holds every server logged into or loaded by SetUserCredentials. It is null until
        /// ImportCamerasAsync, SetCameraAsync or SetUserCredentials creates it. SetCameraAsync
        /// looks up a camera's server here by UniqueKey so it can reconnect without asking for a
        /// login.
        /// </summary>
        private List<Server> _vmsCollection;
        /// <summary>
        /// The host given to ShowVideoPlayer, passed to each control that CreateNewControl builds.
        /// It stays null if ShowVideoPlayer was not called or was given another type.
        /// </summary>
        private WindowsFormsHost _winForm;
        /// <summary>
        /// The single active backend. Each successful login and each SetCameraAsync call replaces
        /// it, and every player method forwards here or falls back to a neutral result when it is
        /// null.
        /// </summary>
        private IVmsControl _vmsControl;
        #endregion Private Variables

        #region Exception Handling Methods

        /// <summary>
        /// Current Dispatcher UnhandledException.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">Event Args</param>
        private void CurrentDispatcherUnhandledException(object sender, DispatcherUnhandledExceptionEventArgs e)
        {
            // Only an exception raised in this plug-in's code (a Dranetia namespace on its stack)
            // is marked handled, which keeps the WPF host running; any other UI-thread exception
            // in the host is only logged here and left to the host.
            e.Handled = Array.Exists(new System.Diagnostics.StackTrace(e.Exception.InnerException ?? e.Exception).GetFrames() ?? new System.Diagnostics.StackFrame[0], frame => frame.GetMethod()?.DeclaringType?.Namespace?.StartsWith("Dranetia.") == true);
            AppLogger.Info("AccessXpertVideoIntegrationUnhandledException caught :" + e.Exception.Message);
            // Uses the inner exception's stack when there is one, so a wrapped exception's own
            // stack is logged instead of the wrapper's.
            string strCallStackDetails = e.Exception.StackTrace;
            if (e.Exception.InnerException != null)
            {
                strCallStackDetails = e.Exception.InnerException.StackTrace;
            }
            AppLogger.Info("AccessXpertVideoIntegrationUnhandledException StackTrace :" + strCallStackDetails);
        }

        /// <summary>
        /// Current Domain UnhandledException.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">Event Args</param>
        void CurrentDomainUnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            // Only logs the outer exception's message and stack, not those of any inner exception.
            // This event cannot keep the process alive when the exception is fatal.
            Exception excetion = (Exception)e.ExceptionObject;

            AppLogger.Info("AccessXpertVideoIntegrationUnhandledException caught : " + excetion.Message);
            AppLogger.Info("AccessXpertVideoIntegrationUnhandledException StackTrace : " + excetion.StackTrace);
        }

        /// <summary>
        /// Applications Thread Exception.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">Event Args</param>
        private void Application_ThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
        {
            // Logs the message and stack of an exception raised on a Windows Forms UI thread. With
            // this handler attached, Windows Forms routes such exceptions here instead of showing
            // its default error dialog.
            Exception excetion = e.Exception;
            AppLogger.Info("AccessXpertVideoIntegrationThreadException caught : " + excetion.Message);
            AppLogger.Info("AccessXpertVideoIntegrationThreadException StackTrace : " + excetion.StackTrace);
        }
        #endregion Exception Handling Methods

        #region IVideoPlayerPlugin Methods
        /// <summary>
        /// PluginName
        /// </summary>
        public string PluginName
        {
            get
            {
                // Fixed name reported to the host through the plug-in interface.
                return "Dranetia Digital Sentry and VideoXpert";
            }
        }

        /// <summary>
        /// PluginType
        /// </summary>
        public PluginType PluginType
        {
            get
            {
                return PluginType.CLIENT;
            }
        }

        /// <summary>
        /// SaveUserCredentials EventPublisher
        /// </summary>
        public event EventHandler<SaveUserCredentialsEventArgs> SaveUserCredentials;
        #endregion IVideoPlayerPlugin Methods

        #region OnSaveUserCredentials
        /// <summary>
        /// OnSaveUserCredentials
        /// </summary>
        /// <param name="e">User Credentials</param>
        protected void OnSaveUserCredentials(SaveUserCredentialsEventArgs e)
        {
            AppLogger.Trace("OnSaveUserCredentials() : ");
            // Hands the array of saved servers to the subscribers. SaveCredentials is the only
            // caller in this class.
            SaveUserCredentials.Invoke(this, e);
        }
        #endregion OnSaveUserCredentials

        #region VideoPlayerMouseUp

        /// <summary>
        /// VideoPlayerMouseUp EventPublisher
        /// </summary>
        public event EventHandler<VideoPlayerMouseUpEventArgs> VideoPlayerMouseUp;

        /// <summary>
        /// OnVideoPlayerMouseUp
        /// </summary>
        /// <param name="e">Mouse Up Event</param>
        protected void OnVideoPlayerMouseUp(VideoPlayerMouseUpEventArgs e)
        {
            try
            {
                AppLogger.Trace("OnVideoPlayerMouseUp() : ");
                // Unlike the credential event, a failure here, including one thrown by a
                // subscriber, is logged and swallowed, so the caller never sees it.
                VideoPlayerMouseUp.Invoke(this, e);
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion VideoPlayerMouseUp

        #region IVideoPlayerPlugin

        #region Disconnect
        /// <summary>
        /// Disconnect video connection
        /// </summary>
        public void Disconnect()
        {
            try
            {
                AppLogger.Trace("Disconnect() : ");
                // Disposes the current control but keeps the server list, so a later
                // SetCameraAsync can build a fresh control from a stored login without showing the
                // dialog.
                _vmsControl?.Dispose();

            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion Disconnect

        #region ExportClip
        /// <summary>
        /// Export playback clip.
        /// </summary>
        /// <param name="fileName">file name</param>
        public void ExportClip(string fileName)
        {
            try
            {
                AppLogger.Trace("ExportClip() : ");
                // With no control the call does nothing and writes no file.
                _vmsControl?.ExportClip(fileName);
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion ExportClip

        #region Forward
        /// <summary>
        /// Gets the forward speed or change the playback speed to forward speeds
        /// </summary>
        /// <returns> Forward speed.</returns>
        public double Forward()
        {
            try
            {
                AppLogger.Trace("Forward() : ");
                // Returns the speed the control reports. The value 0 is returned for no control or
                // a failed call, so a caller cannot tell those cases from a real speed of 0.
                if (_vmsControl != null)
                {
                    return _vmsControl.Forward();
                }
            }

            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
            return 0;
        }
        #endregion Forward

        #region ImportCamerasAsync
        /// <summary>
        /// Imports a list of camera from the video server or on the base of user Authentication.
        /// </summary>
        /// <returns>Task.Camera[]</returns> Camera List.
        public Task<Camera[]> ImportCamerasAsync()
        {
            try
            {
                AppLogger.Trace("ImportCamerasAsync() : ");
                bool isConfigStream = false;
                Server server = new Server();
                // The dialog fills the new Server in place. The using block disposes the form
                // after the result is read, on every path including the early returns.
                using (VmsLogin loginForm = new VmsLogin(server))
                {
                    if (loginForm.ShowDialog() == DialogResult.OK)
                    {
                        if (_vmsCollection == null)
                        {
                            _vmsCollection = new List<Server>();
                        }
                        // A login without the Digital Sentry flag is treated as VideoXpert, so
                        // VmsType.Unknown never comes out of this choice.
                        VmsType vms = server.IsDigitalSentry ? VmsType.DS : VmsType.VX;
                        // A null result means CreateNewControl could not build a control and has
                        // already logged or shown an error. The caller then gets a null Task
                        // rather than an empty camera list, and nothing is saved.
                        if (CreateNewControl(vms, server.IPAddress, server.Username, server.Password, server.Port.ToString(), server.ServerName) == null)
                        {
                            return null;
                        }

                        // Stream configuration applies to VideoXpert only; the checkbox is ignored
                        // for Digital Sentry servers.
                        if (loginForm.chkConfigureStreams.Checked && vms == VmsType.VX)
                        {
                            isConfigStream = true;
                        }
                        // Saving happens only after a control was built, so a login that could not
                        // connect is neither stored nor reported to the host.
                        UpdateVMSCollection(server);
                        SaveCredentials();
                        // Cancel, a failed connection and an exception all yield a null Task
                        // rather than an empty array, so callers must check for null before
                        // awaiting.
                        return _vmsControl?.ImportCamerasAsync(isConfigStream, server);
                    }
                    else
                    {
                        AppLogger.Info("ImportCamerasAsync() : User cancelled the Login Credentials");
                        return null;
                    }

                }
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
            return null;
        }

        /// <summary>
        /// Update the VMS collection server with new password and latest port.
        /// </summary>
        /// <param name="server"></param>
        private void UpdateVMSCollection(Server server)
        {
            // Servers are matched by UniqueKey only. For an existing entry only Password and Port
            // are refreshed. For example, a stored server on port 80 that is logged into again on
            // port 443 keeps its other fields and its place in the list, and its Port becomes 443.
            var bln = _vmsCollection.Exists(x => x.UniqueKey == server.UniqueKey);


            if (!bln)
            {
                _vmsCollection.Add(server);
            }
            else
            {
                // FindIndex returns the first entry with the key, so if SetUserCredentials loaded
                // duplicates, the later ones are not updated.
                int userIndex = _vmsCollection.FindIndex(x => x.UniqueKey == server.UniqueKey);
                if (userIndex >= 0)
                {
                    if (_vmsCollection[userIndex].Password != server.Password)
                    {
                        AppLogger.Debug("The Password is not same with what we have in records. Replacing with latest password.");
                        _vmsCollection[userIndex].Password = server.Password;
                    }

                    if (_vmsCollection[userIndex].Port != server.Port)
                    {
                        AppLogger.Debug("The port number is not same with what we have in records. Replacing with latest port.");
                        _vmsCollection[userIndex].Port = server.Port;
                    }
                }
            }
        }


        /// <summary>
        /// Save the username and password
        /// </summary>
        private void SaveCredentials()
        {
            AppLogger.Trace("SaveCredentials() : ");
            SaveUserCredentialsEventArgs args = new SaveUserCredentialsEventArgs();
            // The whole list is sent each time, so each event carries every known login, including
            // the one just added or updated.
            args.UserCredentials = _vmsCollection.ToArray();
            OnSaveUserCredentials(args);
        }
        #endregion ImportCamerasAsync

        #region Live
        /// <summary>
        /// Method to play the live video stream.
        /// </summary>
        public void Live()
        {
            try
            {
                AppLogger.Trace("Live() : ");
                if (_vmsControl != null)
                {
                    // With no control this logs an error, where most other player methods do
                    // nothing.
                    _vmsControl.Live();
                }
                else
                {
                    AppLogger.Error("Live() : Server not connected.");
                }
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion Live

        #region PanTilt
        /// <summary>
        /// Function to Pan and Tilt a camera
        /// </summary>
        /// <param name="type">Pan and Tilt a Camera</param>
        public void PanTilt(PanTiltType type)
        {
            try
            {
                AppLogger.Trace("PanTilt() : ");

                // With no control the request is dropped without a log entry.
                _vmsControl?.PanTilt(type);
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion PanTilt

        #region Pause
        /// <summary>
        ///  Pause
        /// </summary>
        public void Pause()
        {
            try
            {
                AppLogger.Trace("Pause() : ");

                // Dropped silently when no control exists, as in Play, Seek and Zoom.
                _vmsControl?.Pause();
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion Pause

        #region Play
        /// <summary>
        /// Play
        /// </summary>
        public void Play()
        {
            try
            {
                AppLogger.Trace("Play() : ");

                _vmsControl?.Play();
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion Play

        #region Playback
        /// <summary>
        /// Play back
        /// </summary>
        /// <param name="start">start timestamp</param>
        /// <param name="end">end timestamp</param>
        public void Playback(DateTime start, DateTime end)
        {
            try
            {
                AppLogger.Trace("Playback() : ");

                // No range check is made here, so an end before the start reaches the control as
                // given.
                _vmsControl?.Playback(start, end);
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion Playback

        #region PlaybackPosition
        /// <summary>
        /// Playback Position
        /// </summary>
        /// <returns>Playback Position</returns>
        public DateTime PlaybackPosition()
        {
            try
            {
                // With no control, or after a failure, the current local time is returned, which
                // may not match any recorded video.
                if (_vmsControl != null)
                {
                    return _vmsControl.PlaybackPosition();
                }
                else
                {
                    return DateTime.Now;
                }
            }

            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
            return DateTime.Now;
        }
        #endregion PlaybackPosition

        #region Rewind
        /// <summary>
        /// Rewind
        /// </summary>
        /// <returns>Rewind status</returns>
        public double Rewind()
        {
            try
            {
                AppLogger.Trace("Rewind() : ");
                // Same fallback as Forward: 0 when there is no control or the call throws.
                if (_vmsControl != null)
                {
                    return _vmsControl.Rewind();
                }
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
            return 0;
        }
        #endregion Rewind

        #region Seek
        /// <summary>
        /// Seek to the time position
        /// </summary>
        /// <param name="seekTime">Seek Time</param>
        public void Seek(DateTime seekTime)
        {
            try
            {
                AppLogger.Trace("Seek() : ");

                _vmsControl?.Seek(seekTime);
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion Seek

        #region SetCameraAsync

        /// <summary>
        /// Connect to a camera asynchronously
        /// </summary>
        /// <param name="camera">Camera to connect with</param>
        public Task SetCameraAsync(Camera camera)
        {
            try
            {
                AppLogger.Trace("SetCameraAsync() : ");

                CameraMetadata serialzableModel = new CameraMetadata();
                // The camera's Metadata JSON carries the UniqueKey of the server it was imported
                // from. Metadata that cannot be read throws and ends in the outer catch.
                serialzableModel = JsonConvert.DeserializeObject<CameraMetadata>(camera.Metadata);
                // A null list, meaning no login or loaded credentials yet, gives null here and
                // leads to the login prompt below.
                var details = _vmsCollection?.Find(unit => unit.UniqueKey == serialzableModel.UniqueKey);
                if (details == null)
                {
                    try
                    {
                        AppLogger.Trace("Import Cameras from SetCameraAsync");
                        details = new Server();
                        // No stored server matches, so the user logs in again. The server entered
                        // here is used for this camera whatever its UniqueKey.
                        using (VmsLogin loginForm = new VmsLogin(details))
                        {
                            if (loginForm.ShowDialog() == DialogResult.OK)
                            {
                                if (_vmsCollection == null)
                                {
                                    _vmsCollection = new List<Server>();
                                }
                                VmsType vms = details.IsDigitalSentry ? VmsType.DS : VmsType.VX;
                                // A login whose connection fails is neither stored nor reported.
                                // Because details stays set, the step below builds a control for
                                // it once more.
                                if (CreateNewControl(vms, details.IPAddress, details.Username, details.Password, details.Port.ToString(), details.ServerName) != null)
                                {
                                    UpdateVMSCollection(details);
                                    SaveCredentials();
                                }
                            }
                            else
                            {
                                AppLogger.Info("SetCameraAsync() : User cancelled the Login Credentials");

                                // Clearing details sends a cancelled login to the error branch
                                // below.
                                details = null;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        AppLogger.ErrorException(ex);
                    }
                }
                if (details != null)
                {
                    VmsType vms1 = details.IsDigitalSentry ? VmsType.DS : VmsType.VX;
                    // A control is built here for the chosen server, whether it came from the list
                    // or the dialog. It replaces the current one, so each camera is shown through
                    // a control for its own server.
                    CreateNewControl(vms1, details.IPAddress, details.Username, details.Password, details.Port.ToString(), details.ServerName);
                    if (_vmsControl != null)
                    {
                        // The backend's task is returned unchanged. If building the control
                        // failed, execution falls through to the empty-camera task at the end.
                        return _vmsControl?.SetCameraAsync(camera);
                    }
                }
                else
                {
                    AppLogger.Error("SetCameraAsync() : Invalid camera.");
                    AppLogger.DisplayError("This camera is not associated with current user. Please connect to the server and try again.");
                }
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
           // Each path that does not return the backend's task ends here, including a cancelled
           // login, an unmatched camera and an exception. It returns a task for an empty Camera
           // instead of null, unlike ImportCamerasAsync.
           return Task.Run(() => new Camera { });
        }


        #endregion SetCameraAsync

        #region SetUserCredentials
        /// <summary>
        /// Sets a list of user credentials which are needed to connect to a existing server
        /// </summary>
        /// <param name="credentials">Credentials list</param>
        public void SetUserCredentials(string credentials)
        {
            try
            {
                AppLogger.Trace("SetUserCredentials() : ");

                // Stored logins are loaded only while no control exists. Once a login has
                // connected, later calls leave the list as it is.
                if (credentials != null && _vmsControl == null)
                {
                    if (_vmsCollection == null)
                    {
                        _vmsCollection = new List<Server>();
                    }
                    JObject jsonData2 = JsonConvert.DeserializeObject<JObject>(credentials);
                    // The credentials string must be a JSON object. Each property value becomes a
                    // Server and the property names are ignored. For example, an object with
                    // properties "a" and "b" adds two servers in that order, with no duplicate
                    // check against entries already in the list. A JSON array or malformed text
                    // throws and is logged, and any servers added before the failure stay in the
                    // list.
                    foreach (KeyValuePair<string, JToken> json in jsonData2)
                    {
                        _vmsCollection.Add(json.Value.ToObject<Server>());
                    }
                }
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion SetUserCredentials

        #region CreateNewControl
        /// <summary>
        /// Create new Control
        /// </summary>
        /// <param name="vms">VMS Type</param>
        /// <param name="ipAddress">IP Address</param>
        /// <param name="userName">User Name</param>
        /// <param name="password">Password</param>
        /// <param name="port">Port</param>
        /// <param name="serverName">Server Name</param>
        /// <returns>Control</returns>
        private IVmsControl CreateNewControl(VmsType vms,string ipAddress, string userName, string password, string port, string serverName = "")
        {
            AppLogger.Trace("CreateNewControl() : ");
            try
            {
                // Stores the new control in _vmsControl and also returns it. The port arrives as
                // the string from Server.Port.ToString() and is turned back into a number here.
                if (vms == VmsType.VX)
                {
                    _vmsControl = new VideoXpertControl(ipAddress, userName, password, Convert.ToInt32(port), _winForm,serverName);
                }
                else if (vms == VmsType.DS)
                {
                    _vmsControl = new DigitalSentryControl(ipAddress, userName, password, Convert.ToInt32(port), _winForm,serverName);
                }
                else
                {
                    AppLogger.Error("CreateNewControl() : Unknown VMS Type");
                    _vmsControl = null;
                }
            }
            catch (ArgumentException)
            {
                // An ArgumentException while building a control is shown to the user as a failed
                // login and clears the control. Any other exception leaves the previous control in
                // place and reaches the caller's catch block.
                AppLogger.DisplayError("Unable to connect using the credentials provided.Please try again!");
                _vmsControl = null;
            }
            return _vmsControl;
        }
        #endregion CreateNewControl

        #region ShowVideoPlayer
        /// <summary>
        /// ShowVideoPlayer
        /// </summary>
        /// <param name="winForm"></param>
        public void ShowVideoPlayer(object winForm)
        {
            try
            {
                AppLogger.Trace("ShowVideoPlayer() : ");

                // The as-cast yields null, not an exception, when the host passes something other
                // than a WindowsFormsHost. Only controls built after this call receive the new
                // host.
                _winForm = winForm as WindowsFormsHost;
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion ShowVideoPlayer

        #region TakeSnapshot
        /// <summary>
        /// Takes a snapshot image of the current viewing position.
        /// </summary>
        /// <returns>Snapshot image bytes</returns>
        public byte[] TakeSnapshot()
        {
            try
            {
                AppLogger.Trace("TakeSnapshot() : ");
                // An empty array, never null, is returned for no control or a failed capture.
                if (_vmsControl != null)
                {
                    return _vmsControl.TakeSnapshot();
                }
                else
                {
                    return new byte[] { };
                }
            }

            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
            return new byte[] { };

        }
        #endregion TakeSnapshot

        #region Zoom
        /// <summary>
        /// Function to Zoom a camera
        /// </summary>
        /// <param name="zoom">Zoom Type</param>
        public void Zoom(ZoomType zoom)
        {
            try
            {
                AppLogger.Trace("Zoom() : ");

                // With no control the zoom request is dropped without a log entry.
                _vmsControl?.Zoom(zoom);
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion Zoom

        #region Dispose

        /// <summary>
        /// Dispose off the resources.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", MessageId = "vmsControl", Justification = "Stop VMS Control")]
        public void Dispose()
        {
            try
            {
                // Disposes only the control; the server list and the host reference are kept.
                _vmsControl?.Dispose();
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
        #endregion Dispose

        #endregion IVideoPlayerPlugin
        public enum VxStreamProtocol
        {
            Unknown,
            MjpegPull,
            RtspRtp,
        }

        /// <summary>
        /// Chosen from Server.IsDigitalSentry at each login. For Unknown, CreateNewControl logs an
        /// error and clears the control.
        /// </summary>
        private enum VmsType
        {
            DS,
            VX,
            Unknown
        }

    }
}
