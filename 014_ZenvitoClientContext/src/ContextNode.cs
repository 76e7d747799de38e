/*
 * A tree node that carries a key, name, display text, image, tags and an attached object, and
 * raises property-change notifications when these change. Parent links let Depth and Path be
 * computed by walking up to the root, and Items lazily creates a child collection owned by this
 * node. Equality and hash codes come from Path, so distinct instances with the same chain of keys
 * and names compare equal. FindItems walks the subtree, matching nodes by reference to their
 * attached object.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;

namespace Zenvito.Client.Context
{
    public class ContextNode : IContextNode, INotifyPropertyChanged, IComparable<IContextNode>
    {
        /// <summary>
        /// Value stored into Image when null is assigned, so Image stays null only until its first
        /// assignment.
        /// </summary>
        private const string NullImage = "pack://application:,,,/Zenvito.Client.Context;component/NullImage.png";
        
        public ContextNode(string key)
        {
            _key = key;
        }

        private IContextNode _parent;
        public IContextNode Parent
        {
            get { return _parent; }
            set
            {
                // Path and Depth are also announced because both are derived by walking the parent
                // chain.
                if (!ReferenceEquals(Parent, value))
                {
                    _parent = value;
                    OnPropertyChanged("Parent");
                    OnPropertyChanged("Path");
                    OnPropertyChanged("Depth");
                }
            }
        }
         
        public int CompareTo(IContextNode obj)
        {
            // Orders by the effective Text, with culture-sensitive string comparison; a null
            // argument throws when its Text is read.
            return Text.CompareTo(obj.Text);
        }

        private ContextNodeCollection _items;
        public ContextNodeCollection Items
        {
            get
            {
                if (_items == null)
                {
                    // Created on first access and given this node as owner, so a node with no
                    // children never allocates a collection.
                    _items = new ContextNodeCollection(this);
                }
                return _items;
            }
        }

        public int Depth
        {
            get
            {
                // Counts ancestors, not nodes: a root gives 0 and a grandchild gives 2.
                int level = 0;
                IContextNode node = Parent;
                while (node != null)
                {
                    level++;
                    node = node.Parent;
                }
                return level;
            }
        }

        private object _contextObject;
        public object ContextObject
        {
            get { return _contextObject; }
            set
            {
                if (!ReferenceEquals(ContextObject, value))
                {
                    _contextObject = value;
                    OnPropertyChanged("ContextObject");
                    // Text is only reported when no explicit text is set, because only then does
                    // Text derive from the object.
                    if (string.IsNullOrEmpty(_text))
                    {
                        OnPropertyChanged("Text");
                    }
                }
            }
        }

        private string _name;
        public string Name
        {
            get { return _name; }
            set {
                // String.Compare accepts nulls, so assigning null over null raises no event.
                if (String.Compare(Name, value) != 0)
                {
                    _name = value;
                    OnPropertyChanged("Name");
                    OnPropertyChanged("Path");
                }
            }
        }

        private string _text;
        public string Text
        {
            get {
                // An empty explicit text counts as unset, so Text falls back to the object's
                // ToString and then to Key.
                if (!string.IsNullOrEmpty(_text))
                {
                    return _text;
                }
                object obj = ContextObject;
                if (obj != null)
                {
                    return obj.ToString();
                } 
                return Key;
            }
            set {
                if (String.Compare(Text, value) != 0)
                {
                    _text = value;
                    OnPropertyChanged("Text");
                }
            }
        }
        public Sources.Core.NaturalSortString SortText
        {
            get { return (Sources.Core.NaturalSortString)Text; }
        }

        private string _image;
        public string Image
        {
            get { return _image; }
            set {
                // Assigning null when the stored value is already the null image still compares
                // unequal, so the event is raised again.
                if (String.Compare(Image, value) != 0)
                {
                    if (value == null)
                    {
                        _image = ContextNode.NullImage;
                    }
                    else
                    {
                        _image = value;
                    }
                    OnPropertyChanged("Image");
                }
            }
        }

        private Dictionary<string, object> _tags;
        public IDictionary<string, object> Tags
        {
            get
            {
                if (_tags == null)
                {
                    _tags = new Dictionary<string, object>();
                }
                return _tags;
            }
        }

        private readonly string _key;
        public string Key
        {
            get { return _key; }
        }

        public string Path
        {
            get
            {
                StringBuilder path = new StringBuilder();
                IContextNode node = this;
                while (node != null)
                {
                    // Each ancestor is prepended, giving root-first order; a root with key "a" and
                    // name "x" and a child with key "b" and a null name gives "a:x\b:\".
                    path.Insert(0, string.Format("{0}:{1}\\", node.Key, node.Name));
                    node = node.Parent;
                }
                return path.ToString();
            }
        }

        public IContextNode[] FindItems(object contextObject)
        {
            List<IContextNode> nodes = new List<IContextNode>();
            this.FindItems(contextObject, nodes);
            return nodes.ToArray();
        }

        internal void FindItems(object contextObject, IList<IContextNode> nodes)
        {
            // A null result list makes the search a silent no-op.
            if (nodes == null)
                return;

            // Does the item correspond to the search criteria
            if (ReferenceEquals(contextObject, ContextObject))
            {
                nodes.Add(this);
            }
            // Recurse the children
            foreach (ContextNode item in Items)
            {
                item.FindItems(contextObject, nodes);
            }
        }

        public bool IsAncestor(IContextNode node)
        {
            if (node == null)
            {
                return false;
            }
            // Starts at Parent, so a node is never its own ancestor; matching uses Equals, which
            // for ContextNode compares paths.
            IContextNode n = Parent;
            while (n != null)
            {
                if (object.Equals(n, node))
                {
                    return true;
                }
                else
                {
                    n = n.Parent;
                }
            }
            return false;
        }

        public event PropertyChangedEventHandler PropertyChanged;
        protected void OnPropertyChanged(string propertyName)
        {
            // Copying to a local keeps a handler removed between the null check and the call from
            // causing a null invocation.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        public override int GetHashCode()
        {
            // Changing Name or Parent changes Path and therefore this hash, so a node used as a
            // key in a hashed collection should not be renamed or moved.
            return Path.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            if (obj is IContextNode)
            {
                IContextNode node = obj as IContextNode;
                // Any IContextNode with an equal Path is equal, regardless of key, text or
                // attached object differences elsewhere.
                return Path.Equals(node.Path);
            }
            return false;
        }

        public override string ToString()
        {
            // Returns the effective Text, including its fallbacks.
            return Text;
        }
    }
}
