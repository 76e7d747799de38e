// Stand-in for the archiving contracts' stream settings: the configured streams of an archive, by
// number and name; the subclass tells the kind of stream.
using System;

namespace Zenvito.Archiving.Contracts
{
    [Serializable]
    public class StreamSettings
    {
        public int StreamNumber { get; set; }
        public string Name { get; set; }
    }

    [Serializable]
    public class VideoStreamSettings : StreamSettings
    {
    }

    [Serializable]
    public class AudioStreamSettings : StreamSettings
    {
    }
}
