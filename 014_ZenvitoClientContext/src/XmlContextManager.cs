/*
 * Context manager whose tree shape comes from XML: nested "group" elements, each with a "key"
 * attribute, form a key hierarchy under an unkeyed root. GetNextKeys follows a node's chain of
 * keys down that hierarchy and returns the keys of the matching group's children, so at each level
 * providers are asked only for those keys. With no parsed XML no keys are returned, and a rebuild
 * leaves no nodes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace Zenvito.Client.Context
{
    public class XmlContextManager : ContextManagerBase
    {        
        const string GROUP_ELEMENT = "group";
        const string GROUP_CONTEXT_KEY = "key";

        private Node _root;

        public XmlContextManager()
            : base()
        { }

        /// <summary>
        /// Text starting with "&lt;?" is parsed directly; otherwise an existing file's contents are
        /// parsed, and any other text is parsed as XML itself.
        /// </summary>
        public XmlContextManager(string xmlRawDataOrFileName)
            : base()
        {
            string xmlData = null;
            if(xmlRawDataOrFileName.StartsWith("<?"))
                xmlData = xmlRawDataOrFileName;
            else if (File.Exists(xmlRawDataOrFileName))
                xmlData = File.ReadAllText(xmlRawDataOrFileName);
            else
                xmlData = xmlRawDataOrFileName;
            if(xmlData != null)
                _root = ParseXml(xmlData);
        }

        /// <summary>
        /// Example: group "a" contains groups "b" and "c". A top-level node with Key "A" gives the
        /// path ["A"], which matches "a" ignoring case, so ["b", "c"] is returned. A null item
        /// returns the top-level keys, and a path that leaves the hierarchy returns null.
        /// </summary>
        protected override string[] GetNextKeys(IContextNode item)
        {
            if (_root == null)
                return null;
            var path = new List<string>();
            while (item != null)
            {
                path.Insert(0, item.Key);
                item = item.Parent;
            }
            var node = _root;

            foreach (var key in path)
            {
                bool ret = false;
                foreach (var i in node.Children)
                    if (string.Compare(key, i.Key, StringComparison.OrdinalIgnoreCase) == 0)
                    {
                        node = i;
                        ret = true;
                        break;
                    }
                if (!ret)
                {
                    node = null;
                    break;
                }
            }
            if (node != null)
                return node.ChildKeys;
            return null;
        }

        private Node ParseXml(string rawXml)
        {
            using (var reader = new XmlTextReader(new StringReader(rawXml)))
            {
                // With no resolver, external DTDs and entities are not fetched.
                reader.XmlResolver = null;
                var root = new Node();
                while (reader.Read())
                {
                    // Element names are compared in lower case.
                    if (reader.NodeType == XmlNodeType.Element && reader.LocalName.ToLowerInvariant() == GROUP_ELEMENT)
                        RecurseXml(reader, root);
                }
                return root;
            }
        }

        /// <summary>
        /// Reads on from a group element: groups at the starting depth become children of parent,
        /// deeper content recurses with the latest group as parent, and a shallower node ends the
        /// call.
        /// </summary>
        private void RecurseXml(XmlReader reader, Node parent)
        {
            int depth = reader.Depth;
            Node node = null;
            do
            {
                if (reader.Depth > depth)
                    RecurseXml(reader, node);
                else if (reader.Depth < depth)
                    return;
                if (reader.NodeType == XmlNodeType.Element && reader.LocalName.ToLowerInvariant() == GROUP_ELEMENT)
                {
                    node = new Node();
                    node.Key = reader.GetAttribute(GROUP_CONTEXT_KEY);
                    parent.Children.Add(node);
                }
            }
            while (reader.Read());
        }
        private class Node
        {
            public string Key;
            public List<Node> Children = new List<Node>();

            /// <summary>
            /// A new array in document order each time; a group with no key attribute gives a null
            /// entry.
            /// </summary>
            public string[] ChildKeys
            {
                get
                {
                    int i = 0;
                    var result = new string[Children.Count];
                    foreach (var j in Children)
                        result[i++] = j.Key;
                    return result;
                }
            }

            public override string ToString()
            {
                return Key;
            }
        }
    }
}
