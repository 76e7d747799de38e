using System;
using System.IO;
using Xunit;
using Zenvito.Archiving.Contracts;
using Zenvito.Archiving.Storage;

namespace Suite.Tests
{
    public class StorageTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "storage-" + Guid.NewGuid().ToString("N"));

        public StorageTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        private static StreamSettings[] Settings()
        {
            return new StreamSettings[]
            {
                new VideoStreamSettings { StreamNumber = 1, Name = "Front" },
                new AudioStreamSettings { StreamNumber = 2, Name = "Mic" },
                new VideoStreamSettings { StreamNumber = 3, Name = "Back" },
            };
        }

        private ArchiveDataFile DataFile(string name, string index, bool temporary = false)
        {
            File.WriteAllText(Path.Combine(_dir, name), "data");
            if (index != null)
                File.WriteAllText(Path.Combine(_dir, name + ".index"), index);
            return new ArchiveDataFile(_dir, name, Settings(), temporary);
        }

        private const string TwoStreams =
            "FileSize 2048\nMinimumSampleTime 100\nMaximumSampleTime 900\nTotalSamples 30\n" +
            "Stream video 20 100 900 Back\nStream audio 10 150 850 Mic\n";

        [Fact]
        public void DataFile_DescribesItsConfiguredStreams()
        {
            var file = new ArchiveDataFile(_dir, "a.xpa", Settings());

            Assert.Equal(Path.Combine(_dir, "a.xpa"), file.AbsolutePath);
            Assert.Equal(3, file.StreamCount);
            Assert.Equal(StreamType.Audio, file.GetStreamType(1));
            Assert.Equal(3, file.GetStreamNumber(2));
            Assert.Equal("Front", file.GetStreamName(0));
            Assert.Equal(StreamType.Unknown, file.GetStreamType(3));
            Assert.Equal(-1, file.GetStreamNumber(-1));
            Assert.Equal(string.Empty, file.GetStreamName(3));
            Assert.Throws<ArgumentNullException>(() => new ArchiveDataFile(_dir, "a.xpa", null));
        }

        [Fact]
        public void Analyze_ReadsStatisticsAndMatchesStreamsByName()
        {
            var file = DataFile("b.tmp", TwoStreams);
            file.Analyze();

            Assert.Equal(2048, file.Size);
            Assert.Equal(100, file.MinimumSampleTime);
            Assert.Equal(900, file.MaximumSampleTime);
            Assert.Equal(30, file.TotalSamples);
            Assert.Equal(150, file.GetStreamMinimumSampleTime(1));
            Assert.Equal(850, file.GetStreamMaximumSampleTime(1));
            Assert.Equal(2, file.StreamCount);
            Assert.Equal(new[] { "Back", "Mic" }, new[] { file.GetStreamName(0), file.GetStreamName(1) });
            Assert.True(File.Exists(file.AbsolutePath));
            Assert.False(File.Exists(Path.Combine(_dir, "b.xpa")));
        }

        [Fact]
        public void Analyze_RejectsEmptyAndInvalidFiles()
        {
            var missingIndex = DataFile("c.xpa", null);
            var empty = Assert.Throws<EmtpyDataFileArchiveStorageException>(() => missingIndex.Analyze());
            Assert.Equal("The Archive Data is empty", empty.Message);

            File.WriteAllText(Path.Combine(_dir, "ghost.dat.index"), TwoStreams);
            var indexOnly = new ArchiveDataFile(_dir, "ghost.dat", Settings());
            Assert.Throws<EmtpyDataFileArchiveStorageException>(() => indexOnly.Analyze());

            var noTimes = DataFile("d.xpa", "MinimumSampleTime 0\nMaximumSampleTime 0\nStream video 1 0 0 Front\n");
            var invalid = Assert.Throws<InvalidDataFileArchiveStorageException>(() => noTimes.Analyze());
            Assert.Equal("The Archive Data is invalid", invalid.Message);

            var unmatched = DataFile("e.xpa", "MinimumSampleTime 5\nMaximumSampleTime 9\nStream video 1 5 9 Side\n");
            Assert.Throws<EmtpyDataFileArchiveStorageException>(() => unmatched.Analyze());

            // A file that the provider can't load under its ".xpa" name gets its own name back.
            var unloadable = DataFile("f.tmp", TwoStreams);
            File.WriteAllText(Path.Combine(_dir, "f.xpa.index"), "Broken\n");
            Assert.Throws<InvalidDataFileArchiveStorageException>(() => unloadable.Analyze());
            Assert.True(File.Exists(unloadable.AbsolutePath));
        }

        [Fact]
        public void ChangeExtension_MovesTheFile()
        {
            var file = DataFile("f.tmp", TwoStreams);
            file.ChangeExtension(".xpa");
            file.Analyze();
            Assert.Equal(2048, file.Size);

            Assert.Equal("f.xpa", file.RelativePath);
            Assert.True(File.Exists(Path.Combine(_dir, "f.xpa")));
            Assert.False(File.Exists(Path.Combine(_dir, "f.tmp")));
        }

        [Fact]
        public void Dispose_DeletesOnlyTemporaryFiles()
        {
            var kept = DataFile("g.xpa", TwoStreams);
            kept.Dispose();
            Assert.True(File.Exists(kept.AbsolutePath));

            var temporary = DataFile("h.xpa", TwoStreams, temporary: true);
            temporary.Dispose();
            Assert.False(File.Exists(temporary.AbsolutePath));
            Assert.False(File.Exists(temporary.AbsolutePath + ".index"));
        }

        [Fact]
        public void AddSegment_ClampsSegmentsAndDropsEmptyOnes()
        {
            var stream = new ArchiveStreamInfo(StreamType.Video, 7, "Front", 100, 1000);
            Assert.True(stream.IsEmpty);
            Assert.Equal(100, stream.FirstSampleTime);

            stream.AddSegment(new ArchiveStreamSegmentInfo(1, "a.xpa", 0, 50, 500));
            stream.AddSegment(new ArchiveStreamSegmentInfo(2, "b.xpa", 0, 400, 450));
            stream.AddSegment(new ArchiveStreamSegmentInfo(3, "c.xpa", 0, 450, 1200));

            var segments = stream.Segments;
            Assert.Equal(2, segments.Length);
            Assert.Equal(100, segments[0].FirstSampleTime);
            Assert.Equal(501, segments[1].FirstSampleTime);
            Assert.Equal(1000, segments[1].LastSampleTime);
            Assert.Equal(100, stream.FirstSampleTime);
            Assert.Equal(1000, stream.LastSampleTime);
            Assert.False(stream.IsEmpty);
        }

        [Fact]
        public void Exceptions_TakeTheirTextsFromTheResources()
        {
            var id = Guid.NewGuid();
            var e = new ArchiveStorageException(null, "Lobby", id, "D:\\archives");

            Assert.Equal(
                "A kind of error has occurred when working on an archive" + Environment.NewLine +
                "Archive name: Lobby" + Environment.NewLine +
                "Unique identifier: " + id.ToString("D") + Environment.NewLine +
                "Storage: D:\\archives", e.Message);
        }
    }
}
