/*
 * Wraps a video management SDK behind the IVmsControl contract so the host application can import
 * cameras, stream live or recorded video, steer PTZ cameras, export clips and take snapshots. The
 * constructor logs in and keeps one system object, guarded by `_vxSystemLock`. SetCameraAsync then
 * records the selected camera and looks up its data source in CurrentDataSource. StartStream
 * builds a single MediaControl that renders into the host's child form, and StopStream and the
 * stream-stopped event tear it down. Playback speed, the UTC record window and the
 * timestamp-driven position are shared by Forward, Rewind, Seek, PlaybackPosition and the snapshot
 * code. Dispose stops any stream and then releases the system, media control and host.
 */
using NLog;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using Feenics.Keep.Windows.Contracts.VideoPlayer;
using Newtonsoft.Json;
using Dranetia.Keep.VideoIntegration.Common;
using Dranetia.Keep.VideoIntegration.Utils;
using SDK = CPPCli;

namespace Dranetia.Keep.VideoIntegration.VideoXpert
{
    /// <summary>
    /// Used as an interface to VideoXpert
    /// </summary>
    public class VideoXpertControl : IVmsControl, IDisposable
    {
        #region Private Members
        /// <summary>
        /// Normal playback speed. Playback resets `_playSpeed` to this value every time a new
        /// recorded range is started.
        /// </summary>
        private const float _videoPlaySpeed = 1.0F;
        /// <summary>
        /// This is the PTZ speed
        /// </summary>
        private const int _ptzSpeed = 100;
        /// <summary>
        /// Axis speed passed for the axis that must stay still in PanTilt, so Left moves pan only
        /// and Up moves tilt only.
        /// </summary>
        private const int _defaultPtzSpeed = 0;

        /// <summary>
        /// Step that Forward adds and Rewind subtracts. Starting from 1.0, Forward gives 3 and then
        /// 5, while Rewind gives -1 and then -3.
        /// </summary>
        private const int _playSpeedFactor = 2;
        /// <summary>
        /// Kept after a successful login so SendRequest can build its credential headers and
        /// MonitorExport can pass them to the export form.
        /// </summary>
        private string _userName = String.Empty;
        private string _password = String.Empty;
        /// <summary>
        /// Export created by StartExport, stored by InitVx and read by MonitorExport. It is
        /// replaced on each successful export.
        /// </summary>
        private SDK.Export _export;
        /// <summary>
        /// Current speed shared by Play, Forward, Rewind, Seek and StartStream, so a speed set by
        /// Forward or Rewind stays in effect until Playback resets it.
        /// </summary>
        private float _playSpeed = _videoPlaySpeed;
        /// <summary>
        /// Logged-in system. It is null after a failed login or after the grace license expires,
        /// and most methods test for null inside `_vxSystemLock` before using it.
        /// </summary>
        private SDK.VXSystem _vxSystem = null;
        /// <summary>
        /// Single media control for this instance. StartStream creates it lazily, and StopStream, a
        /// failed play or seek, or a Stopped stream event set it back to null.
        /// </summary>
        private SDK.MediaControl _mediaControl = null;
        /// <summary>
        /// Host whose Child form receives the rendered video. The Child is replaced by
        /// SetVideoWindow and by the connection-lost handling.
        /// </summary>
        private WindowsFormsHost _videoPlayerHost = null;
        /// <summary>
        /// Export status fields. ClearExportFlags resets them at the start of ExportClip, and
        /// StartExport sets them when the server does not create an export.
        /// </summary>
        private bool _exportSuccessful = false;
        private int _exportProgress = 0;
        private string _exportMessage = String.Empty;
        private bool _exportCompleted = false;
        /// <summary>
        /// Tag placed between the data source name and the friendly server name in each imported
        /// camera's CommonName.
        /// </summary>
        private readonly string _serverName = "_VX_";
        private string _friendlyName = String.Empty;

        /// <summary>
        /// Camera passed to SetCameraAsync. Its JSON metadata Index chooses which entry of
        /// CurrentDataSource.DataInterfaces decides the stream protocol.
        /// </summary>
        private Camera _selectedCamera = new Camera();

        /// <summary>
        /// Instance field, so it serializes access to `_vxSystem` only among calls on this one
        /// object.
        /// </summary>
        private Object _vxSystemLock = new Object();

        #endregion

        #region Public Properties
        /// <summary>
        /// Data source of the selected camera, set by SetCameraAsync. StartStream, ExportClip and
        /// the clip searches dereference it without a null check.
        /// </summary>
        public SDK.DataSource CurrentDataSource { get; set; }
        /// <summary>
        /// RecordStartTime and RecordEndTime are stored in UTC by Playback. ExportClip,
        /// SaveSnapshot, Seek and PlaybackPosition compare against them.
        /// </summary>
        public DateTime RecordStartTime { get; set; }
        public DateTime RecordEndTime { get; set; }
        /// <summary>
        /// Local time of the last frame timestamp, rounded down to whole seconds by
        /// ControlTimestampEvent. Its default value means no timestamp has arrived yet.
        /// </summary>
        public DateTime CurrentPlaybackPosition { get; set; }
        public static string SdkKey
        {
            get { return "YOUR_SDK_KEY"; }
        }

