// Stand-in for the access-control client's video-player plug-in contract
// (Feenics.Keep.Windows.Contracts.VideoPlayer): what a video plug-in implements and the camera
// and direction types it exchanges with the host.
using System;
using System.Threading.Tasks;

namespace Feenics.Keep.Windows.Contracts.VideoPlayer
{
    public enum PluginType
    {
        CLIENT,
        SERVER,
    }

    public enum PanTiltType
    {
        Stop,
        Up,
        UpRight,
        Right,
        DownRight,
        Down,
        DownLeft,
        Left,
        UpLeft,
        // The same directions as the VideoXpert control spells them.
        LeftUp = UpLeft,
        LeftDown = DownLeft,
        RightUp = UpRight,
        RightDown = DownRight,
    }

    public enum ZoomType
    {
        Stop,
        In,
        Out,
        // The same as the VideoXpert control spells them.
        ZoomStop = Stop,
        ZoomIn = In,
        ZoomOut = Out,
    }

    /// <summary>A camera as the host stores it: its id, name and the plug-in's own metadata.</summary>
    public class Camera
    {
        public string Id { get; set; }
        public string CommonName { get; set; }
        public bool IsPTZ { get; set; }
        /// <summary>Text the plug-in keeps with the camera (JSON), handed back when the camera is set.</summary>
        public string Metadata { get; set; }
    }

    /// <summary>The credentials a plug-in asks the host to keep for it.</summary>
    public class SaveUserCredentialsEventArgs : EventArgs
    {
        public object[] UserCredentials { get; set; }
    }

    public class VideoPlayerMouseUpEventArgs : EventArgs
    {
    }

    /// <summary>A video plug-in, as the host loads it (MEF export of this type).</summary>
    public interface IVideoPlayerPlugin
    {
        string PluginName { get; }
        PluginType PluginType { get; }
        event EventHandler<SaveUserCredentialsEventArgs> SaveUserCredentials;
        event EventHandler<VideoPlayerMouseUpEventArgs> VideoPlayerMouseUp;
        void SetUserCredentials(string credentials);
        void ShowVideoPlayer(object winForm);
        Task<Camera[]> ImportCamerasAsync();
        Task SetCameraAsync(Camera camera);
        void Live();
        void Playback(DateTime start, DateTime end);
        DateTime PlaybackPosition();
        void Play();
        void Pause();
        double Forward();
        double Rewind();
        void Seek(DateTime seekTime);
        void PanTilt(PanTiltType type);
        void Zoom(ZoomType zoom);
        byte[] TakeSnapshot();
        void ExportClip(string fileName);
        void Disconnect();
    }
}
