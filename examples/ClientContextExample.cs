using System;
using System.Linq;
using Zenvito.Client.Context;

namespace Examples
{
    // 014: a context tree over a small key hierarchy, filled by a provider of the caller's own.
    internal static class ClientContextExample
    {
        private const string Hierarchy =
            "<?xml version=\"1.0\"?><groups><group key=\"site\"><group key=\"camera\"/></group></groups>";

        private sealed class SiteProvider : IContextProvider
        {
            public IContextManager Manager { get; set; }
            public string[] SupportedKeys { get { return new[] { "site", "camera" }; } }
            public bool SupportsKey(string key) { return SupportedKeys.Contains(key); }
            public bool Refresh(IContextNode item) { return false; }

            public IContextNode[] GetContextNodes(IContextNode parent, string key)
            {
                var names = key == "site" ? new[] { "North", "South" } : new[] { "Door", "Gate" };
                return names.Select(name => (IContextNode)new ContextNode(key) { Name = name }).ToArray();
            }
        }

        public static int Run(string[] args)
        {
            var manager = new XmlContextManager(args.Length > 0 ? args[0] : Hierarchy);
            manager.AddContextProvider(new SiteProvider());
            manager.Invalidate();
            foreach (var node in manager.Items)
                Print(node);
            return 0;
        }

        private static void Print(IContextNode node)
        {
            Console.WriteLine(new string(' ', node.Depth * 2) + node.Key + ": " + node.Name);
            foreach (var child in node.Items)
                Print(child);
        }
    }
}
