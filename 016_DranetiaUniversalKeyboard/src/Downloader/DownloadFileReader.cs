namespace Dranetia.UniversalKeyboard.Downloader
{
    /// <summary>
    /// The firmware file that IHidDownload.DownloadFile sends to a keyboard.
    /// </summary>
    public class DownloadFileReader
    {
    }
}
