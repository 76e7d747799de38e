using System;
using System.Collections.Generic;

namespace Examples
{
    internal static class Program
    {
        private static readonly Dictionary<string, Func<string[], int>> Parts = new Dictionary<string, Func<string[], int>>
        {
            { "context", ClientContextExample.Run },
            { "storage", StorageExample.Run },
            { "persistence", PersistenceExample.Run },
            { "rights", UserRightsExample.Run },
            { "servers", ServersFileExample.Run },
            { "systems", SystemsExample.Run },
            { "taskdialog", TaskDialogExample.Run },
            { "osd", OSDEditorExample.Run },
            { "plugin", PluginExample.Run },
            { "equation", EquationExample.Run },
            { "telvirex", TelviRexExample.Run },
            { "files", FileUtilExample.Run },
            { "keyboard", KeyboardExample.Run },
        };

        private static int Main(string[] args)
        {
            Func<string[], int> run;
            if (args.Length == 0 || !Parts.TryGetValue(args[0], out run))
            {
                Console.Error.WriteLine("usage: Examples.exe <part> [arguments]; parts: " + string.Join(", ", Parts.Keys));
                return 2;
            }
            var rest = new string[args.Length - 1];
            Array.Copy(args, 1, rest, 0, rest.Length);
            return run(rest);
        }
    }
}
