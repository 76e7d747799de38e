using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel.Design;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Keeps the selected components; the first selected is the primary selection.
    /// </summary>
    public class SelectionService : ISelectionService
    {
        private readonly List<object> _selection = new List<object>();

        public event EventHandler SelectionChanging;
        public event EventHandler SelectionChanged;

        public object PrimarySelection
        {
            get { return _selection.Count > 0 ? _selection[0] : null; }
        }

        public int SelectionCount
        {
            get { return _selection.Count; }
        }

        public bool GetComponentSelected(object component)
        {
            return _selection.Contains(component);
        }

        public ICollection GetSelectedComponents()
        {
            return _selection.ToArray();
        }

        public void SetSelectedComponents(ICollection components)
        {
            SetSelectedComponents(components, SelectionTypes.Replace);
        }

        /// <summary>
        /// Replace (and the default) makes the components the selection, Add adds them, Remove
        /// takes them out and Toggle flips each; null or empty with Replace clears it.
        /// </summary>
        public void SetSelectedComponents(ICollection components, SelectionTypes selectionType)
        {
            var items = new List<object>();
            if (components != null)
                foreach (object component in components)
                    items.Add(component);

            Raise(SelectionChanging);
            if ((selectionType & SelectionTypes.Add) == SelectionTypes.Add)
            {
                foreach (object item in items)
                    if (!_selection.Contains(item))
                        _selection.Add(item);
            }
            else if ((selectionType & SelectionTypes.Remove) == SelectionTypes.Remove)
            {
                foreach (object item in items)
                    _selection.Remove(item);
            }
            else if ((selectionType & SelectionTypes.Toggle) == SelectionTypes.Toggle)
            {
                foreach (object item in items)
                    if (!_selection.Remove(item))
                        _selection.Add(item);
            }
            else
            {
                _selection.Clear();
                _selection.AddRange(items);
            }
            Raise(SelectionChanged);
        }

        private void Raise(EventHandler handler)
        {
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}
