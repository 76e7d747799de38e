/*
 * Wraps one connection to a video recorder and drives one video tile: live view, recorded
 * playback, seeking, speed changes, snapshots, clip export, pan/tilt/zoom and camera import. The
 * private constructor pings the address, connects, and keeps the matching recorder, or throws; the
 * public one then adds the hosting control and a friendly name. Stream methods find the recorder
 * camera whose number matches the Id of the camera set by SetCameraAsync;
 * ImportDigitalSentryCameras writes those Ids from the camera numbers. Playback and Seek start
 * asynchronous searches whose completion calls StartPlayback, which renders into the host's child
 * form and makes that search the transport used by Play, Pause, Forward, Rewind and
 * PlaybackPosition. The shared render, transport and search fields are disposed through
 * ResetStreamParams before a new stream and on Dispose.
 */
using Zenvito.Client.Sources;
using Zenvito.Client.Sources.UI;
using Newtonsoft.Json;
using Dranetia.Keep.VideoIntegration.Common;
using Dranetia.Keep.VideoIntegration.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net.NetworkInformation;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using Camera = Feenics.Keep.Windows.Contracts.VideoPlayer.Camera;
using ZoomType = Feenics.Keep.Windows.Contracts.VideoPlayer.ZoomType;
using Application = System.Windows.Forms.Application;
using MessageBox = System.Windows.MessageBox;
using Size = System.Drawing.Size;

namespace Dranetia.Keep.VideoIntegration.DigitalSentry {
    public class DigitalSentryControl : IVmsControl, IDisposable {
        /// <summary>
        /// Inserted between the recorder's camera name and the friendly server name when
        /// ImportDigitalSentryCameras builds each CommonName.
        /// </summary>
        private const string _serverName = "_DS_";
        /// <summary>
        /// Rate that _playSpeed starts at, so the first Play call runs at normal speed.
        /// </summary>
        private const int _videoPlaySpeed = 1;
        private IRecorder _dsRecorder;
        private Search _videoSearch;
        /// <summary>
        /// UTC range of the last Playback request; ExportClip reads these rather than the seek
        /// search, so an export covers the whole requested clip even after Seek.
        /// </summary>
        private DateTime _playbackStartTimeUtc;
        private DateTime _playbackEndTimeUtc;
        private List<Camera> _dsCameraList = new List<Camera>();
        /// <summary>
        /// Holds an empty Camera until SetCameraAsync replaces it, so reading its Id before then
        /// does not throw; its Id is matched against recorder camera numbers.
        /// </summary>
        private Camera _selectedCamera = new Camera();
        private WindowsFormsHost _videoPlayerHost = null;
        /// <summary>
        /// Handle of the stream currently drawn in the host; PanTilt, Zoom and TakeSnapshot act
        /// through it, and StartPlayback unrenders it before drawing a new one.
        /// </summary>
        private IStreamRenderInfo _renderInfo = null;
        private IDVRSystem _dsSystem = null;
        private Zenvito.Client.Sources.UI.PTZUIControl _ptzControl = null;
        /// <summary>
        /// Set to the search that produced the playing clip, so Play, Pause, Forward, Rewind and
        /// PlaybackPosition act on recorded video; while it is null those methods only log or
        /// return defaults.
        /// </summary>
        private ITransport _transportControl = null;
        /// <summary>
        /// Last rate reported by the transport after Forward or Rewind; Play passes it so resuming
        /// keeps the chosen speed.
        /// </summary>
        private double _playSpeed = _videoPlaySpeed;
        private string _friendlyName = string.Empty;
        /// <summary>
        /// Last zoom command received; Zoom needs it because the recorder has separate stop calls
        /// for zooming in and zooming out.
        /// </summary>
        private Feenics.Keep.Windows.Contracts.VideoPlayer.ZoomType _previousZoomType;

