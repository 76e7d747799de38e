using System;
using System.Threading.Tasks;
using Feenics.Keep.Windows.Contracts.VideoPlayer;

namespace Dranetia.Keep.VideoIntegration.Common
{
    /// <summary>
    ///     Interface for communication with VMS Components
    /// </summary>
    public interface IVmsControl
    {
        /// <summary>
        ///     Exports the video to the file location provided
        /// </summary>
        /// <param name="fileName">Path to new file</param>
        void ExportClip(string fileName);
 
        /// <summary>
        ///     Advances playback at the configured step speed
        /// </summary>
        /// <returns>Step speed</returns>
        double Forward();

        /// <summary>
        ///     Imports the cameras configured for use in Keep
        /// </summary>
        /// <param name="needStreamConfiguration">Show stream configuration form</param>
        /// <param name="server">The target server </param>
        /// <returns>Imported cameras</returns>
        Task<Camera[]> ImportCamerasAsync(bool needStreamConfiguration, Server server);

        /// <summary>
        ///     Play the current camera in real time
        /// </summary>
        void Live();

        /// <summary>
        ///     Move the camera in the selected direction
        /// </summary>
        /// <param name="type">Direction to move</param>
        void PanTilt(PanTiltType type);

        /// <summary>
        ///     Pause playback
        /// </summary>
        void Pause();

        /// <summary>
        ///     Resume playback
        /// </summary>
        void Play();

        /// <summary>
        ///     Play back the current camera between the given dates
        /// </summary>
        /// <param name="start">Start date</param>
        /// <param name="end">End date</param>
        void Playback(DateTime start, DateTime end);

        /// <summary>
        ///     Identifies current timestamp of playback video
        /// </summary>
        /// <returns>Current Control playback position</returns>
        DateTime PlaybackPosition();

        /// <summary>
        ///     Rewinds playback at the configured step speed
        /// </summary>
        /// <returns>Step speed</returns>
        double Rewind();

        /// <summary>
        ///     Seek playback of the current camera to a specific timestamp
        /// </summary>
        /// <param name="seekTime">Timestamp to seek to</param>
        void Seek(DateTime seekTime);

        /// <summary>
        ///     Set the current preview camera
        /// </summary>
        /// <param name="camera">Current camera</param>
        /// <returns>Task.</returns>
        Task SetCameraAsync(Camera camera);

        /// <summary>
        ///     Takes a snapshot of the camera
        /// </summary>
        /// <returns>Snapshot of video</returns>
        byte[] TakeSnapshot();

        /// <summary>
        ///     Zoom in the selected direction
        /// </summary>
        /// <param name="zoom">Direction to zoom</param>
        void Zoom(ZoomType zoom);

        /// <summary>
        ///     Dispose video player
        /// </summary>
        void Dispose();
    }
}
