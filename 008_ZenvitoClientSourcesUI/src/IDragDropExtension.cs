using System.Windows;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Base interface for all drag and drop extensions.
    /// </summary>
    public interface IDragDropExtension
    {
        /// <summary>
        /// Determines if a drop is supported, based on the source data and target
        /// location.
        /// </summary>
        /// <param name="panel">The panel receiving the drop.</param>
        /// <param name="item">The target item being dropped on.
        /// May be <c>null</c> if dropping on the render panel.</param>
        /// <param name="data">Data being dragged.</param>
        /// <param name="effect">Preferred drag drop effect. Receives
        /// updated drag drop effect on return.</param>
        /// <param name="keyStates">Current drag drop key states.</param>
        /// <param name="handled">Set to <c>true</c> prevent further
        /// inquiries by other extensions.</param>
        /// <returns><c>true</c> if the drop is supported, otherwise
        /// <c>false</c>.</returns>
        bool IsDropSupported(IRenderPanel panel, RenderPanelItem item, ref object data,
            ref DragDropEffects effect, DragDropKeyStates keyStates, out bool handled);

        /// <summary>
        /// Notifies the extension that it may opt to handle a drag drop using its
        /// own custom logic.
        /// </summary>
        /// <param name="panel">The panel receiving the drop.</param>
        /// <param name="item">The target item being dropped on.
        /// May be <c>null</c> if dropping on the render panel.</param>
        /// <param name="data">Data being dragged.</param>
        /// <param name="effect">Drag drop effect.</param>
        /// <param name="keyStates">Current drag drop key states.</param>
        /// <param name="handled">Set to <c>true</c> to indicate that the extension
        /// custom handled the drop.</param>
        void NotifyDrop(IRenderPanel panel, RenderPanelItem item, ref object data,
            ref DragDropEffects effect, DragDropKeyStates keyStates, out bool handled);

        /// <summary>
        /// Notifies the extension that a drop was made to some other extension,
        /// allowing the extension to update itself.
        /// </summary>
        /// <param name="panel">The panel receiving the drop.</param>
        /// <param name="item">The target item being dropped on.
        /// May be <c>null</c> if dropping on the render panel.</param>
        /// <param name="data">Data being dragged.</param>
        void NotifyDropElsewhere(IRenderPanel panel, RenderPanelItem item, object data);
    }
}
