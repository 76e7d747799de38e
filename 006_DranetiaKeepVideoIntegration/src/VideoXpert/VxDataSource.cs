using System;
using System.Collections.Generic;

namespace Dranetia.Keep.VideoIntegration.VideoXpert {
    /// <summary>
    ///  Container class for Data Source.
    /// </summary>
    public class VxDataSource {
        // IP address for the Data Source
        public string Ip { get; set; }
        // Camera Number for the Data Source
        public int Number { get; set; }
        // Does this Data Source have a Live Stream?
        public bool HasLiveStream { get; set; }
        // Does this Data Source have Recorded data?
        public bool HasRecordedVideo { get; set; }
        // Is this source currently in Capture mode?
        public bool IsCapturing { get; set; }
        // Is this source currently recording?
        public bool IsRecording { get; set; }
        // What type of source is this?
        public Types Type { get; set; }
        // What state is this device currently in, offline, online?
        public States State { get; set; }
        // Data Interfaces for this Data Source, used to retrieve a stream
        public List<VxDataInterface> DataInterfaces { get; set; }
        // Data Storages for this Data Source, used to identify playback capabilities
        public List<VxDataStorage> DataStorages { get; set; }

        /// <summary>
        /// State defaults to Unknown when not set, so treat Unknown as distinct from Offline rather
        /// than assuming a device is down.
        /// </summary>
        public enum States {
            Unknown,
            Offline,
            Online
        }

        /// <summary>
        /// Type defaults to Unknown, the first member; only Video sources are expected to carry a
        /// usable DataInterfaces entry for playback.
        /// </summary>
        public enum Types {
            Unknown,
            Video,
            Audio
        }

    }

}
