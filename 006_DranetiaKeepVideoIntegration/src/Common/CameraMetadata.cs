namespace Dranetia.Keep.VideoIntegration.Common
{
    /// <summary>
    /// What the integration keeps in a camera's Metadata (as JSON): the server it came from and the
    /// stream it plays.
    /// </summary>
    public class CameraMetadata
    {
        /// <summary>The server's UniqueKey ("user|address").</summary>
        public string UniqueKey { get; set; }

        /// <summary>The position of the stream to play in the camera's list of streams.</summary>
        public int Index { get; set; }
    }
}
