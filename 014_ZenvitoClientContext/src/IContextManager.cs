/*
 * Contract for a tree of context nodes fed by providers: a selection, lookup by context object,
 * full or single-node refresh, provider registration, and events for changes to the tree and to
 * the selection.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel.Design;

namespace Zenvito.Client.Context
{
    public interface IContextManager
    {
        string Name { get; set; }
        ContextNodeCollection Items { get; }
        ContextNodeCollection SelectedItems { get; }

        void SetSelectedItems(IEnumerable<IContextNode> items, SelectionTypes selectionType);
        IContextNode[] FindItems(object contextObject);

        void Invalidate();
        void Invalidate(IContextNode item);

        event EventHandler<ContextNodeEventArgs> ContextNodeChanged;
        event NotifyCollectionChangedEventHandler SelectedItemsChanged;

        void AddContextProvider(IContextProvider contextProvider);
        void RemoveContextProvider(IContextProvider contextProvider);
    }
}
