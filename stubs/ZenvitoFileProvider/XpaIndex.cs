// Stand-in for the native readers of the recorder's XPA video files, which can't be had here. The
// readers take a data file's statistics from its companion "<data file>.index" (see Find), a plain
// text file of one entry a line ('#' starts a comment):
//
//   FileSize <bytes>
//   MinimumSampleTime <time>
//   MaximumSampleTime <time>
//   TotalSamples <count>
//   Stream <video|audio> <sample count> <first sample time> <last sample time> <stream name>
//
// with one Stream line a stream, in the file's stream order. The data file's own bytes are not read.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace ZenvitoFileProvider
{
    internal sealed class XpaIndex
    {
        internal sealed class Stream
        {
            public bool IsVideo;
            public uint SampleCount;
            public long MinimumSampleTime;
            public long MaximumSampleTime;
            public string Name;
        }

        public long FileSize;
        public long MinimumSampleTime;
        public long MaximumSampleTime;
        public uint TotalSamples;
        public readonly List<Stream> Streams = new List<Stream>();

        /// <summary>
        /// The index of a data file: "<file>.index", else (a file renamed after its index was
        /// written, such as clip.tmp to clip.xpa) the index of the same base name
        /// ("<base>.<any extension>.index"); null when the data file or its index is missing.
        /// </summary>
        public static string Find(string fileName)
        {
            if (!File.Exists(fileName))
                return null;
            string indexFileName = fileName + ".index";
            if (File.Exists(indexFileName))
                return indexFileName;
            string directory = Path.GetDirectoryName(Path.GetFullPath(fileName));
            return Directory.GetFiles(directory, Path.GetFileNameWithoutExtension(fileName) + ".*.index").FirstOrDefault();
        }

        public static XpaIndex Read(string indexFileName)
        {
            var index = new XpaIndex();
            foreach (var rawLine in File.ReadAllLines(indexFileName))
            {
                var line = rawLine.Trim();
                if (line.Length == 0 || line.StartsWith("#"))
                    continue;
                var parts = line.Split(new[] { ' ', '\t' }, 6, StringSplitOptions.RemoveEmptyEntries);
                switch (parts[0])
                {
                    case "FileSize": index.FileSize = long.Parse(parts[1], CultureInfo.InvariantCulture); break;
                    case "MinimumSampleTime": index.MinimumSampleTime = long.Parse(parts[1], CultureInfo.InvariantCulture); break;
                    case "MaximumSampleTime": index.MaximumSampleTime = long.Parse(parts[1], CultureInfo.InvariantCulture); break;
                    case "TotalSamples": index.TotalSamples = uint.Parse(parts[1], CultureInfo.InvariantCulture); break;
                    case "Stream":
                        if (parts.Length < 6 || (parts[1] != "video" && parts[1] != "audio"))
                            throw new InvalidDataException("Bad stream line in " + indexFileName + ": " + line);
                        index.Streams.Add(new Stream
                        {
                            IsVideo = parts[1] == "video",
                            SampleCount = uint.Parse(parts[2], CultureInfo.InvariantCulture),
                            MinimumSampleTime = long.Parse(parts[3], CultureInfo.InvariantCulture),
                            MaximumSampleTime = long.Parse(parts[4], CultureInfo.InvariantCulture),
                            Name = parts[5],
                        });
                        break;
                    default:
                        throw new InvalidDataException("Unknown entry in " + indexFileName + ": " + line);
                }
            }
            return index;
        }
    }
}
