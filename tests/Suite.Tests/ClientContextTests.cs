using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel.Design;
using System.Linq;
using Xunit;
using Zenvito.Client.Context;

namespace Suite.Tests
{
    public class ClientContextTests
    {
        private const string Hierarchy =
            "<?xml version=\"1.0\"?><groups><group key=\"site\"><group key=\"camera\"/></group></groups>";

        private sealed class Provider : IContextProvider
        {
            public readonly Dictionary<string, string[]> Names = new Dictionary<string, string[]>();
            public readonly Dictionary<string, object> Objects = new Dictionary<string, object>();
            public bool RemoveOnRefresh;
            public Action Refreshing = () => { };
            public IContextManager Manager { get; set; }
            public string[] SupportedKeys { get { return Names.Keys.ToArray(); } }
            public bool SupportsKey(string key) { return Names.ContainsKey(key); }
            public bool Refresh(IContextNode item) { Refreshing(); return RemoveOnRefresh; }

            public IContextNode[] GetContextNodes(IContextNode parent, string key)
            {
                return Names[key].Select(name =>
                {
                    object contextObject;
                    Objects.TryGetValue(name, out contextObject);
                    return (IContextNode)new ContextNode(key) { Name = name, ContextObject = contextObject };
                }).ToArray();
            }
        }

        private sealed class Generator : IGenerateContext
        {
            public List<IContextNode> Nodes = new List<IContextNode>();
            public IEnumerable<IContextNode> Context { get { return Nodes; } }
            public IEnumerable<IContextNode> SelectedContext { get { return Nodes; } }
            public event EventHandler ContextChanged { add { } remove { } }
            public event EventHandler SelectedContextChanged { add { } remove { } }
        }

        private sealed class Task : ContextTaskBase
        {
            public Func<string> Action;
            protected override string OnExecute(IContextManager context) { return Action(); }
        }

        private static XmlContextManager Build(Provider provider)
        {
            var manager = new XmlContextManager(Hierarchy);
            manager.AddContextProvider(provider);
            manager.Invalidate();
            return manager;
        }

        private static Provider SitesAndCameras()
        {
            var provider = new Provider();
            provider.Names["site"] = new[] { "North", "South" };
            provider.Names["camera"] = new[] { "Door", "Gate" };
            return provider;
        }

        [Fact]
        public void Invalidate_BuildsTheTreeFromTheHierarchyAndProviders()
        {
            var provider = SitesAndCameras();
            var manager = new XmlContextManager(Hierarchy);
            var changes = new List<ContextNodeEventArgs>();
            manager.ContextNodeChanged += (s, e) => changes.Add(e);
            manager.AddContextProvider(provider);
            manager.Invalidate();

            Assert.Same(manager, provider.Manager);
            Assert.Equal(new[] { "North", "South" }, manager.Items.Select(n => n.Name));
            var north = manager.Items[0];
            Assert.Equal(new[] { "Door", "Gate" }, north.Items.Select(n => n.Name));
            Assert.Same(north, north.Items[0].Parent);
            Assert.Equal(1, north.Items[0].Depth);
            Assert.Equal("site:North\\camera:Door\\", north.Items[0].Path);
            Assert.Single(changes);
            Assert.Null(changes[0].Item);

            // A second node with the same key and name moves the one already there.
            north.Items.Add(new ContextNode("camera") { Name = "Door" });
            Assert.Equal(new[] { "Gate", "Door" }, north.Items.Select(n => n.Name));
        }

        [Fact]
        public void Invalidate_ReadsTheHierarchyFromAFileAndKeepsMatchedNodes()
        {
            var file = System.IO.Path.GetTempFileName();
            System.IO.File.WriteAllText(file, Hierarchy);
            try
            {
                var provider = SitesAndCameras();
                var manager = new XmlContextManager(file);
                manager.AddContextProvider(provider);
                manager.Invalidate();
                var north = manager.Items[0];
                provider.Names["site"] = new[] { "North", "East" };
                manager.Invalidate();

                Assert.Same(north, manager.Items[0]);
                Assert.Equal(new[] { "North", "East" }, manager.Items.Select(n => n.Name));
            }
            finally
            {
                System.IO.File.Delete(file);
            }
        }

