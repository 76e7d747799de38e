using Zenvito.Client.Sources;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Interface for rendering extensions that implement streaming rendering
    /// to panels.
    /// </summary>
    public interface IRenderExtension
    {
        /// <summary>
        /// Gets the possible render actions for a panel.
        /// </summary>
        /// <param name="existingItem">The existing item being controlled by
        /// the specified extension.</param>
        /// <param name="newStreams">The collection of streams that were dropped
        /// on the panel.</param>
        /// <param name="destinationType">Name of the destination where the
        /// streams will be placed within the render panel.</param>
        /// <returns>A collection containing the possible render actions.</returns>
        RenderPossibility[] GetRenderPossibilities(RenderPanelItem existingItem,
            StreamCollection newStreams, string destinationType);

        /// <summary>
        /// Creates a destination object for the specified destination type.
        /// </summary>
        /// <param name="destinationType">Type object for the specified destination.</param>
        /// <returns></returns>
        object CreateDestination(string destinationType);
        
        /// <summary>
        /// Renders the specified item.
        /// </summary>
        /// <param name="items">Array of items that can be rendered.</param>
        void RenderRange(RenderPanelItem[] items);

        /// <summary>
        /// Unrenders the specified item.
        /// </summary>
        /// <param name="items">Items that should be unrendered.</param>
        void UnrenderRange(RenderPanelItem[] items);

        /// <summary>
        /// Gets a value indicating whether this extension allows backround
        /// rendering or not.
        /// </summary>
        bool SupportsBackgroundRendering { get; }

        /// <summary>
        /// This event is triggered when a render progresses for a particular render extension
        /// </summary>
        event RenderProgressEventHandler RenderProgress;
    }
}
