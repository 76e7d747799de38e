namespace Dranetia.Keep.VideoIntegration.VideoXpert {

    /// <summary>
    ///  Container class for Driver objects that are part of Data Storages.
    /// </summary>
    public class VxDriver {
        // The Name of the Driver
        public string Name { get; set; }
        // The Driver Type
        public string Type { get; set; }
        // The Vendor of the driver
        public string Vendor { get; set; }
        // The Driver version
        public string Version { get; set; }
    }
}