        #endregion
        #region Video Integration Implemenation
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="ipAddress"></param>
        /// <param name="userName"></param>
        /// <param name="password"></param>
        /// <param name="port"></param>
        public VideoXpertControl(string ipAddress, string userName, string password, int port, WindowsFormsHost winForm, string serverName = "")
        {
            // The SDK log level is aligned with the application's NLog level before any SDK
            // connection is made.
            SetVxSDKLogLevel(AppLogger.GetLogLevel());
            AppLogger.Trace("Constructor: VideoXpertControl() : ");
            //Using lock in case multiple users available to same server
            lock (_vxSystemLock)
            {
                // The lock keeps another thread from seeing `_vxSystem` between construction and
                // login inside ConnectVideoXpertSystem.
                var result = ConnectVideoXpertSystem(ipAddress, userName, password, port);

                // A login inside the license grace period counts as connected, so the control
                // works until the grace expiry event arrives.
                if (result == SDK.Results.Value.Success || result == SDK.Results.Value.SuccessLicenseInGrace)
                {
                    AppLogger.Info("VideoXpertControl() : VideoXpert system connected. IPAddress: " + ipAddress);
                    // The host and credentials are stored only after a successful login. On
                    // failure the constructor throws, so no half-initialized instance is returned.
                    _videoPlayerHost = winForm;
                    _userName = userName;
                    _password = password;
                    _friendlyName = serverName;
                }
                else
                {
                    if (_vxSystem != null)
                    {
                        _vxSystem.InternalEvent -= OnInternalEvent;
                        _vxSystem.Dispose();
                    }

                    AppLogger.Error("VideoXpertControl() : Error connecting in: IPAddress: " + ipAddress);
                    // Thrown without a message, so callers learn of the failure only from the
                    // exception type. The details are in the log.
                    throw new ArgumentException();
                }
            }
        }

        /// <summary>
        /// To connect VideoXpert system instance.
        /// </summary>
        /// <param name="ipAddress"></param>
        /// <param name="userName"></param>
        /// <param name="password"></param>
        /// <param name="port"></param>
        /// <returns></returns>
        private SDK.Results.Value ConnectVideoXpertSystem(string ipAddress, string userName, string password, int port)
        {
            // Starts as Success and is overwritten only on the failure branches. The grace-license
            // case therefore also returns Success from here, and the constructor accepts both.
            SDK.Results.Value result = SDK.Results.Value.Success;

            // The system object is built for the given address and port. Credentials are checked
            // separately by Login below.
            _vxSystem = new SDK.VXSystem(ipAddress, port, true, "YOUR_SDK_LICENSE_KEY");
            if (this._vxSystem != null)
            {
                // The internal-event handler is attached only after a successful or grace login,
                // so only a live session can be torn down by grace expiry.
                var loginResult = _vxSystem.Login(userName, password);
                if (loginResult == SDK.Results.Value.Success)
                {
                    _vxSystem.InternalEvent += OnInternalEvent;
                }
                else if (loginResult == SDK.Results.Value.SuccessLicenseInGrace)
                {
                    _vxSystem.InternalEvent += OnInternalEvent;
                    // The grace expiry time is converted to local time for both the date and the
                    // time in the warning text.
                    var gracePeriodExpiration = _vxSystem.GraceLicenseExpirationTime;
                    var message = String.Format("This system has not been licensed to run this integration.  The grace period for this license is active but will expire on {0} at {1}.  This integration will cease to function if the system remains unlicensed when the grace period expires.", gracePeriodExpiration.ToLocalTime().ToShortDateString(), gracePeriodExpiration.ToLocalTime().ToShortTimeString());
                    AppLogger.Warn(message);
                }
                else
                {
                    AppLogger.Error("ConnectVideoXpertSystem() : Login returns : " + loginResult);
                    // License-related codes get an extra log line telling the operator to check
                    // the license. Any other failure code gets only the generic error above.
                    switch (loginResult)
                    {
                        case SDK.Results.Value.LicenseNotInstalled:
                        case SDK.Results.Value.NotLicensed:
                        case SDK.Results.Value.LicenseFeatureMissing:
                        case SDK.Results.Value.LicenseExpired:
                        case SDK.Results.Value.LicenseQuantityExceeded:
                        case SDK.Results.Value.LicenseInvalidated:
                        case SDK.Results.Value.LicenseFeatureWrongMasterSystem:
                            AppLogger.Error("License is required or expired.  Code: " + loginResult.ToString() + " Please verify the system contains a valid license for the integration");
                            break;
                    }
                    // Every login failure collapses to ConnectingFailure, and `_vxSystem` is
                    // cleared so later methods take their no-system branches.
                    result = SDK.Results.Value.ConnectingFailure;
                    _vxSystem = null;
                }
            }
            else
            {
                AppLogger.Error("ConnectVideoXpertSystem() : Connection issue.");

                result = SDK.Results.Value.NoSystem;
            }

            return result;
        }

        /// <summary>
        /// Registered to remove our reference to the current vx system if the license becomes invalid.
        /// </summary>
        /// <param name="internalEvent"></param>
        private void OnInternalEvent(SDK.InternalEvent internalEvent)
        {
            // Only the grace-expired event is acted on; every other internal event type is
            // ignored.
            if (internalEvent.Type == SDK.InternalEvent.EventType.GraceLicenseCountExpired)
            {
                System.Diagnostics.Trace.WriteLine("License Grace period has expired.  The Integration is no longer able to communicate with the VideoXpert system.");

                // After the system is disposed and cleared, camera import, export, SetCameraAsync
                // and StartStream all find no system and stop early.
                if (_vxSystem != null)
                {
                    _vxSystem.InternalEvent -= OnInternalEvent;
                    _vxSystem.Dispose();
                    _vxSystem = null;
                }
            }
        }

        /// <summary>
        /// To export the clip
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="expName"></param>
        /// <param name="clip"></param>
        /// <param name="expPassword"></param>
        private void StartExport(string fileName, string expName, SDK.NewExportClip clip, string expPassword = "")
        {
            var newExport = new SDK.NewExport();
            // A null clip returns before any export flag is set, so the flags keep the cleared
            // values from ExportClip.
            if (clip == null)
            {
                AppLogger.Info("StartExport() : Got invalid clip");
                return;
            }

            // Each export holds exactly one clip and uses the SDK's native format. The expName
            // becomes the export's name on the server.
            newExport.Clips.Add(clip);
            newExport.Format = SDK.Export.Formats.NativeSDK;
            newExport.Name = expName;

            SDK.Export export = null;
            // CreateExport runs under the lock so a concurrent grace expiry or Dispose cannot
            // clear `_vxSystem` between the null check and the call.
            lock (_vxSystemLock)
            {
                if (_vxSystem != null)
                {
                    export = _vxSystem.CreateExport(newExport);
                }
            }
           
            // A created export is stored and then monitored in a modal dialog, so this call blocks
            // until that dialog closes.
            if (export != null)
            {
                InitVx(export);
                MonitorExport(fileName);
            }
            else
            {
                // A failed creation is recorded as completed but unsuccessful, with zero progress
                // and a message for the log.
                _exportMessage = "Failed to create export. Server returned error.";
                AppLogger.Error("StartExport() : " + _exportMessage);
                _exportSuccessful = false;
                _exportProgress = 0;
                _exportCompleted = true;
            }
        }

