using System;

namespace Dranetia.UniversalKeyboard.Downloader {
    /// <summary>
    /// This interface provides methods to download the firmware to up to three keyboards
    /// attached to the USB port.
    /// </summary>
    public interface IHidDownload {

        /// <summary>
        /// Gets the current status of the downloader embedded in the endpoint.
        /// </summary>
        DownloaderStates GetStatus();
        
        /// <summary>
        /// Gets the product ID from the PICs attached to the USB port.
        /// </summary>
        ushort GetProductId();

        /// <summary>
        /// Downloads the file provided by the reader.
        /// </summary>
        /// <param name="reader">The DownloadedFileReader</param>
        /// <returns>True if the file was downloaded correctly</returns>
        bool DownloadFile(DownloadFileReader reader);

        /// <summary>
        /// Gets or sets the timeed to wait before a USB command will timeout.
        /// </summary>
        TimeSpan Timeout { get; set; }
    }
}
