/*
 * Base for named tasks run against a context manager. Execute sets IsExecuting around the
 * subclass's OnExecute, raising IsExecutingChanged on each real change, and returns the subclass's
 * message. If OnExecute throws, Execute returns a failure message instead of throwing. Tasks sort
 * by Name.
 */
using System;
using System.Drawing;

namespace Zenvito.Client.Context
{
    public abstract class ContextTaskBase : IContextTask, IComparable
    {
        private string _name;
        private string _description;
        private Image _image;
        private bool _isExecuting;

        public event EventHandler IsExecutingChanged;
        public event EventHandler CanExecuteChanged;

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        public Image Image
        {
            get { return _image; }
            set { _image = value; }
        }

        /// <summary>
        /// The event fires only when the value actually changes.
        /// </summary>
        public bool IsExecuting { get { return _isExecuting; } protected set {
            if (IsExecuting != value)
            {
                _isExecuting = value;
                var handler = IsExecutingChanged;
                if (handler != null)
                    handler(this, EventArgs.Empty);
            } } }

        /// <summary>
        /// An exception becomes "&lt;Name&gt; failed. &lt;message&gt;"; IsExecuting is reset on
        /// both paths.
        /// </summary>
        public string Execute(IContextManager context)
        {
            string result = null;
            IsExecuting = true;
            try
            {
                result = OnExecute(context);
            }
            catch (Exception ex)
            {
                result = string.Format("{0} failed. {1}", Name, ex.Message);
            }
            IsExecuting = false;
            return result;
        }

        /// <summary>
        /// By default a task accepts any set of nodes.
        /// </summary>
        public virtual bool CanExecute(IContextNode[] nodes)
        {
            return true;
        }

        protected abstract string OnExecute(IContextManager context);

        protected virtual void OnCanExecuteChanged(EventArgs e)
        {
            var handler = CanExecuteChanged;
            if (handler != null)
                handler(this, e);
        }

        /// <summary>
        /// Compared with anything that is not a task, this task sorts first.
        /// </summary>
        int IComparable.CompareTo(object obj)
        {
            if (obj is IContextTask)
                return this.Name.CompareTo((obj as IContextTask).Name);
            return -1;
        }
    }
}
