namespace Zenvito.Client.Sources.UI
{
    using System.Runtime.Serialization;

    /// <summary>
    /// Specifies the time format that shall be used at the client.
    /// </summary>
    [DataContract(Namespace = "http://schemas.vendor.example/2007/07/Persistence")]
    public enum ClientTimeFormat
    {
        /// <summary>
        /// Unknown time format. Default mode.
        /// </summary>
        [EnumMember]
        Unknown,

        /// <summary>
        /// Greenwich mean time.
        /// </summary>
        [EnumMember]
        GMTTime,

        /// <summary>
        /// Local time, indicates that times are to be displayed using the formatting rules for
        /// client computer.
        /// </summary>
        [EnumMember]
        ServerLocalTime,

        /// <summary>
        /// Client Time, indicates that times are the formatting rules for Client itself.
        /// </summary>
        [EnumMember]
        ClientLocalTime
    }
}
