/*
 * Implemented by a node's context object when that object produces the node's children itself.
 */
using System;
using System.Collections.Generic;

namespace Zenvito.Client.Context
{
    public interface IGenerateContext
    {
        IEnumerable<IContextNode> Context { get; }
        IEnumerable<IContextNode> SelectedContext { get; }

        event EventHandler ContextChanged;
        event EventHandler SelectedContextChanged;
    }
}
