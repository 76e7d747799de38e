/*
 * A runnable command shown with a name, description and image; it reports whether it is running
 * and whether it applies to given nodes.
 */
using System;
using System.Drawing;

namespace Zenvito.Client.Context
{
    public interface IContextTask
    {
        event EventHandler IsExecutingChanged;
        event EventHandler CanExecuteChanged;

        string Name { get; }
        string Description { get; }
        Image Image { get; }

        bool IsExecuting { get; }

        string Execute(IContextManager context);
        bool CanExecute(IContextNode[] nodes);
    }
}
