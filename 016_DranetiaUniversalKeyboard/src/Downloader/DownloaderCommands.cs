namespace Dranetia.UniversalKeyboard.Downloader {

    /// <summary>
    /// Enumeration of command codes on the PIC side, for firmware download via USB.
    /// Also note that the RS485/RS232 version of downloader uses very different commands
    /// </summary>
    public enum DownloaderCommands : byte {
        /// <summary>
        /// Reads the current state of the downloader.
        /// </summary>
        GetStatus       = 0,

        /// <summary>
        /// Initiates a download.  This command erases the area we are downloading to, 
        /// and gets the PIC ready for data to be written to the downloading location.
        /// </summary>
        StartDownload   = 2,

        /// <summary>
        /// Supplies the downloader with a 16 byte block of data to write to memory.
        /// </summary>
        Download        = 3,

        /// <summary>
        /// Tells the downloader to stop writing to memory.
        /// </summary>
        EndDownload     = 4,

        /// <summary>
        /// Tells the downloader to exit downloading mode, and run the bytes that were 
        /// downloaded by the previous commands starting at address 0x00.
        /// </summary>
        StartCode       = 5,

        /// <summary>
        /// Tells the downloader to put the PIC into upload mode.
        /// </summary>
        StartUpload     = 6,

        /// <summary>
        /// Tells the downloader to send 16 bytes over the USB.  Must be preceded by StartUpload.
        /// </summary>
        Upload          = 7,

        /// <summary>
        /// Tells the downloader to stop uploading data over the USB.
        /// </summary>
        EndUpload       = 8,

        /// <summary>
        /// Returns the product ID of the PICs on stored in the looper.
        /// Although the PIC is capable of returning 8 bytes, we only send 2, since the
        /// rest are filled with 0xff values to avoid confusion about what product ID.
        /// Conversion must occur.
        /// </summary>
        GetProductId    = 9
    }
}
