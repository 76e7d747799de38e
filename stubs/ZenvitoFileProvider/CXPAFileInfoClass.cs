// Stand-in for the native XPA file-information reader: the statistics of one data file, read from
// its companion index (see XpaIndex.cs for the format and the lookup).
using System;
using System.IO;
using ZenvitoFileProvider;

namespace XPAFileInfo
{
    public class CXPAFileInfoClass : IDisposable
    {
        private XpaIndex _index;

        public void Open(string fileName, bool writable)
        {
            string indexFileName = XpaIndex.Find(fileName);
            if (indexFileName == null)
                throw new FileNotFoundException("No data file or index.", fileName);
            _index = XpaIndex.Read(indexFileName);
        }

        public long FileSize { get { return Index.FileSize; } }
        public long MinimumSampleTime { get { return Index.MinimumSampleTime; } }
        public long MaximumSampleTime { get { return Index.MaximumSampleTime; } }
        public uint TotalSamples { get { return Index.TotalSamples; } }
        public int StreamCount { get { return Index.Streams.Count; } }

        public void GetStreamInfo(int stream, out uint sampleCount, out long minimumSampleTime, out long maximumSampleTime)
        {
            var info = Index.Streams[stream];
            sampleCount = info.SampleCount;
            minimumSampleTime = info.MinimumSampleTime;
            maximumSampleTime = info.MaximumSampleTime;
        }

        private XpaIndex Index
        {
            get
            {
                if (_index == null)
                    throw new InvalidOperationException("No file is open.");
                return _index;
            }
        }

        public void Dispose()
        {
            _index = null;
        }
    }
}
