using System.Collections;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Interface for a user control representing something that can be selected.
    /// </summary>
    internal interface ISelectable
    {
        /// <summary>
        /// Gets a value indicating whether this instance is selected.
        /// </summary>
        bool IsSelected { get; }

        /// <summary>
        /// Gets a value indicating whether this instance is the primary selection.
        /// </summary>
        bool IsPrimarySelection { get; }

        /// <summary>
        /// Gets or sets whether this item can be selected by the user.
        /// </summary>
        bool Selectable { get; set; }

        /// <summary>
        /// Gets the collection of components that can be selected within this
        /// selectable item.
        /// </summary>
        ICollection SelectableComponents { get; }
    }
}
