/*
 * Keeps a tree of context nodes in step with registered providers and tracks a separate selection.
 * A full rebuild walks down from the top level. At each level GetNextKeys names the keys whose
 * nodes belong there, every provider that supports a key supplies candidates, and these are merged
 * into the existing children: matched nodes are updated in place and unmatched ones are detached,
 * then blanked after the change event. A node whose context object generates context is refilled
 * from that generator instead. The provider list also serves as the lock that serializes rebuilds,
 * and a request id pair plus a cancel flag let a request made during a rebuild stop it and cause
 * one more pass.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Linq;
using System.Collections.Specialized;
using System.Threading;
using System.Globalization;

namespace Zenvito.Client.Context
{
    public abstract class ContextManagerBase : IContextManager
    {
        /// <summary>
        /// The list object is also the monitor that both Invalidate overloads and provider
        /// registration lock on.
        /// </summary>
        private List<IContextProvider> _providers;

        /// <summary>
        /// Cancel flag of the full rebuild now running; a caller that can't get the lock sets it so
        /// the pass stops early.
        /// </summary>
        private CancellationToken _token;
        private readonly object _invalidationLock = new object();
        /// <summary>
        /// Set to _invalidateId when a full pass starts, so any difference afterwards means another
        /// pass is owed.
        /// </summary>
        private int _lastInvalidateId;
        /// <summary>
        /// Incremented by each full Invalidate call that found the lock held.
        /// </summary>
        private int _invalidateId;

        /// <summary>
        /// Returns the keys of the nodes that belong directly under item, where null item means the
        /// top level; returning null yields no candidates, so every existing child at that level is
        /// removed.
        /// </summary>
        protected abstract string[] GetNextKeys(IContextNode item);

        protected ContextManagerBase()
        {
            _providers = new List<IContextProvider>();
            // Top-level nodes get a null Parent; SelectedItems uses the NullOwner sentinel, so it
            // neither reparents nodes nor rejects nodes already in the tree.
            Items = new ContextNodeCollection(null);
            SelectedItems = new ContextNodeCollection(ContextNodeCollection.NullOwner);
            SelectedItems.CollectionChanged += OnSelectedItemsChanged;

            // The creating thread's UI culture is applied later to whichever thread rebuilds, so
            // providers build text under one culture.
            Culture = Thread.CurrentThread.CurrentUICulture;
        }

        public CultureInfo Culture { get; set; }
        public string Name { get; set; }
        public ContextNodeCollection Items { get; private set; }
        public ContextNodeCollection SelectedItems { get; private set; }

        /// <summary>
        /// Click and Add add only missing nodes, Remove drops them, Toggle flips each one
        /// (selection {A} toggled with [A, B] gives {B}), and Replace and Auto go through
        /// ReplaceItems, which raises at most one Reset; any other value leaves the selection as it
        /// is.
        /// </summary>
        public void SetSelectedItems(IEnumerable<IContextNode> items, SelectionTypes selectionType)
        {
            switch (selectionType)
            {
                case SelectionTypes.Click:
                case SelectionTypes.Add:
                    foreach (var i in items)
                        if (!SelectedItems.Contains(i))
                            SelectedItems.Add(i);
                    break;
                case SelectionTypes.Remove:
                    foreach (var i in items)
                        SelectedItems.Remove(i);
                    break;
                case SelectionTypes.Toggle:
                    foreach (var i in items)
                        if (SelectedItems.Contains(i))
                            SelectedItems.Remove(i);
                        else
                            SelectedItems.Add(i);
                    break;
                case SelectionTypes.Replace:
                case SelectionTypes.Auto:
                    SelectedItems.ReplaceItems(items);
                    break;
            }
        }

        public IContextNode[] FindItems(object contextObject)
        {
            var result = new List<IContextNode>();
            // Each top-level node is cast to the concrete ContextNode and adds its matches to the
            // one shared list.
            foreach (ContextNode i in Items)
                i.FindItems(contextObject, result);
            return result.ToArray();
        }

        /// <summary>
        /// Full rebuild. If the provider lock comes free within 10 ms, this thread runs the pass;
        /// otherwise it bumps the request id and cancels the running pass. The loop repeats while
        /// the id changed during a pass, so requests that overlap collapse into one trailing pass.
        /// </summary>
        public void Invalidate()
        {
            do
            {
                bool tryEntered = false;
                try
                {
                    tryEntered = Monitor.TryEnter(_providers, 10);
                    if (tryEntered)
                    {
                        lock (_invalidationLock)
                        {
                            // Marking the id as handled and creating a fresh token happen under
                            // the lock that waiting callers use to bump and cancel, so no request
                            // falls between the two.
                            _lastInvalidateId = _invalidateId;
                            _token = new CancellationToken();
                        }
                        InvalidateInternal(_token);
                    }
                    else
                    {
                        lock (_invalidationLock)
                        {
                            _invalidateId++;
                            if (_token != null)
                                _token.Cancel();
                        }
                        // If the holder has already let go, it may have missed the new id, so
                        // run the pass here; otherwise the holder sees the id when it releases.
                        tryEntered = Monitor.TryEnter(_providers);
                        if (!tryEntered)
                            break;
                    }
                }
                finally
                {
                    // In the else branch the second TryEnter may have taken the monitor; it is
                    // released here and the loop condition then sends this thread back to run the
                    // owed pass.
                    if (tryEntered)
                        Monitor.Exit(_providers);
                }
            }
            while (_lastInvalidateId != _invalidateId);
        }

        /// <summary>
        /// Rebuilds from the top, raises ContextNodeChanged with a null node for a whole-tree
        /// change, and only then blanks removed nodes; errors are written to the console and
        /// rethrown, so a failed build skips both the event and the cleanup.
        /// </summary>
        private void InvalidateInternal(CancellationToken token)
        {
            var removedNodes = new List<IContextNode>();
            try
            {
                Thread.CurrentThread.CurrentUICulture = Culture;
                BuildSubTree(null, removedNodes, token);
            }
            catch (Exception ex)
            {
                Console.WriteLine("ContextManagerBase::Invalidate: Exception at BuildSubTree: {0}", ex.Message);
                throw;
            }
            try
            {
                OnContextNodeChanged(null);

                DestroyItems(removedNodes);
            }
            catch (Exception ex)
            {
                Console.WriteLine("ContextManagerBase::OnContextNodeChanged: Exception at BuildSubTree: {0}", ex.Message);
                throw;
            }
        }

        /// <summary>
        /// Refresh of one node. The first provider that supports its key decides: Refresh returning
        /// true removes the node with its subtree, false (or no supporting provider) rebuilds only
        /// below it. A null item falls back to the full rebuild.
        /// </summary>
        public void Invalidate(IContextNode item)
        {
            if (item == null)
            {
                Invalidate();
                return;
            }

            Thread.CurrentThread.CurrentUICulture = Culture;
            var originalItem = item;
            var removedNodes = new List<IContextNode>();

            lock (_providers)
            {
                bool ret = false;
                foreach (var provider in _providers)
                {
                    if (provider.SupportsKey(item.Key))
                    {
                        ret = provider.Refresh(item);
                        break;
                    }
                }
                // A token nobody else holds, so a full Invalidate arriving meanwhile can't cancel
                // this pass; it only bumps the id checked at the end.
                var token = new CancellationToken();
                if (ret)
                {
                    removedNodes.Add(item);
                    RemoveSubTree(item.Items, removedNodes, token);
                    if (item.Parent != null)
                        item.Parent.Items.Remove(item);
                    else
                        Items.Remove(item);
                }
                else
                    BuildSubTree(item, removedNodes, token);
            }

            try
            {
                OnContextNodeChanged(originalItem);

                DestroyItems(removedNodes);
            }
            catch (Exception ex)
            {
                Console.WriteLine("ContextManagerBase::OnContextNodeChanged: Exception at BuildSubTree: {0}", ex.Message);
                throw;
            }

            // A full rebuild requested while this method held the lock did not run, so it runs
            // here.
            if (_lastInvalidateId != _invalidateId)
                Invalidate();
        }

        /// <summary>
        /// Merges one level, then recurses. Example: children [X, Y] and candidates [Y2, Z], where
        /// Y2 matches Y. X and its subtree are recorded as removed; Y takes Y2's ContextObject,
        /// Text and Image and is rebuilt below; Z is appended and built.
        /// </summary>
        private void BuildSubTree(IContextNode pContextNode, IList<IContextNode> removedNodes, CancellationToken token)
        {
            if (token.IsCancelled)
                return;

            ContextNodeCollection items = Items;
            if (pContextNode != null)
            {
                items = pContextNode.Items;
                // Generated context: the children are cleared and refilled from the generator.
                // Because the owner's context object is IGenerateContext, RemoveSubTree only
                // clears and records nothing, so these nodes are never blanked.
                if (pContextNode.ContextObject is IGenerateContext)
                {
                    var generate = pContextNode.ContextObject as IGenerateContext;
                    var newCollection = generate.Context;
                    var existingItems = new List<IContextNode>(items);
                    foreach (var i in newCollection)
                        if (existingItems.Contains(i))
                            existingItems.Remove(i);

                    RemoveSubTree(items, existingItems, token);

                    foreach (var i in newCollection)
                        if (i != null && i.Parent != pContextNode)
                            items.Add(i);
                    return;
                }
            }

            var keys = GetNextKeys(pContextNode);
            var tempList = new List<IContextNode>();
            IContextNode[] result = null;
            // Checked again so a cancel that arrives during GetNextKeys stops the pass before
            // providers are queried.
            if (token.IsCancelled)
                return;

            if (keys != null)
            {
                foreach (var key in keys)
                {
                    // Every provider that supports a key contributes, so two providers for one key
                    // both add their nodes.
                    foreach (var i in _providers)
                        if (i.SupportsKey(key))
                        {
                            result = i.GetContextNodes(pContextNode, key);
                            if (result != null && result.Length > 0)
                                tempList.AddRange(result);
                        }
                }
            }
            for (int i = 0; i < items.Count; i++)
            {
                var node = items[i];
                // At the top level a candidate matches by Equals; below it, a candidate matches
                // when the parent's Path followed by the candidate's Path equals the node's Path.
                int j = tempList.FindIndex((existingNode) =>
                {
                    if(node.Parent == null)
                        return object.Equals(node, existingNode);
                    return string.Equals(node.Parent.Path + existingNode.Path, node.Path);
                });
                if (j < 0)
                {
                    RemoveSubTree(node.Items, removedNodes, token);
                    removedNodes.Add(node);
                    // Stepping the index back keeps the loop on the node that shifted into this
                    // slot.
                    items.RemoveAt(i--);
                }
                else
                {
                    node.ContextObject = tempList[j].ContextObject;
                    node.Text = tempList[j].Text;
                    node.Image = tempList[j].Image;
                    // Removing the matched candidate means each candidate matches at most once and
                    // only new ones are left.
                    tempList.RemoveAt(j);
                    BuildSubTree(node, removedNodes, token);
                }
            }
            // New nodes are added before their subtree is built, so they already have a Parent
            // when GetNextKeys walks up from them.
            foreach (var i in tempList)
            {
                items.Add(i);
                BuildSubTree(i, removedNodes, token);
            }
        }

        /// <summary>
        /// One-way cancel flag shared between the rebuilding thread and callers of Invalidate; it
        /// can't be reset.
        /// </summary>
        private class CancellationToken
        {
            public bool IsCancelled { get; private set; }
            public void Cancel()
            {
                IsCancelled = true;
            }
        }

        /// <summary>
        /// Runs after the ContextNodeChanged handlers, blanking each removed node's data and tags,
        /// then empties the list.
        /// </summary>
        private void DestroyItems(IList<IContextNode> nodes)
        {
            if (nodes == null)
                return;
            foreach (var i in nodes)
            {
                if (i != null)
                {
                    i.ContextObject = null;
                    i.Image = null;
                    i.Text = null;
                    i.Tags.Clear();
                }
            }
            nodes.Clear();
        }

        /// <summary>
        /// Records every node below items, each parent before its children, then clears the
        /// collection. Children of a node whose context object is IGenerateContext are cleared but
        /// not recorded.
        /// </summary>
        private void RemoveSubTree(ContextNodeCollection items, IList<IContextNode> removedNodes, CancellationToken token)
        {
            if (items == null || token.IsCancelled)
                return;
            var ownerNode = items.Owner;
            if (ownerNode == null || !(ownerNode.ContextObject is IGenerateContext))
            {
                foreach (var i in items)
                {
                    removedNodes.Add(i);
                    RemoveSubTree(i.Items, removedNodes, token);
                }
            }
            items.Clear();
        }

        /// <summary>
        /// A provider already in the list is ignored; Manager is set under the provider lock, so no
        /// rebuild sees a half-registered provider.
        /// </summary>
        public void AddContextProvider(IContextProvider contextProvider)
        {
            if (contextProvider == null)
                return;
            if (_providers == null)
                _providers = new List<IContextProvider>();
            lock (_providers)
            {
                if (_providers.Contains(contextProvider))
                    return;
                contextProvider.Manager = this;
                _providers.Add(contextProvider);
            }
        }

        public void RemoveContextProvider(IContextProvider contextProvider)
        {
            if (contextProvider == null)
                return;
            // Manager is cleared even for a provider that was never added.
            contextProvider.Manager = null;
            lock (_providers)
                _providers.Remove(contextProvider);
        }

        public override string ToString()
        {
            return this.Name;
        }

        public event EventHandler<ContextNodeEventArgs> ContextNodeChanged;
        public event NotifyCollectionChangedEventHandler SelectedItemsChanged;

        protected void OnContextNodeChanged(IContextNode node)
        {
            if (ContextNodeChanged != null)
                ContextNodeChanged(this, new ContextNodeEventArgs(node));
        }

        protected void OnSelectedItemsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (SelectedItemsChanged != null)
                SelectedItemsChanged(this, e);
        }

        /// <summary>
        /// Builds one indented line per node, "   |" for each depth level, then "-" if it has
        /// children or "*" for a leaf, then recurses into the children.
        /// </summary>
        private void PrintTree(IContextNode item)
        {

            var tabs = "";
            for (int i = 0; i < item.Depth; i++)
            {
                tabs += "   |";
            }
            if (item.Items.Count > 0)
                tabs += "   -";
            else
                tabs += "   *";
            tabs += string.Format(" {0}", item.ToString());

            foreach (var i in item.Items)
                PrintTree(i);
        }
    }
}