        [Fact]
        public void Invalidate_TakesChildrenFromAGeneratingNode()
        {
            var generator = new Generator();
            generator.Nodes.Add(new ContextNode("preset") { Name = "Home" });
            var provider = new Provider();
            provider.Names["site"] = new[] { "North" };
            provider.Objects["North"] = generator;
            var manager = Build(provider);

            Assert.Equal(new[] { "Home" }, manager.Items[0].Items.Select(n => n.Name));
        }

        [Fact]
        public void InvalidateNode_RebuildsOrRemovesTheBranch()
        {
            var provider = SitesAndCameras();
            var manager = Build(provider);
            var north = manager.Items[0];
            IContextNode changed = null;
            manager.ContextNodeChanged += (s, e) => changed = e.Item;

            provider.Names["camera"] = new[] { "Yard" };
            manager.Invalidate(north);
            Assert.Same(north, changed);
            Assert.Equal(new[] { "Yard" }, north.Items.Select(n => n.Name));

            provider.RemoveOnRefresh = true;
            var door = manager.Items[1].Items[0];
            manager.Invalidate(north);
            Assert.Equal(new[] { "South" }, manager.Items.Select(n => n.Name));
            Assert.Null(north.Parent);
            Assert.Equal("Door", door.Name);
        }

        [Fact]
        public void Invalidate_AskedForDuringABranchRefreshRunsAfterIt()
        {
            var provider = SitesAndCameras();
            var manager = new XmlContextManager(Hierarchy);
            manager.AddContextProvider(provider);
            Exception failure = null;
            provider.Refreshing = () =>
            {
                var other = new System.Threading.Thread(() =>
                {
                    try { manager.Invalidate(); }
                    catch (Exception e) { failure = e; }
                });
                other.Start();
                other.Join();
            };

            manager.Invalidate(new ContextNode("site") { Name = "North" });
            Assert.Null(failure);
            Assert.Equal(new[] { "North", "South" }, manager.Items.Select(n => n.Name));
        }

        [Fact]
        public void SetSelectedItems_FollowsTheSelectionType()
        {
            var manager = Build(SitesAndCameras());
            var north = manager.Items[0];
            var south = manager.Items[1];
            int events = 0;
            manager.SelectedItemsChanged += (s, e) => events++;

            manager.SetSelectedItems(new[] { north }, SelectionTypes.Add);
            manager.SetSelectedItems(new[] { north }, SelectionTypes.Click);
            Assert.Equal(new[] { north }, manager.SelectedItems);
            Assert.Null(north.Parent);

            manager.SetSelectedItems(new[] { north, south }, SelectionTypes.Toggle);
            Assert.Equal(new[] { south }, manager.SelectedItems);

            manager.SetSelectedItems(new[] { south }, SelectionTypes.Remove);
            Assert.Empty(manager.SelectedItems);

            manager.SetSelectedItems(new[] { north, south, north }, SelectionTypes.Replace);
            Assert.Equal(new[] { north, south }, manager.SelectedItems);
            manager.SetSelectedItems(new[] { south }, SelectionTypes.Auto);
            Assert.Equal(new[] { south }, manager.SelectedItems);
            Assert.Equal(6, events);
        }

        [Fact]
        public void SelectedItems_KeepsItsIndexAfterARename()
        {
            var manager = Build(SitesAndCameras());
            var north = manager.Items[0];
            manager.SetSelectedItems(new[] { north }, SelectionTypes.Add);
            north.Name = "Renamed";

            manager.SetSelectedItems(new[] { new ContextNode("site") { Name = "North" } }, SelectionTypes.Add);
            Assert.Equal(2, manager.SelectedItems.Count);
        }

        [Fact]
        public void FindItems_FindsEveryNodeOfTheObject()
        {
            var camera = new object();
            var provider = SitesAndCameras();
            provider.Objects["Gate"] = camera;
            var manager = Build(provider);

            var found = manager.FindItems(camera);
            Assert.Equal(new[] { "site:North\\camera:Gate\\", "site:South\\camera:Gate\\" }, found.Select(n => n.Path));
        }

        [Fact]
        public void Execute_ReturnsTheResultOrTheFailureText()
        {
            var manager = new XmlContextManager(Hierarchy);
            var task = new Task { Name = "Export", Action = () => "done" };
            int changes = 0;
            task.IsExecutingChanged += (s, e) => changes++;
            Assert.Equal("done", task.Execute(manager));
            Assert.Equal(2, changes);

            task.Action = () => { throw new InvalidOperationException("no disk"); };
            Assert.Equal("Export failed. no disk", task.Execute(manager));
            Assert.False(task.IsExecuting);
        }
    }
}