        /// <summary>
        /// To set the export data
        /// </summary>
        /// <param name="export"></param>
        private void InitVx(SDK.Export export)
        {
            AppLogger.Trace("InitVx() : ");
            _export = export;
        }

        /// <summary>
        /// To export the clip
        /// </summary>
        /// <param name="fileName"></param>
        private void MonitorExport(string fileName)
        {
            AppLogger.Trace("MonitorExport() : ");
            // The form is disposed as soon as ShowDialog returns. CreateAndDownloadExport receives
            // the export, the target file, the stored credentials and the system object before the
            // dialog is shown.
            using (var expForm = new ExportProgressForm())
            {
                expForm.CreateAndDownloadExport(_export, 
                    fileName,
                    _userName,
                    _password,
                    _vxSystem,
                    _exportSuccessful, 
                    _exportProgress);
                expForm.ShowDialog();
            }
        }

        /// <summary>
        /// To validate the arguments
        /// </summary>
        /// <param name="startDateTime"></param>
        /// <param name="endDateTime"></param>
        /// <returns></returns>
        private bool FindClipsInBetween(DateTime startDateTime, DateTime endDateTime)
        {
            // Returns true when a single recorded clip fully covers the range. For example, a clip
            // from 10:00 to 11:00 covers 10:15 to 10:30, but a range spread over two back-to-back
            // clips returns false.
            AppLogger.Info(String.Format("FindClipsInBetween() : Required Clip time : Start time = {0} End Time = {1}", startDateTime, endDateTime));
            var requiredClip = CurrentDataSource.Clips.Find(x => x.StartTime <= startDateTime && x.EndTime >= endDateTime);
            return requiredClip != null;
        }

        /// <summary>
        /// To validate the arguments
        /// </summary>
        /// <param name="startDateTime"></param>
        /// <param name="endDateTime"></param>
        /// <returns></returns>
        private bool FindExactRecordedClip(DateTime startDateTime, DateTime endDateTime)
        {
            AppLogger.Info(String.Format("FindExactRecordedClip() : Required Clip time : Start time = {0} End Time = {1}", startDateTime, endDateTime));
            // Requires a clip whose start and end both equal the range exactly. ExportClip tries
            // this before the broader covering test.
            var requiredClip = CurrentDataSource.Clips.Find(x => x.StartTime == startDateTime && x.EndTime == endDateTime);
            return requiredClip != null;
        }

        /// <summary>
        /// To clear the export flags
        /// </summary>
        private void ClearExportFlags()
        {
            // Resets all four export status fields so a new export starts from a not-completed,
            // zero-progress state.
            AppLogger.Trace("ClearExportFlags() : ");
            _exportSuccessful = false;
            _exportProgress = 0;
            _exportMessage = String.Empty;
            _exportCompleted = false;
        }

        /// <summary>
        /// To get the list of cameras configured in the VideoXpert system.
        /// </summary>
        /// <returns></returns>
        private Camera[] GetVideoXpertCameras(bool IsStreamConfig, Server server)
        {
            AppLogger.Trace("GetVideoXpertCameras() : ");
            lock (_vxSystemLock)
            {
                if (_vxSystem != null)
                {
                    // Only data sources that are running and of live type become cameras. Stopped
                    // or non-live sources are left out.
                    var datasources = _vxSystem.GetDataSources()
                        .Where(cam => cam.State == SDK.DataSource.States.Running 
                            && cam.Type == SDK.DataSource.Types.Live)
                        .ToList();

                    // ToList never yields null, so an empty list is the only way to reach the
                    // no-cameras message.
                    if (datasources?.Count > 0)
                    {
                        List<Camera> arrayOfCams = new List<Camera>();
                        foreach (var dataSource in datasources)
                        {
                            var camera = new Camera();
                            CameraMetadata cameraMetadata = new CameraMetadata();

                            camera.Id = dataSource.Id;
                            // For example, a source named Lobby on a server whose friendly name is
                            // Main becomes Lobby_VX_Main. With no friendly name it ends in _VX_.
                            camera.CommonName = dataSource.Name + _serverName + _friendlyName;
                            camera.IsPTZ = dataSource.IsPTZ;
                            // The unique key joins the logged-in user's name and the server's
                            // IPAddress with a pipe. It is serialized into the camera's JSON
                            // metadata.
                            cameraMetadata.UniqueKey = _vxSystem.Currentuser.Name + "|" + server.IPAddress;
                            camera.Metadata = JsonConvert.SerializeObject(cameraMetadata);

                            arrayOfCams.Add(camera);
                        }

                        // Check : IsStreamConfig is true : If yes : First step of camera add
                        if (IsStreamConfig)
                        {
                            using (StreamConfiguration frm = new StreamConfiguration())
                            {
                                var metaData = new CameraMetadata();

                                foreach (var camera in arrayOfCams)
                                {
                                    frm.SelectStream(datasources, camera);
                                }

                                if (frm.ShowDialog() == DialogResult.OK)
                                {
                                    AppLogger.Info("Updated the Stream Configuration");
                                }
                            }
                        }
                        else
                        {
                            // Outside configuration, each camera's metadata Index is forced to 0.
                            // StartStream will then take the protocol of the first data interface.
                            foreach (var camera in arrayOfCams)
                            {
                                var metaData = new CameraMetadata();

                                if (camera.Metadata != null)
                                {
                                    metaData = JsonConvert.DeserializeObject<CameraMetadata>(camera.Metadata);
                                    metaData.Index = 0;
                                    camera.Metadata = JsonConvert.SerializeObject(metaData);
                                }
                            }
                        }

                        // The same Camera objects the dialog worked on are returned, so any
                        // metadata it wrote is included.
                        return arrayOfCams.ToArray();
                    }
                    else
                    {
                        AppLogger.DisplayError("No cameras found in VideoXpert system.");
                    }
                }
                else
                {
                    AppLogger.DisplayError("Failed to connect to VideoXpert System. Please check the credentials.");
                }
            }

            // Null is returned when there is no system or no qualifying camera, after the user has
            // been shown an error in both cases.
            return null;
        }

