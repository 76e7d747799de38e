using System;
using System.Collections.Generic;

namespace Dranetia.Keep.VideoIntegration.VideoXpert {
    /// <summary>
    ///  Container class for Data Storage returned in the Data Source.
    /// </summary>
    public class VxDataStorage {
        // Id for the DataStorage
        public string Id { get; set; }
        // Name for the Data Storage
        public string Name { get; set; }
        // Type of Data Storage
        public DataStorageTypes Type { get; set; }
        // Drivers for this Data Storage, used to correlate Data Storages for consumption
        public List<VxDriver> Drivers { get; set; }

        /// <summary>
        /// Storage type identifies which recorder family holds the footage; Unknown is the default,
        /// so an unset Type never matches a real storage kind.
        /// </summary>
        public enum DataStorageTypes {
            Unknown,
            DigitalSentry,
            NSM,
            VideoXpertStorage
        }
    }
}
