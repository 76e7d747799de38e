/*
 * A node in the context tree with parent, children and depth, the object it stands for, display
 * text and image, tags, a key and a path; it raises property changes, which collections use to
 * re-key a node when its Name changes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Zenvito.Client.Context
{
    public interface IContextNode : INotifyPropertyChanged, IComparable<IContextNode>
    {
        IContextNode Parent { get; }
        ContextNodeCollection Items { get; }
        int Depth { get; }

        object ContextObject { get; set; }
        string Name { get; set; }
        string Text { get; set; }
        string Image { get; set; }
        IDictionary<string, object> Tags { get; }

        string Key { get; }
        string Path { get; }

        IContextNode[] FindItems(object contextObject);

        bool IsAncestor(IContextNode node);
    }
}