        /// <summary>
        /// To start the stream from selected index
        /// </summary>
        /// <param name="seekTime"></param>
        private void StartStream(DateTime seekTime = new DateTime())
        {
            // The default DateTime for seekTime means live video; any other value starts recorded
            // playback at that time.
            try
            {
                //Get the current datasource object through datsource ID
                SDK.DataSource dataSource = null;
                lock(_vxSystemLock)
                {
                    if (_vxSystem != null)
                    {
                        // The data source is fetched again by the CurrentDataSource id on every
                        // call, so the media control always gets the system's current object.
                        dataSource = _vxSystem.GetDataSources().Where(cam => cam.Id == CurrentDataSource.Id).FirstOrDefault();
                    }
                }
                

                if (_selectedCamera != null && dataSource != null)
                {
                    var metaData = new CameraMetadata();
                    // The camera's metadata Index picks an entry of
                    // CurrentDataSource.DataInterfaces, and only that entry's protocol is kept. An
                    // index out of range throws and is logged by the catch below.
                    metaData = JsonConvert.DeserializeObject<CameraMetadata>(_selectedCamera.Metadata);
                    var selectedIndex = metaData.Index;

                    var selProtocol = CurrentDataSource.DataInterfaces[selectedIndex].Protocol;
                    AppLogger.Debug("StartStream() : Selected Protocol :  " + selProtocol.ToString());
                    
                    //Select the datainterface based on the protocol type : http or rtspsdp
                    var selInterface = SelectDataInterface(selProtocol, dataSource, true);

                    if (selInterface == null)
                    {
                        AppLogger.Error("StartStream() : No data interface found for selected camera.\n");
                        return;
                    }

                    //Create the media control, start streaming
                    if (_mediaControl == null)
                    {
                        _mediaControl = new SDK.MediaControl(dataSource, selInterface, null, null);
                        SubscribeToTimestamps();
                        _mediaControl.StreamEvent += OnStreamEvent;
                        SetVideoWindow();
                    }
                    else
                    { 
                        // A reused control only switches source when its current source is missing
                        // or differs. Streaming the same camera again keeps the existing source.
                        if (_mediaControl.CurrentDataSource == null || dataSource.Id != _mediaControl.CurrentDataSource.Id)
                        {
                            _mediaControl.Stop();
                            _mediaControl.SetDataSource(dataSource, selInterface, null, null);
                        }
                    }

                    // The default DateTime selects live mode; Playback always passes a real UTC
                    // start time.
                    if (seekTime == new DateTime())
                    {
                        AppLogger.Info("Starting Live stream.");
                        // If Play fails, an active pipeline is shut down through StopStream.
                        // Otherwise the control is disposed directly and the host form is
                        // refreshed to clear stale video.
                        if (_mediaControl.Play(_playSpeed) == false)
                        {
                            AppLogger.Error("StartStream() : Unable to " + (_mediaControl.Mode == SDK.MediaControl.Modes.Recorded ? "resume" : "start") + " stream.\n");
                            if (_mediaControl.IsPipelineActive)
                            {
                                StopStream();
                            }
                            else
                            {
                                _mediaControl?.Dispose();
                                _mediaControl = null;
                                _videoPlayerHost.Child.Refresh();
                            }
                        }
                    }
                    else
                    {
                        AppLogger.Info("Initiating Recorded stream. : " + _mediaControl?.CurrentDataSource?.Name);
                        AppLogger.Debug("SeekTime : " + seekTime.ToLocalTime());
                        //play back functionality
                        if (_mediaControl.Seek(seekTime, _playSpeed) == false)
                        {
                            AppLogger.Error("StartStream() : Unable to start recorded stream.");
                            AppLogger.DisplayError("Video not found for the specified time period.");
                            if (_mediaControl.IsPipelineActive)
                            {
                                StopStream();
                            }
                            else
                            {
                                _mediaControl?.Dispose();
                                _mediaControl = null;
                                _videoPlayerHost.Child.Refresh();
                            }
                        }
                    }
                }
                else
                {
                    AppLogger.Error("StartStream() : Unable to start stream.  Either the selected camera is null or the datasource cannot be located.");
                }
            }
            catch (Exception ex)
            {
                // Any exception, such as a missing CurrentDataSource or a failed interface lookup,
                // is only logged, so callers get no error signal.
                AppLogger.Error("StartStream() :" + ex.Message);
            }
        }

