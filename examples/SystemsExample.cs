using System;
using System.IO;
using Microsoft.Win32;
using solleVan;

namespace Examples
{
    // 005: open the servers file with dsSystems.OpenFile and list each system's name and address.
    internal static class SystemsExample
    {
        public static int Run(string[] args)
        {
            if (args.Length == 0)
            {
                Console.Error.WriteLine("usage: systems <servers INI file>");
                return 2;
            }
            // OpenFile finds the servers file where the client keeps its name: in the registry.
            Registry.SetValue(@"HKEY_LOCAL_MACHINE\SOFTWARE\Zenvito Technologies, Inc.\DigitalSENTRY", "ServersFile", Path.GetFullPath(args[0]));
            var systems = new dsSystems();
            systems.OpenFile("", "", Path.GetDirectoryName(Path.GetFullPath(args[0])));
            foreach (dsSystem system in systems)
                Console.WriteLine("{0}: {1}", system.SystemName, system.TCPIPAddress);
            return 0;
        }
    }
}
