using System;
using solleVanFile;

namespace Examples
{
    // 012: list the systems of a servers INI file.
    internal static class ServersFileExample
    {
        public static int Run(string[] args)
        {
            if (args.Length == 0)
            {
                Console.Error.WriteLine("usage: servers <servers INI file>");
                return 2;
            }
            var servers = new dsServerFile();
            servers.ReadFile(args[0], false, "", "", "");
            foreach (dsiSystem system in servers)
                Console.WriteLine("{0} {1} at {2} ({3}), refresh {4}s{5}", system.SystemID, system.SystemName, system.TCPIPAddress,
                    system.NetworkName, system.RefreshInterval, system.AutoConnect ? ", connects at start" : "");
            return 0;
        }
    }
}