        /// <summary>
        /// Reacts only to Stopped. It drops the media control so the next Live or StartStream
        /// builds a new one, and it swaps in a fresh form showing the connection-lost image.
        /// </summary>
        private void OnStreamEvent(SDK.StreamingEvent streamEvent)
        {
            try
            {
                AppLogger.Debug("OnStreamEvent " + streamEvent.EventType.ToString() );
                if (streamEvent.EventType == SDK.StreamingEvent.EventTypes.Stopped)
                {
                    AppLogger.Info("MG stopeed. Stream will be lost.");
                    _mediaControl.CurrentDataSource.Dispose();
                    _mediaControl = null;
                    //show connection image on UI
                    if (_videoPlayerHost.Child != null)
                    {
                        // Invoke runs the form replacement on the thread that owns the child
                        // control, because the stream event may be raised on an SDK thread.
                        _videoPlayerHost.Child.Invoke(new MethodInvoker(() =>
                        {
                            _videoPlayerHost.Child.Dispose();
                            _videoPlayerHost.Child = new VideoViewForm();

                            AppLogger.Debug("OnStreamEvent: Setting the UI image.");
                            _videoPlayerHost.Child.BackgroundImage = Properties.Resources.ConnectionLost;
                            _videoPlayerHost.Child.BackgroundImageLayout = ImageLayout.Center;
                        }));
                    }

                    _videoPlayerHost.Child.Refresh();
                }
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
            
        }
        /// <summary>
        /// To subscribe to the timestamps
        /// </summary>
        private void SubscribeToTimestamps()
        {
            AppLogger.Trace("SubscribeToTimestamps() : ");
            // Each timestamp event refreshes CurrentPlaybackPosition, which PlaybackPosition and
            // recorded snapshots read.
            _mediaControl.TimestampEvent += ControlTimestampEvent;
        }

        private void ControlTimestampEvent(SDK.MediaEvent timeEvent)
        {
            string time;
            var ticks = timeEvent.Timestamp;
            
            // The UTC timestamp is made local, then formatted with the sortable s pattern and
            // parsed back. This drops fractions of a second, so 10:15:30.750 becomes 10:15:30.
            ticks = ticks.ToLocalTime();
            time = ticks.ToString("s");
            CurrentPlaybackPosition = Convert.ToDateTime(time);
        }

        private void SetVideoWindow()
        {
            AppLogger.Trace("SetVideoWindow() : ");
            // A new form is created for each media control, and its native handle is where the SDK
            // draws the video.
            _videoPlayerHost.Child = new VideoViewForm();
            _mediaControl?.SetVideoWindow(_videoPlayerHost.Child.Handle);
        }

        /// <summary>
        /// To stop the vx stream
        /// </summary>
        private void StopStream()
        {
            // Does nothing without a control. The control is stopped, unsubscribed and disposed
            // only while its pipeline is active; otherwise it is kept and the form is just
            // refreshed.
            AppLogger.Trace("StopStream() : ");
            try
            {
                if (_mediaControl == null)
                {
                    return;
                }

                if (_mediaControl.IsPipelineActive)
                {
                    AppLogger.Trace("Invoking Stop commands : ");
                    _mediaControl?.Stop();
                    // Timestamp and stream events are detached after Stop and before Dispose, so
                    // handlers no longer fire for the discarded control.
                    UnsubscribeToTimestamps();

                    if (_mediaControl != null)
                    {
                        _mediaControl.StreamEvent -= OnStreamEvent;
                        _mediaControl?.Dispose();
                        _mediaControl = null;
                    }
                }

                //to clear the last frame in case it was not stopped properly by vx sdk.
                _videoPlayerHost?.Child.Refresh();
            }
            catch (Exception ex)
            {
                // Errors during teardown are logged as fatal and swallowed, so Dispose and Seek
                // continue after a failed stop.
                AppLogger.Fatal("StopStream() : " + ex.Message);
            }
        }

        private void UnsubscribeToTimestamps()
        {
            AppLogger.Trace("UnsubscribeToTimestamps() : ");
            if (_mediaControl != null)
            {
                // The same handler instance is removed here as was added in SubscribeToTimestamps.
                _mediaControl.TimestampEvent -= ControlTimestampEvent;
            }
        }

        /// <summary>
        /// Selects a data interface from the given data source, based on the selected protocol. If the selected
        /// protocol is RTSP/SDP, the data source is returned. If the HTTP is selected, the first available HTTP
        /// interface is returned.
        /// </summary>
        /// <param name="selProtocol">Protocol to be used (returned interface is based on this input).</param>
        /// <param name="dataSource">Data source selected by the user.</param>
        /// <param name="autoSelect">If false and if there are multiple HTTP streams available, then it will
        /// prompt the user to select an appropriate stream.</param>
        /// <returns>Returns the data interface matching the selected protocol or first available HTTP interface
        /// if the protocol selected is HTTP. </returns>
        private SDK.DataInterface SelectDataInterface(SDK.DataInterface.StreamProtocols selProtocol,SDK.DataSource dataSource, bool autoSelect)
        {
            // For HTTP with no HTTP interface the result is null, which StartStream treats as no
            // stream. With more than one HTTP interface and autoSelect false, the user is asked to
            // pick one, and cancelling also gives null.
            AppLogger.Trace("SelectDataInterface() : ");
            if (selProtocol == SDK.DataInterface.StreamProtocols.Http)
            {
                var httpStreams = dataSource.DataInterfaces.Where(iface => iface.Protocol == SDK.DataInterface.StreamProtocols.Http).ToList();
                if (httpStreams.Count == 0)
                {
                    return null;
                }
                if (autoSelect)
                {
                    return httpStreams[0];
                }

                if (httpStreams.Count > 1)
                {
                    using (var selForm = new StreamSelection(httpStreams))
                    {
                        selForm.ShowDialog();
                        if (selForm.SelectedInterface == null)
                        {
                            return null;
                        }
                        return selForm.SelectedInterface;
                    }
                }

                return httpStreams[0];
            }
            else
            {
                // RtspSdp 
                return dataSource.DataInterfaces.First(iface => iface.Protocol == SDK.DataInterface.StreamProtocols.RtspSdp);
            }
        }

        /// <summary>
        /// To take the snapshot
        /// </summary>
        /// <param name="dataSource"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        private async Task<byte[]> SaveSnapshot(SDK.DataSource dataSource, SDK.MediaControl.Modes mode)
        {
            byte[] bytes = null;

            // In live mode the data source's snapshot URI is fetched with the credential headers,
            // and any status other than 200 OK returns null.
            if (mode == SDK.MediaControl.Modes.Live)
            {
                //Take live snapshot
                Uri uri = new Uri(dataSource.SnapshotUri);
                HttpResponseMessage response = await SendRequest(uri);

                if (response.StatusCode != HttpStatusCode.OK)
                {
                    AppLogger.Error(String.Format("SaveSnapshot() : Unable to take snapshot, server returned {0}.", response.StatusCode));
                    return null;
                }
                bytes = await response.Content.ReadAsByteArrayAsync();
            }
            else if (mode == SDK.MediaControl.Modes.Recorded)
            {
                // In recorded mode a snapshot is requested from the clip that contains
                // RecordStartTime, at the current playback position.
                List<ImageByteArray> listBytes = new List<ImageByteArray>();
                List<SDK.Clip> clips = dataSource.Clips;
                SDK.Clip currentClip = null;

                //Find the current clip
                foreach (var clip in clips)
                {
                    // The comparison is strict on both ends, so a start time exactly on a clip
                    // boundary matches no clip. When clips overlap, the last match in the list
                    // wins.
                    DateTime time = RecordStartTime;
                    if (time > clip.StartTime && time < clip.EndTime)
                    {
                        currentClip = clip;
                    }
                }

                if (currentClip == null)
                {
                    AppLogger.Error("SaveSnapshot() : Unable to find clip.");
                    return null;
                }

                AppLogger.Info("CurrentPlaybackPosition" + CurrentPlaybackPosition);
                AppLogger.Info("RecordStartTime" + RecordStartTime);
                // A default position means no timestamp event has arrived yet, so there is no
                // frame time to ask the server for.
                if (CurrentPlaybackPosition == new DateTime())
                {
                    AppLogger.Error("SaveSnapshot() : Invalid time.");
                    return null;
                }

                // The filter asks for frames in the one-second window starting at the current
                // playback position, with an Offset of 1.
                var filter = new SDK.SnapshotFilter
                {
                    StartTime = CurrentPlaybackPosition,
                    EndTime = CurrentPlaybackPosition.AddSeconds(1),
                    Offset = 1
                };

                Uri uri = new Uri(currentClip.GetSnapshotEndpoint(filter));
                HttpResponseMessage response = await SendRequest(uri);
                if (response.StatusCode != HttpStatusCode.OK)
                {
                    AppLogger.Error(String.Format("SaveSnapshot() : Unable to take snapshot, server returned {0}.", response.StatusCode));
                    return null;
                }

                // The recorded endpoint answers with multipart content. Every part with data is
                // wrapped together with its headers, and `bytes` ends up holding the last part
                // read.
                var multipartContent = await response.Content.ReadAsMultipartAsync();

                foreach (var content in multipartContent.Contents)
                {
                    bytes = await content.ReadAsByteArrayAsync();
                    if (bytes == null)
                    {
                        continue;
                    }
                    else
                    {
                        ImageByteArray imgByteArray = new ImageByteArray(bytes, content.Headers);
                        listBytes.Add(imgByteArray);
                    }
                }

                for (int i = 0; i < listBytes.Count; i++)
                {
                    bytes[i] = listBytes[i].Bytes[i];
                }
            }

            // Modes other than Live and Recorded leave `bytes` null.
            return bytes;
        }

        /// <summary>
        /// To encode the given string
        /// </summary>
        /// <param name="toEncode"></param>
        /// <returns></returns>
        private string EncodeToBase64(string toEncode)
        {
            AppLogger.Trace("EncodeToBase64() : ");
            // ASCII encoding turns each non-ASCII character into a question mark before Base64.
            // For example, admin becomes YWRtaW4=.
            byte[] toEncodeAsBytes = System.Text.ASCIIEncoding.ASCII.GetBytes(toEncode);
            string returnValue = System.Convert.ToBase64String(toEncodeAsBytes);
            return returnValue;
        }

        /// <summary>
        /// To set the log level of the SDK
        /// </summary>
        /// <param name="logLevel"></param>
        private void SetVxSDKLogLevel(LogLevel logLevel)
        {
            // Each NLog level maps to the SDK level of the same name. Any level not matched keeps
            // the Info default.
            SDK.LogLevel.Value sdkLogLevel = SDK.LogLevel.Value.Info;

            if (logLevel == LogLevel.Debug)
            {
                sdkLogLevel = SDK.LogLevel.Value.Debug;
            }
            else if (logLevel == LogLevel.Error)
            {
                sdkLogLevel = SDK.LogLevel.Value.Error;
            }
            else if (logLevel == LogLevel.Fatal)
            {
                sdkLogLevel = SDK.LogLevel.Value.Fatal;
            }
            else if (logLevel == LogLevel.Info)
            {
                sdkLogLevel = SDK.LogLevel.Value.Info;
            }
            else if (logLevel == LogLevel.Off)
            {
                sdkLogLevel = SDK.LogLevel.Value.Off;
            }
            else if (logLevel == LogLevel.Trace)
            {
                sdkLogLevel = SDK.LogLevel.Value.Trace;
            }
            else if (logLevel == LogLevel.Warn)
            {
                sdkLogLevel = SDK.LogLevel.Value.Warn;
            }

            // The level is set through a static VxGlobal call, not through `_vxSystem`, so it can
            // run before any connection exists.
            SDK.VxGlobal.SetLogLevel(sdkLogLevel);
        }

        #endregion
        #region Public Methods 

        /// <summary>
        /// To Export the clip based on the given args
        /// </summary>
        /// <param name="fileName"></param>
        public void ExportClip(string fileName)
        {
            // The export fields are cleared before validation, so a rejected range leaves them in
            // the cleared state.
            ClearExportFlags();

            // An export goes ahead only if one clip matches the UTC range exactly or fully covers
            // it. Otherwise the user sees an info message.
            if ((FindExactRecordedClip(RecordStartTime, RecordEndTime) || FindClipsInBetween(RecordStartTime, RecordEndTime)) == false)
            {
                AppLogger.Info("ExportClip() : No recorded video found for selected time range.");
                AppLogger.DisplayError("No recorded video found for selected time range.", "Info", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
                return;
            }
            
            // The clip reuses the UTC record window and the id of the selected data source.
            SDK.NewExportClip expClip = new SDK.NewExportClip
            {
                StartTime = RecordStartTime,
                EndTime = RecordEndTime,
                DataSourceId = CurrentDataSource.Id
            };

            // The export name is the data source name with RecordStartTime's default string
            // appended, and the export password is left empty.
            StartExport(fileName, (CurrentDataSource.Name + RecordStartTime), expClip, "");
        }

        /// <summary>
        /// To forward and update the play speed
        /// </summary>
        /// <returns></returns>
        public double Forward()
        {
            // Returns 0 when nothing is streaming. Otherwise it pauses, raises the speed by 2 and
            // resumes, returning the new speed (for example 1.0 becomes 3.0).
            if (_mediaControl == null)
            {
                return 0;
            }

            _mediaControl.Pause();
            _playSpeed = (_playSpeed + _playSpeedFactor);

            if (_playSpeed == 0)
            {
                AppLogger.Info("Forward() : Stream Speed decreased to 0. Stream will be paused");
            }

            _mediaControl.Play(_playSpeed);
            return Convert.ToDouble(_playSpeed);
        }

        /// <summary>
        /// To get the list of cameras in given server
        /// </summary>
        public Task<Camera[]> ImportCamerasAsync(bool needStreamConfiguration, Server server)
        {
            AppLogger.Trace("VX:ImportCamerasAsync() : ");
            // Camera discovery, including the optional stream configuration dialog, runs on a
            // thread-pool thread, and the returned task may yield null.
            return Task.Run(() => GetVideoXpertCameras(needStreamConfiguration, server));
        }

        /// <summary>
        /// To start the live stream
        /// </summary>
        public void Live()
        {
            AppLogger.Trace("VX:Live() : ");
            // Without a control, a new live stream is started for the selected camera. An existing
            // control jumps to live on its current source without re-reading the selection.
            if (_mediaControl == null)
            {
                StartStream();
            }
            else
            {
                _mediaControl.GoToLive();
                return;
            }
        }

        /// <summary>
        /// To perform pan tilt actions on the stream
        /// </summary>
        /// <param name="type"></param>
        public void PanTilt(PanTiltType type)
        {
            AppLogger.Trace("VX:PanTilt() : ");
            // PTZ commands need an active control, a PTZ-capable CurrentDataSource and a PTZ
            // controller on the streaming source. Otherwise the call does nothing.
            if (_mediaControl != null && CurrentDataSource.IsPTZ && _mediaControl.CurrentDataSource.PTZController != null)
            {
                // Pan is the first argument, negative for left; tilt is the second, positive for
                // up. Zoom is left Unknown, and PanTiltType values not listed do nothing.
                switch (type)
                {
                    case PanTiltType.LeftUp:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(-_ptzSpeed, _ptzSpeed, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                    case PanTiltType.Left:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(-_ptzSpeed, _defaultPtzSpeed, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                    case PanTiltType.LeftDown:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(-_ptzSpeed, -_ptzSpeed, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                    case PanTiltType.RightUp:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(_ptzSpeed, _ptzSpeed, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                    case PanTiltType.Right:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(_ptzSpeed, _defaultPtzSpeed, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                    case PanTiltType.RightDown:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(_ptzSpeed, -_ptzSpeed, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                    case PanTiltType.Down:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(_defaultPtzSpeed, -_ptzSpeed, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                    case PanTiltType.Up:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(_defaultPtzSpeed, _ptzSpeed, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                    case PanTiltType.Stop:
                        // Stop ends any continuous pan and tilt started by the cases above.
                        _mediaControl.CurrentDataSource.PTZController.Stop();
                        break;
                }
            }
        }

        /// <summary>
        /// To pause the live or playback stream
        /// </summary>
        public void Pause()
        {
            AppLogger.Trace("VX: Pause() : ");
            if (_mediaControl == null)
            {
                return;
            }
            // Pausing keeps the control and `_playSpeed` intact, so Play resumes at the same
            // speed.
            _mediaControl.Pause();
        }

        /// <summary>
        /// To resume the stream
        /// </summary>
        public void Play()
        {
            AppLogger.Trace("VX:Play()");
            if (_mediaControl == null)
            {
                AppLogger.Debug("Play() : Invalid stream.");
                return;
            }
            // Resumes at `_playSpeed`, so a speed set earlier by Forward or Rewind is kept.
            var result = _mediaControl.Play(_playSpeed);
            AppLogger.Debug("Play() : returns " + result);
        }

        /// <summary>
        /// To Do Playback based on the given time
        /// </summary>
        /// <param name="start"></param>
        /// <param name="end"></param>
        public void Playback(DateTime start, DateTime end)
        {
            AppLogger.Trace("VX: Playback() : ");
            // A range that is empty, reversed or ending after the local current time is rejected,
            // and any running stream is stopped.
            if (start >= end || end > DateTime.Now)
            {
                AppLogger.DisplayError("Select a valid datetime range.");
                StopStream();
                return;
            }
            //reset on launch.
            _playSpeed = _videoPlaySpeed;

            // The window is kept in UTC. StartStream seeks to the UTC start, and the export and
            // Seek code compare in UTC.
            RecordStartTime = start.ToUniversalTime();
            RecordEndTime = end.ToUniversalTime();
            StartStream(RecordStartTime);
        }

        /// <summary>
        /// To get the current playback position of the stream
        /// </summary>
        /// <returns></returns>
        public DateTime PlaybackPosition()
        {
            // Once the local position reaches or passes the local end, playback is sent back to
            // the start. For a 10:00 to 10:05 window, 10:05:00 seeks to 10:00; the returned value
            // is still the position read before the seek.
            if (DateTime.Compare(this.CurrentPlaybackPosition, RecordEndTime.ToLocalTime()) < 0 == false)
            {
                _mediaControl?.Seek(RecordStartTime, _playSpeed);
            }
            return this.CurrentPlaybackPosition;
        }

        /// <summary>
        /// To Rewind the stream
        /// </summary>
        /// <returns></returns>
        public double Rewind()
        {
            // Returns 0 without a control. Otherwise the speed drops by 2, so 1.0 becomes -1.0,
            // which the log treats as reverse play, and the new speed is returned.
            if (_mediaControl == null)
            {
                return 0;
            }

            _mediaControl.Pause();
            _playSpeed = (_playSpeed - _playSpeedFactor);

            if (_playSpeed == 0)
            {
                AppLogger.Info("Rewind() : Stream Speed decreased to 0. Stream will be paused");
            }
            else if (_playSpeed < 0)
            {
                AppLogger.Info("Rewind() : Stream Speed decreased to " + _playSpeed +  ". Stream will be played in reverse mode");
            }

            _mediaControl.Play(_playSpeed);
            return Convert.ToDouble(_playSpeed);
        }

        /// <summary>
        /// To do Seek the playback stream for the given time
        /// </summary>
        /// <param name="seekTime"></param>
        public void Seek(DateTime seekTime)
        {
            AppLogger.Trace("VX : Seek()");
            // The requested time is converted to UTC before it is compared with RecordEndTime and
            // passed to Seek.
            var localTime = seekTime.ToUniversalTime();
            if (this.RecordEndTime == localTime)
            {
                // Seeking exactly to the end of the window stops the stream instead of seeking.
                AppLogger.Error("Seeked time is same as end time. Stopping the stream.");
                StopStream();
                return;
            }

            if (_mediaControl != null)
            {
                // The stream is stopped, seeked at the current speed and then paused on success,
                // so it waits at the new time until Play is called.
                _mediaControl?.Stop();
                if (_mediaControl.Seek(localTime, _playSpeed))
                {
                    AppLogger.Debug("Seek is success to time : " + localTime.ToLocalTime());
                    _mediaControl?.Pause();
                }
                else
                {
                    AppLogger.Error("Seek Failed to time : " + localTime.ToLocalTime());
                }
            }
            else
            {
                AppLogger.Error("Playback functions not available. The stream object is invalid.");
            }
        }

        /// <summary>
        /// To select camera
        /// </summary>
        /// <param name="camera"></param>
        public Task SetCameraAsync(Camera camera)
        {
            AppLogger.Trace("VX:SetCameraAsync() : ");
            // The selection is stored before the system check, so it changes even when no system
            // is available.
            _selectedCamera = camera;

            lock (_vxSystemLock)
            {
                if (_vxSystem == null)
                {
                    AppLogger.Error("VideoXpert System not assigned to this camera.");
                    // Returns null instead of a task when there is no system.
                    return null;
                }

                // CurrentDataSource becomes null when no data source has the camera's id.
                CurrentDataSource = _vxSystem.GetDataSources()?.Where(cam => cam.Id == camera.Id).FirstOrDefault();
                
                return Task.FromResult(camera);
            }
        }

        /// <summary>
        /// To take the snapshot
        /// </summary>
        /// <returns></returns>
        public byte[] TakeSnapshot()
        {
            AppLogger.Info("TakeSnapshot() : ");
            // Returns null when nothing is streaming, because the snapshot mode and source come
            // from the active media control.
            if (_mediaControl == null)
            {
                return null;
            }

            SDK.DataSource dataSource = _mediaControl.CurrentDataSource;
            // SaveSnapshot runs on the thread pool and the caller blocks on Result. ToArray hands
            // back a copy of the bytes, and a null result passes through as null.
            return Task.Run(() => SaveSnapshot(dataSource, _mediaControl.Mode)).Result?.ToArray();
        }

        /// <summary>
        /// To send a request to the server
        /// </summary>
        /// <param name="uri"></param>
        /// <returns></returns>
        public async Task<HttpResponseMessage> SendRequest(Uri uri)
        {
            // Each call builds a new HttpClient and sends a GET with the stored user name and
            // password as Base64 custom headers. The response is returned unchecked, and callers
            // test its status code.
            AppLogger.Info("SendRequest() : ");
            // Build up HTTP client and send request
            HttpClient client = new HttpClient();
            HttpRequestMessage request = new HttpRequestMessage(HttpMethod.Get, uri);

            // Set up HTTP request with credentials
            request.Headers.Add("X-Serenity-User", EncodeToBase64(_userName));
            request.Headers.Add("X-Serenity-Password", EncodeToBase64(_password));

            HttpResponseMessage response = await client.SendAsync(request);
            return response;
        }

        /// <summary>
        /// To get and set current zoom type
        /// </summary>
        /// <param name="zoom"></param>
        public void Zoom(ZoomType zoom)
        {
            AppLogger.Info("Zoom() : ");
            // Zoom uses the same PTZ guard as PanTilt and always sends zero pan and tilt speeds.
            if (_mediaControl != null && CurrentDataSource.IsPTZ && _mediaControl.CurrentDataSource.PTZController != null)
            {
                AppLogger.Info("Valid PTZ controller. Zoom type : " + zoom);
                switch (zoom)
                {
                    case ZoomType.ZoomIn:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(0, 0, SDK.PtzController.ZoomDirections.ZoomIn);
                        break;
                    case ZoomType.ZoomOut:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(0, 0, SDK.PtzController.ZoomDirections.ZoomOut);
                        break;
                    case ZoomType.ZoomStop:
                        // ZoomStop maps to the None direction, and any other ZoomType value sends
                        // Unknown.
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(0, 0, SDK.PtzController.ZoomDirections.None);
                        break;
                    default:
                        _mediaControl.CurrentDataSource.PTZController.ContinuousMove(0, 0, SDK.PtzController.ZoomDirections.Unknown);
                        break;
                }
            }
        }

        /// <summary>
        /// To stop and clear the stream
        /// </summary>
        public void Dispose()
        {
            //Stop the stream, if there is any enabled, and dispose out the resources related to it.
            StopStream();

            //Dispose of the instances with global variables
            Dispose(true);
            // Standard dispose pattern: no finalizer needs to run once resources are released
            // here.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// To dispose the inctances used in this class
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {
            // The media control and the host are released only inside the branch where the system
            // is still set, under the same lock as the other system users.
            if (disposing)
            {
                lock(_vxSystemLock)
                {
                    if(_vxSystem != null)
                    {
                        _vxSystem.InternalEvent -= OnInternalEvent;
                        _vxSystem?.Dispose();
                        _mediaControl?.Dispose();
                        _videoPlayerHost?.Dispose();
                    }
                }
            }
        }
        #endregion
    }
}
