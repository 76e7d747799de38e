using System;

namespace Dranetia.Keep.VideoIntegration.VideoXpert {
    /// <summary>
    ///  Container class for Data Interface returned in the Data Source.
    /// </summary>
    public class VxDataInterface {
        // The endpoint of the DI
        public string DataEndpoint { get; set; }
        // The multicast IP address of the DI
        public string MulticastTestIp { get; set; }
        // The multicast port of the DI
        public Int32 MulticastTestPort { get; set; }
        // The stream protocol of the DI
        public StreamProtocols Protocol { get; set; }
        // Does the DI support multicast?
        public bool SupportsMulticast { get; set; }

        /// <summary>
        /// The stream protocol tells a consumer how to open DataEndpoint; Unknown is the default
        /// value of an unset property, so check it before choosing a player.
        /// </summary>
        public enum StreamProtocols
        {
            Unknown,
            MjpegPull,
            RtspRtp
        }
    }

}