        /// <summary>
        /// Initializes a new instance of the <see cref="DigitalSentryControl"/> class.
        /// This constructor creates an instance for video player(full player or small player in video tile)
        /// Please ensure to initialize the digitalSentry control before usage.
        /// </summary>
        /// <param name="ipAddress">IP Address of the Digital Sentry</param>
        /// <param name="userName">User name of the Digital Sentry</param>
        /// <param name="password">Password of the Digital Sentry</param>
        /// <param name="port">Port Number of the Digital Sentry</param>
        /// <param name="videoPlayerHost">video rendering user control. Videoplayer using this instance displays video data on this</param>
        public DigitalSentryControl(string ipAddress, string userName, string password, int port, WindowsFormsHost videoPlayerHost, string serverName = "")
            : this(ipAddress, userName, password, port) {
            // The chained private constructor has already connected, or thrown, by the time this
            // body runs, so the host and name are only stored for a live connection.
            AppLogger.Trace("DS : DigitalSentryControl()");
            this._videoPlayerHost = videoPlayerHost;
            this._friendlyName = serverName;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DigitalSentryControl"/> class.
        /// This constructor creates an instance for fetching camera list of the Digital Server
        /// </summary>
        /// <param name="ipAddress">IP Address of the Digital Sentry</param>
        /// <param name="userName">User name of the Digital Sentry</param>
        /// <param name="password">Password of the Digital Sentry</param>
        /// <param name="port">Port Number of the Digital Sentry</param>
        private DigitalSentryControl(string ipAddress, string userName, string password, int port) {
            // A failed ping skips every connection step and falls through to the ArgumentException
            // at the end, so an unreachable address never creates a system object.
            if (TryPing(ipAddress)) {
                using (var timer = new Zenvito.Client.Sources.Util.ActionTimer("Create and Open")) {
                    _dsSystem = SystemFactory.FindOrCreateSystem<IDVRSystem>(ipAddress, port, userName, password);
                    if (_dsSystem != null) {
                        _dsSystem.Open();
                        if (_dsSystem.ConnectionStatus == ConnectionState.Connected) {
                            // Picks the recorder whose address matches the one just connected to;
                            // a system whose recorders all have other addresses still fails here.
                            _dsRecorder = _dsSystem?.Recorders?.FindByIPAddress(ipAddress);
                            if (_dsRecorder != null) {
                                AppLogger.Info($"DigitalSentryControl() : Connect to {ipAddress} success. Devices found :  {_dsRecorder?.Cameras?.Count}");
                                // This return is the only successful exit; every failure branch
                                // logs and then falls out of the nested blocks to the throw below.
                                return;
                            } else {
                                AppLogger.Error($"DigitalSentryControl() : Connect to {ipAddress} Failed. No recorder found on this address.");
                            }
                        } else {
                            AppLogger.Error($"DigitalSentryControl() : Connect failed. Connection status : {_dsSystem.ConnectionStatus}");
                        }
                    } else {
                        AppLogger.Error("DigitalSentryControl() : Invalid DVR System.");
                    }
                }
            }
            // Thrown without a message; the logged error above is the only record of which step
            // failed.
            throw new ArgumentException();
        }

        /// <summary>
        /// Exports the currently playing video clip to mp4
        /// </summary>
        public void ExportClip(string fileName) {
            AppLogger.Trace("DS : ExportClip()");
            // The using block keeps the search alive until the modal dialog closes, since the
            // dialog is handed this search.
            using (var videoSearch = new Search()) {
                videoSearch.TimeStart = _playbackStartTimeUtc;
                videoSearch.TimeEnd = _playbackEndTimeUtc;
                // Searches the same stored UTC range as the last Playback call, for the selected
                // camera only.
                videoSearch.InputStreams.Add(GetSelectedCamera(_selectedCamera.Id));
                videoSearch.PerformSearch();
                videoSearch.ExportFileVideoFormat = ExportVideoFormat.MP4;
                videoSearch.ExportQuality = 100;
                videoSearch.ExportResolution = new Size(720, 480);
                videoSearch.ExportFileName = fileName;
                // When the search finds nothing, no export runs and no dialog appears; the method
                // returns silently.
                if (videoSearch.OutputStreams.Count > 0) {
                    foreach (var stream in videoSearch.OutputStreams) {
                        var status = videoSearch.Export(stream);
                        AppLogger.Info($"Export() : returns : {status}");
                    }
                    // Lets queued window messages run before the modal dialog takes over the
                    // message loop.
                    Application.DoEvents();
                    var dialog = new ExportDialog {
                        Search = videoSearch
                    };
                    dialog.ShowDialog();
                }
            }
        }

        /// <summary>
        /// Take snapshot of the currently playing video
        /// </summary>
        public byte[] TakeSnapshot() {
            AppLogger.Trace("DS : TakeSnapshot()");
            // The camera lookup only gates the work; the image itself comes from whatever the
            // current render shows.
            var camera = GetSelectedCamera(_selectedCamera.Id);
            if (camera != null) {
                using (var stream = new MemoryStream()) {
                    Bitmap image = null;
                    double time = 0;
                    // With no render or overlay the bitmap stays null, nothing is written, and the
                    // method returns an empty array; null is returned only when the selected
                    // camera is not found.
                    _renderInfo?.VideoOverlay?.GetCurrentImage(false, ref image, ref time);
                    image?.Save(stream, ImageFormat.Png);
                    AppLogger.Info("TakeSnapshot() : Snapshot request processed.");
                    return stream.ToArray();
                }
            } else {
                AppLogger.Error($"TakeSnapshot() : Camera with {_selectedCamera?.Id}not found. Total camera count : {_dsRecorder?.Cameras?.Count}");
            }
            return null;
        }

        /// <summary>
        /// Increases the production speed
        /// </summary>
        public double Forward() {
            AppLogger.Trace("DS : Forward()");
            var status = _transportControl?.PlayFastForward();
            // Stores the new rate so a later Play resumes at it; with no transport the old speed
            // is kept.
            _playSpeed = _transportControl?.Rate ?? _playSpeed;
            if (status == null) {
                AppLogger.Error("Forward() :  : Transport control is not a valid instance");
            } else {
                AppLogger.Info($"Forward() :  returns : {status}");
            }
            // Returns the rate the transport now reports, or 0 when there is no transport.
            return _transportControl?.Rate ?? 0;
        }

        /// <summary>
        /// Pauses the production
        /// </summary>
        public void Pause() {
            AppLogger.Trace("DS : Pause()");
            var status = _transportControl?.Pause();
            if (status == null) {
                AppLogger.Error("Pause() :  : Transport control is not a valid instance");
            } else if (status == TransportReturnCodes.Failure) {
                AppLogger.Info("Pause() : Failed");
            }
        }

        /// <summary>
        /// Start/resumes the play
        /// </summary>
        public void Play() {
            AppLogger.Trace("DS : Play()");
            // Uses the rate last set by Forward or Rewind, starting at 1.
            var status = _transportControl?.Play(_playSpeed);
            if (status == null) {
                AppLogger.Error("Play() :  : Transport control is not a valid instance");
            } else if (status == TransportReturnCodes.Failure) {
                AppLogger.Info("Play() : Failed");
            }
        }

        /// <summary>
        /// Decreses the rewind speed
        /// </summary>
        public double Rewind() {
            AppLogger.Trace("DS : Rewind()");
            var status = _transportControl?.PlayFastReverse();
            // Same bookkeeping as Forward: the reverse rate is remembered for the next Play.
            _playSpeed = _transportControl?.Rate ?? _playSpeed;
            if (status == null) {
                AppLogger.Error("Rewind() :  : Transport control is not a valid instance");
            } else if (status == TransportReturnCodes.Failure) {
                AppLogger.Info("Rewind(): Failed");
            }
            return _transportControl?.Rate ?? 0;
        }

        /// <summary>
        /// Seeks to the specified time.
        /// </summary>
        /// <param name="seekTime">Time to seek</param>
        public void Seek(DateTime seekTime) {
            AppLogger.Trace("DS : Seek()");
            // The seek search runs from the requested time to the end of the current clip, both in
            // UTC; the old search is replaced only after this one completes, in StartPlayback.
            var _seekVideoSearch = new Search() {
                TimeStart = seekTime.ToUniversalTime(),
                TimeEnd = _videoSearch.TimeEnd.ToUniversalTime()
            };
            _seekVideoSearch.InputStreams.Add(GetSelectedCamera(_selectedCamera.Id));
            // The handler is attached before the async search starts so a fast search still
            // starts playback.
            _seekVideoSearch.SearchCompleted += (object sender, AsyncCompletedEventArgs e) => {
                // Seek flag skips the explicit Play call.
                StartPlayback(_seekVideoSearch, true);
            };
            _seekVideoSearch.PerformSearchAsync();
        }

        /// <summary>
        /// Start live streaming
        /// </summary>
        /// <remarks>
        /// Please ensure that the instance of the renderinfo object is disposed before stopping or switching the camera 
        /// </remarks>
        public void Live() {
            AppLogger.Trace(" DS : Live()");
            // A fresh form is placed in the host before any check, so even a failed start leaves
            // the tile blank rather than showing the previous stream.
            _videoPlayerHost.Child = new VideoViewForm();
            if (_dsRecorder == null) {
                AppLogger.Error("Live() : Error : Couldn't find any valid DS server.");
                return;
            }
            // Disposes the PTZ, transport, render and search objects left by an earlier stream
            // before the new render starts.
            ResetStreamParams();
            var camera = GetSelectedCamera(_selectedCamera?.Id);
            if (camera == null) {
                AppLogger.Info($"Live() : Camera with {_selectedCamera?.Id} not found. Total camera count : {_dsRecorder?.Cameras?.Count}");
                return;
            }
            // Live video renders straight from the camera, unlike playback, which renders an
            // output stream of a search.
            _renderInfo = camera?.Render(_videoPlayerHost.Child);
            if (_renderInfo == null) {
                AppLogger.DisplayError("Failed to stream from camera.");
                return;
            }
            AppLogger.Info($"Live() : Stream started from : {camera?.Name}");
            // The PTZ UI control is created only when the camera or its render exposes PTZ
            // control.
            if (camera?.PTZControl != null || _renderInfo.PTZControl != null) {
                _ptzControl = new Zenvito.Client.Sources.UI.PTZUIControl(_renderInfo);
            }
        }

        /// <summary>
        /// Start playback of the stream
        /// </summary>
        /// <param name="start">start time</param>
        /// <param name="end">end time</param>
        public void Playback(DateTime start, DateTime end) {
            AppLogger.Trace("DS : Playback() : ");
            ResetStreamParams();

            if (_dsRecorder != null) {
                // The old child form is disposed before it is replaced, unlike Live, which only
                // replaces it.
                _videoPlayerHost?.Child?.TryDispose();
                _videoPlayerHost.Child = new VideoViewForm();

                _videoSearch = new Search();
                _videoSearch.SearchCompleted += ClipSearchCompleted;
                // Chained assignments convert once to UTC and store the range both in the search
                // and in the fields ExportClip reads later.
                _videoSearch.TimeStart = _playbackStartTimeUtc = start.ToUniversalTime();
                _videoSearch.TimeEnd = _playbackEndTimeUtc = end.ToUniversalTime();
                _videoSearch.InputStreams.Add(GetSelectedCamera(_selectedCamera.Id));
                // Returns at once; ClipSearchCompleted starts playback when the search completes.
                _videoSearch.PerformSearchAsync();
            } else {
                AppLogger.Error("Playback() : Invalid instance of DS server.");
            }
        }

        /// <summary>
        /// Returns current playback position of the stream
        /// </summary>
        public DateTime PlaybackPosition() {
            AppLogger.Trace("DS : PlayBackPosition()");
            if (_videoSearch != null) {
                // Position is the search start in local time plus the transport's offset; e.g. a
                // clip searched from 10:00 local with CurrentPosition at 90 seconds gives
                // 10:01:30. After Seek, TimeStart is the seek time and StartPlayback resets the
                // offset to zero, so the sum still gives clip time.
                return (_transportControl == null) ? _videoSearch.TimeStart.ToLocalTime() : _videoSearch.TimeStart.ToLocalTime().Add(_transportControl.CurrentPosition);
            } else {
                AppLogger.Error("PlaybackPosition() : Not a valid video clip found.");
                // DateTime.MinValue marks that no clip has been searched.
                return DateTime.MinValue;
            }
        }

        private void ClipSearchCompleted(object sender, AsyncCompletedEventArgs e) {
            AppLogger.Trace("ClipSearchCompleted() : ");
            // Errors are shown to the user and playback is not started.
            if (e.Error != null) {
                MessageBox.Show(e.Error.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error);
                return;
            }
            if (e.Cancelled) {
                return;
            }
            // The null-conditional makes the comparison false when _videoSearch is null, so that
            // case shows the no-video message.
            if (_videoSearch?.OutputStreams.Count > 0) {
                StartPlayback(_videoSearch);
            } else {
                MessageBox.Show("No video found for the specified time period.", "Info", MessageBoxButton.OK, MessageBoxImage.Information);
            }
            _videoSearch.SearchCompleted -= ClipSearchCompleted;
        }

        /// <summary>
        /// Shared by Playback, through ClipSearchCompleted, and by Seek; it replaces the current
        /// render with the search result and makes that search the transport. Exceptions are logged
        /// and not rethrown, so the search completion path never sees them.
        /// </summary>
        private void StartPlayback(Search videoSearch, bool isSeekingVideo = false) {
            try {
                AppLogger.Trace("StartPlayback() : ");
                // Output stream contains the found video
                var stream = videoSearch?.OutputStreams?.FindByNumber(Convert.ToInt32(_selectedCamera.Id));
                if (stream != null) {
                    // Stop the current render when the function is called with new search instance (seek calls)
                    if (_renderInfo != null) {
                        _renderInfo.Unrender();
                        _renderInfo = null;
                    }

                    _renderInfo = stream.Render(_videoPlayerHost.Child);

                    if (_renderInfo != null) {
                        // The search object itself acts as the transport, so speed and position
                        // calls move within this clip.
                        _transportControl = videoSearch;
                        if (_transportControl != null) {
                            // Starts at the beginning of the searched range; for a seek that range
                            // begins at the seek time, so zero is the seek point.
                            _transportControl.CurrentPosition = TimeSpan.Zero;
                        }

                        // Plain playback calls Play here with its default arguments; seeks skip
                        // it.
                        if (!isSeekingVideo) {
                            var status = _transportControl.Play();

                            if (status == TransportReturnCodes.Failure) {
                                AppLogger.Error("StartPlayback() : Stream failed");
                                _transportControl.TryDispose();
                            }
                        }
                        // After a seek the old clip search is disposed and replaced; for plain
                        // playback the argument is already _videoSearch, so nothing is disposed.
                        if (isSeekingVideo && _videoSearch != videoSearch) {
                            _videoSearch?.TryDispose();
                        }
                        _videoSearch = videoSearch;
                    } else {
                        AppLogger.Error("StartPlayback() : Stream failed");
                    }
                } else {
                    AppLogger.Error("Playback functions not available. The stream object is invalid.");
                }
            } catch (Exception ex) {
                AppLogger.Error($"Exception : {ex.Message}");
            }
        }

        private ICamera GetSelectedCamera(string cameraNumber) {
            // Matches on the text form of the camera number, the same form
            // ImportDigitalSentryCameras writes into Camera.Id; SingleOrDefault returns null when
            // nothing matches and throws if two cameras share the number.
            return _dsRecorder?.Cameras?.SingleOrDefault(x => x.Number.ToString() == cameraNumber);
        }

        /// <summary>
        /// Download the list of cameras from Digital Sentry
        /// </summary>        
        public Task<Camera[]> ImportCamerasAsync(bool needStreamConfiguration = false, Common.Server server = null) {
            AppLogger.Trace("DS:ImportCamerasAsync() : ");
            // Both parameters are ignored; the import runs on a thread pool thread and its array
            // becomes the task result.
            return Task.Run(() => ImportDigitalSentryCameras());
        }

        /// <summary>
        /// Set selected camera.
        /// </summary>        
        public Task SetCameraAsync(Camera camera) {
            AppLogger.Trace("DS : SetCameraAsync()");
            // Only stores the camera; nothing is rendered until Live or Playback, which look it up
            // by Id.
            _selectedCamera = camera;
            return Task.FromResult(camera);
        }

        /// <summary>
        /// Get the list of Digital Sentry.
        /// </summary>
        private Camera[] ImportDigitalSentryCameras() {
            if (_dsRecorder == null) {
                AppLogger.DisplayError("Failed to connect to Digital Sentry Server. Please check the credentials.");
                return null;
            }

            // Each recorder camera becomes one Camera entry.
            foreach (var camera in _dsRecorder?.Cameras) {
                var cam = new Camera();
                // Example: camera "Lobby" on a server named "North" gets the CommonName
                // "Lobby_DS_North"; with no friendly name it ends in "_DS_".
                cam.CommonName = camera.Name + _serverName + _friendlyName;
                cam.Id = camera.Number.ToString();
                // PTZ support is judged by whether the recorder camera exposes a PTZ control
                // object.
                cam.IsPTZ = camera.PTZControl == null ? false : true;
                // To identify duplicate servers (duplicate servers parse without connecting)
                var metadata = new CameraMetadata();
                // Username and recorder address joined by a vertical bar, so entries for the same
                // recorder with the same login yield the same key.
                metadata.UniqueKey = _dsRecorder.Username + "|" + _dsRecorder.IPAddress;
                cam.Metadata = JsonConvert.SerializeObject(metadata);
                _dsCameraList.Add(cam);
            }
            AppLogger.Info($"ImportDigitalSentryCameras() found {_dsCameraList?.Count} cameras");
            return _dsCameraList?.ToArray();
        }

        /// <summary>
        /// Each direction moves at a fixed speed of 40, on both axes for diagonals; the returned
        /// status is only logged, and a type with no case logs 0.
        /// </summary>
        public void PanTilt(Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType type) {
            AppLogger.Trace("DS: PanTilt() :");
            int status = 0;
            switch (type) {
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.Stop):
                    status = _renderInfo.PTZControl.MoveStop();
                    break;
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.UpLeft):
                    status = _renderInfo.PTZControl.MoveUpLeft(40, 40);
                    break;
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.Up):
                    status = _renderInfo.PTZControl.MoveUp(40);
                    break;
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.UpRight):
                    status = _renderInfo.PTZControl.MoveUpRight(40, 40);
                    break;
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.Right):
                    status = _renderInfo.PTZControl.MoveRight(40);
                    break;
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.DownRight):
                    status = _renderInfo.PTZControl.MoveDownRight(40, 40);
                    break;
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.Down):
                    status = _renderInfo.PTZControl.MoveDown(40);
                    break;
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.DownLeft):
                    status = _renderInfo.PTZControl.MoveDownLeft(40, 40);
                    break;
                case (Feenics.Keep.Windows.Contracts.VideoPlayer.PanTiltType.Left):
                    status = _renderInfo.PTZControl.MoveLeft(40);
                    break;
            }
            AppLogger.Info($"PanTilt() : Returns : {status} PanTiltType is {type.ToString()}");
        }


        /// <summary>
        /// Commands go to the current render's PTZ control, and the status is only logged.
        /// </summary>
        public void Zoom(ZoomType zoom) {
            int status = 0;
            switch (zoom) {
                case ZoomType.In:
                    status = _renderInfo.PTZControl.ZoomIn();
                    break;
                case ZoomType.Out:
                    status = _renderInfo.PTZControl.ZoomOut();
                    break;
                case ZoomType.Stop:
                    // A stop command is sent only after In or Out; otherwise nothing is sent and 0
                    // is logged.
                    if (_previousZoomType == ZoomType.In) {
                        status = _renderInfo.PTZControl.ZoomInStop();
                    } else if (_previousZoomType == ZoomType.Out) {
                        status = _renderInfo.PTZControl.ZoomOutStop();
                    }
                    break;
            }
            // Stored after every call, including Stop, so two stops in a row send only one stop
            // command.
            _previousZoomType = zoom;
            AppLogger.Info($"Zoom() Returns : {status}ZoomType is {zoom.ToString()}");
        }

        private bool TryPing(string ipAddress) {
            var pingSender = new Ping();
            // Send blocks the caller until a reply or its timeout, and it runs inside the
            // constructor, so building this control waits on the network.
            var reply = pingSender.Send(ipAddress);

            // Any status other than Success, including a timeout, counts as unreachable.
            return (reply.Status == IPStatus.Success);
        }

        /// <summary>
        /// Release the resource
        /// </summary>
        public void Dispose() {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing) {
            AppLogger.Trace("DS : Dispose()");
            if (disposing) {
                // Stream objects go first, then the recorder, the camera data, the host, and last
                // the system that owns the connection.
                ResetStreamParams();
                _dsRecorder?.Close();
                _dsRecorder?.TryDispose();
                _dsCameraList?.Clear();
                _dsCameraList?.TryDispose();
                _selectedCamera?.TryDispose();
                _videoPlayerHost?.TryDispose();
                _dsSystem?.Close();
                _dsSystem?.TryDispose();
            }
        }

        /// <summary>
        /// Clears transport, render and search before a new stream; refreshes the host child when
        /// one exists.
        /// </summary>
        private void ResetStreamParams() {
            _ptzControl?.TryDispose();
            _transportControl?.TryDispose();
            _renderInfo?.TryDispose();
            _videoSearch?.TryDispose();
            _videoPlayerHost?.Child?.Refresh();
        }



    }
}
