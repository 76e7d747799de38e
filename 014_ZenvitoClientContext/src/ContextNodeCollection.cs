/*
 * An observable child list (of a node, of the top level or of a selection) that also indexes its
 * members by "Key:Name", so no two members share that pair. Inserting, removing and setting keep
 * the index, each node's Parent and a weak listener on the node's Name in step, and a Name change
 * re-keys the node. ReplaceItems and DeferChangeEvent batch changes into one Reset notification.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Windows;

namespace Zenvito.Client.Context
{
    public sealed class ContextNodeCollection : ObservableCollection<IContextNode>, IWeakEventListener
    {
        private readonly ContextNode _owner;
        private readonly Dictionary<string, IContextNode> _nodes;
        /// <summary>
        /// Shared sentinel owner created on first use; collections owned by it never set a node's
        /// Parent and accept nodes that already have one.
        /// </summary>
        internal static ContextNode _nullOwner;
        internal static ContextNode NullOwner { get { 
            if(_nullOwner == null)
                _nullOwner = new ContextNode(null);
            return _nullOwner; } }

        internal ContextNodeCollection(ContextNode owner)
        {
            _owner = owner;
            _nodes = new Dictionary<string, IContextNode>();
        }

        public IContextNode Owner { get { return _owner; } }

        /// <summary>
        /// Syncs to items under deferred notification. Example: current [A, B], items [B, C]: A is
        /// removed, B stays where it is, C is appended, and one Reset is raised. Among incoming
        /// items with the same key the first wins, and a member is kept only if it is that same
        /// instance.
        /// </summary>
        public void ReplaceItems(IEnumerable<IContextNode> items)
        {
            using (DeferChangeEvent())
            {
                var dictionary = new Dictionary<string, IContextNode>();
                foreach (var item in items)
                {
                    var key = CreateKey(item);
                    if (!dictionary.ContainsKey(key))
                        dictionary.Add(CreateKey(item), item);
                }
                for (int i = 0; i < Count; i++)
                {
                    IContextNode test = null;
                    IContextNode node = this[i];
                    var key = CreateKey(node);
                    if (!dictionary.TryGetValue(key, out test) || !ReferenceEquals(node, test))
                        RemoveAt(i--);
                }
                foreach (var i in dictionary)
                {
                    IContextNode node = null;
                    // Only items not already stored under their key as the same instance are
                    // added.
                    if (!_nodes.TryGetValue(i.Key, out node) || !ReferenceEquals(i.Value, node))
                        Add(i.Value);
                }
            }
        }

        /// <summary>
        /// Each member is detached first so Parents and the key index are reset before the list
        /// empties.
        /// </summary>
        protected override void ClearItems()
        {
            foreach (var i in this)
                Detach(i);
            base.ClearItems();
        }

        protected override void InsertItem(int index, IContextNode item)
        {
            if (item == null)
                throw new ArgumentNullException("item");
            // Ordinary collections accept only nodes with no parent.
            if (!ReferenceEquals(Owner, NullOwner) && item.Parent != null)
                throw new InvalidOperationException(
                    string.Format("Context node {0} already belongs to {1}. You must remove it from {1} before adding it to {2}",
                    item.Name,
                    item.Parent,
                    Owner));

            IContextNode existing;
            // A node whose key is already present makes the existing member move to index instead
            // of being inserted again, and an index at the end is clamped to the last slot.
            // Example: [A, B] with a node keyed like A added at index 2 moves A to index 1, giving
            // [B, A].
            if (_nodes.TryGetValue(CreateKey(item), out existing))
            {
                int i = IndexOf(existing);
                if (index == Count)
                    index = Count - 1;
                if (i != index && index < Count)
                    MoveItem(i, index);
            }
            else
            {
                Attach(item);
                base.InsertItem(index, item);
            }
        }

        protected override void RemoveItem(int index)
        {
            Detach(this[index]);
            base.RemoveItem(index);
        }

        /// <summary>
        /// The new node's key must not belong to another member, since Attach adds it to the index.
        /// </summary>
        protected override void SetItem(int index, IContextNode item)
        {
            Detach(this[index]);
            base.SetItem(index, item);
            Attach(this[index]);
        }

        /// <summary>
        /// For example, key "file" and name "a" give "file:a".
        /// </summary>
        private string CreateKey(IContextNode node)
        {
            return string.Format("{0}:{1}", node.Key, node.Name);
        }

        private void Attach(IContextNode node)
        {
            var treeNode = (ContextNode)node;
            if (!ReferenceEquals(Owner, NullOwner))
                treeNode.Parent = Owner;

            // The weak subscription means the node's event does not keep this collection alive.
            PropertyChangedEventManager.AddListener(treeNode, this, "Name");
            _nodes.Add(CreateKey(node), treeNode);
        }

        private void Detach(IContextNode node)
        {
            var treeNode = (ContextNode)node;
            if (!ReferenceEquals(Owner, NullOwner))
                treeNode.Parent = null;

            PropertyChangedEventManager.RemoveListener(treeNode, this, "Name");
            _nodes.Remove(CreateKey(node));
        }

        /// <summary>
        /// On a Name change, the entry holding this node under its old key is dropped and the node
        /// is stored under the key from its new name; removing before adding replaces any other
        /// node already indexed under that key.
        /// </summary>
        bool IWeakEventListener.ReceiveWeakEvent(Type managerType, object sender, EventArgs e)
        {
            var node = sender as ContextNode;
            string nodeKey = null;
            if (node != null)
            {
                foreach (var i in _nodes)
                {
                    if (ReferenceEquals(node, i.Value))
                    {
                        nodeKey = i.Key;
                        break;
                    }
                }
                IContextNode test = null;
                if (nodeKey != null && _nodes.TryGetValue(nodeKey, out test))
                {
                    if (ReferenceEquals(test, node))
                        _nodes.Remove(nodeKey);
                }

                {
                    var key = CreateKey(node);
                    _nodes.Remove(key);
                    _nodes.Add(key, node);
                }
            }
            return true;
        }
        #region Defer changes
        /// <summary>
        /// Returns a scope: while it is open, change notifications are held back, and disposing the
        /// outermost scope raises one Reset if anything changed. Disposing a nested scope does
        /// nothing.
        /// </summary>
        public IDisposable DeferChangeEvent()
        {
            return new DeferAction(this);
        }

        private void FlushChanges()
        {
            if (HasDeferredChanges && !IsDeferring)
            {
                HasDeferredChanges = false;
                OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
            }
        }

        public bool IsDeferring { get; private set; }
        public bool HasDeferredChanges { get; private set; }

        protected override void OnCollectionChanged(NotifyCollectionChangedEventArgs e)
        {
            if (IsDeferring)
                HasDeferredChanges = true;
            else
                base.OnCollectionChanged(e);
        }
        #endregion

        private class DeferAction : IDisposable
        {
            /// <summary>
            /// Only the scope that turns deferral on gets a dispose action.
            /// </summary>
            public DeferAction(ContextNodeCollection collection)
            {
                if (!collection.IsDeferring)
                {
                    collection.IsDeferring = true;
                    DisposeAction = (o) =>
                    {
                        collection.IsDeferring = false;
                        collection.FlushChanges();
                    };
                }
            }
            private Action<object> DisposeAction { get; set; }

            public void Dispose()
            {
                if (DisposeAction != null)
                    DisposeAction(null);
            }
        }
    }
}
