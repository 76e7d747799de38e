namespace Dranetia.Keep.VideoIntegration.VideoXpert {
    /// <summary>
    ///  Container class for Stream
    /// </summary>
    public class VxStreams {
        //Stream Id
        public int StreamId { get; set; }
        //Stream Mode 
        public string StreamMode { get; set; }

    }
}
