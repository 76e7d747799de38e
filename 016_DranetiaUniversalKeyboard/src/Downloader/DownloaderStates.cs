namespace Dranetia.UniversalKeyboard.Downloader {
    /// <summary>
    /// These are possible states returned from the KeyboardDownloader.
    /// These numbers must corrolate to the embedded code on the PIC side.
    /// 
    /// Sync this enumeration with the state_t enumeration in the embeddded code.
    /// </summary>
    public enum DownloaderStates : byte {
        /// <summary>
        /// These are states the PIC will be putin when the command GetStatus is issued.  Allows the softare to know
        /// if everything is going OK.
        /// </summary>
        Idle = 0,
        /// <summary>
        /// These members take 1 to 8 implicitly, in order. Inserting or reordering a member shifts
        /// every later value and breaks the match with the PIC codes. Error is fixed at 255.
        /// </summary>
        Downloading,
        UnknownCommand,
        ParameterError,
        AddressError,
        CodeError,
        EraseError,
        ProgrammingError,
        Uploading,

        /// <summary>
        /// Can occur at any time in the download process.  Indicates a problem in the
        /// embedded code or improper use of the software.
        /// </summary>
        Error = 255
    }
}
