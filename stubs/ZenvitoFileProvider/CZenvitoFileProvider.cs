// Stand-in for the native XPA file provider: the video and audio streams of a data file, by name,
// read from the companion index (see XpaIndex.cs for the format and the lookup).
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ZenvitoBaseSampleProvider;

namespace ZenvitoFileProvider
{
    public enum DSGSReturnCodes
    {
        DSR_SUCCESS = 0,
        DSR_FILE_NOT_FOUND = 1,
        DSR_INVALID_FILE = 2,
    }

    public interface CZenvitoFileProvider
    {
        int NumVideoStreams { get; }
        int NumAudioStreams { get; }
        DSGSReturnCodes LoadFile(string fileName);
        void GetSampleProvider(int stream, StreamTypes type, out object sampleProvider);
    }

    public class CZenvitoFileProviderClass : CZenvitoFileProvider
    {
        private List<XpaIndex.Stream> _video = new List<XpaIndex.Stream>();
        private List<XpaIndex.Stream> _audio = new List<XpaIndex.Stream>();

        public int NumVideoStreams { get { return _video.Count; } }
        public int NumAudioStreams { get { return _audio.Count; } }

        public DSGSReturnCodes LoadFile(string fileName)
        {
            if (!File.Exists(fileName))
                return DSGSReturnCodes.DSR_FILE_NOT_FOUND;
            string indexFileName = XpaIndex.Find(fileName);
            if (indexFileName == null)
                return DSGSReturnCodes.DSR_INVALID_FILE;
            XpaIndex index;
            try
            {
                index = XpaIndex.Read(indexFileName);
            }
            catch (InvalidDataException)
            {
                return DSGSReturnCodes.DSR_INVALID_FILE;
            }
            _video = index.Streams.Where(s => s.IsVideo).ToList();
            _audio = index.Streams.Where(s => !s.IsVideo).ToList();
            return DSGSReturnCodes.DSR_SUCCESS;
        }

        public void GetSampleProvider(int stream, StreamTypes type, out object sampleProvider)
        {
            var streams = type == StreamTypes.VIDEO_INT_SAMPLE_TYPE ? _video : _audio;
            sampleProvider = new SampleProvider(streams[stream].Name);
        }

        private sealed class SampleProvider : IZenvitoSampleProvider2
        {
            private readonly string _name;
            public SampleProvider(string name) { _name = name; }
            public string GetStreamName() { return _name; }
        }
    }
}

namespace ZenvitoBaseSampleProvider
{
    public enum StreamTypes
    {
        VIDEO_INT_SAMPLE_TYPE = 1,
        AUDIO_INT_SAMPLE_TYPE = 2,
    }

    public interface IZenvitoSampleProvider2
    {
        string GetStreamName();
    }
}
