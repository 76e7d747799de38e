using System;
using System.Xml;
using Zenvito.Common.Persistence;

namespace Examples
{
    // 015: load a local cache file through LocalCache and print it upgraded to the current version.
    internal static class PersistenceExample
    {
        public static int Run(string[] args)
        {
            if (args.Length == 0)
            {
                Console.Error.WriteLine("usage: persistence <cache file>");
                return 2;
            }
            LocalCache.FileName = args[0];
            var document = new XmlDocument();
            using (var reader = LocalCache.Load())
                document.Load(reader);
            Console.WriteLine(document.DocumentElement.OuterXml);
            return 0;
        }
    }
}
