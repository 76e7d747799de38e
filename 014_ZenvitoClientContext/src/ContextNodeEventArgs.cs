/*
 * Event data naming the node that changed; null means the whole tree.
 */
using System;

namespace Zenvito.Client.Context
{
    public class ContextNodeEventArgs : EventArgs
    {
        private readonly IContextNode _item;

        public ContextNodeEventArgs(IContextNode item)
        {
            _item = item;
        }

        public IContextNode Item { get { return _item; } }
    }
}
