using System;
using System.Collections.Generic;
using System.IO;
using Zenvito.Archiving.Contracts;
using Zenvito.Archiving.Storage;

namespace Examples
{
    // 011: analyse an archive data file against the streams configured for it
    // (arguments: <data file> [video:<name>|audio:<name> ...]).
    internal static class StorageExample
    {
        public static int Run(string[] args)
        {
            if (args.Length == 0)
            {
                Console.Error.WriteLine("usage: storage <data file> [video:<name>|audio:<name> ...]");
                return 2;
            }
            var settings = new List<StreamSettings>();
            for (int i = 1; i < args.Length; i++)
            {
                var parts = args[i].Split(new[] { ':' }, 2);
                StreamSettings stream = parts[0] == "audio" ? (StreamSettings)new AudioStreamSettings() : new VideoStreamSettings();
                stream.StreamNumber = i;
                stream.Name = parts[1];
                settings.Add(stream);
            }
            string path = Path.GetFullPath(args[0]);
            using (var file = new ArchiveDataFile(Path.GetDirectoryName(path), Path.GetFileName(path), settings.ToArray()))
            {
                try
                {
                    file.Analyze();
                }
                catch (ArchiveStorageException e)
                {
                    Console.Error.WriteLine(e.Message);
                    return 1;
                }
                Console.WriteLine("size {0}, samples {1}, times {2} to {3}", file.Size, file.TotalSamples, file.MinimumSampleTime, file.MaximumSampleTime);
                for (int i = 0; i < file.StreamCount; i++)
                    Console.WriteLine("stream {0} {1} ({2}): {3} to {4}", file.GetStreamNumber(i), file.GetStreamName(i), file.GetStreamType(i),
                        file.GetStreamMinimumSampleTime(i), file.GetStreamMaximumSampleTime(i));
            }
            return 0;
        }
    }
}
