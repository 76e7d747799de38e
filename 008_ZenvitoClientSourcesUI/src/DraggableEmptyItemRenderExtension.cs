/*
 * Handles only the empty stream set. It offers one Replace possibility with no destination type
 * and creates no destination control. Rendering writes a localized prompt resource into each
 * item's Text, and unrendering clears it again.
 */
namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Render extension that implements a draggable empty item
    /// </summary>    
    public class DraggableEmptyItemRenderExtension : IRenderExtension
    {
        #region IRenderExtension Members

        /// <summary>
        /// Any non-empty set gets null rather than an empty array, so callers must check for null.
        /// </summary>
        public RenderPossibility[] GetRenderPossibilities(RenderPanelItem existingItem, StreamCollection newStreams, string destinationType)
        {
            if (newStreams.Count == 0)
            {
                RenderPossibility possibility = new RenderPossibility();
                possibility.RenderAction = RenderAction.Replace;
                possibility.DestinationType = null;
                possibility.RenderProvider = this;
                return new RenderPossibility[] { possibility };
            }

            return null;
        }

        /// <summary>
        /// Null for every type, since this extension renders into the item's Text rather than into
        /// a control.
        /// </summary>
        public object CreateDestination(string destinationType)
        {
            return null; 
        }

        public void RenderRange(RenderPanelItem[] items)
        {
            foreach (RenderPanelItem item in items)
            {
                item.Text = Properties.Resources.DragItemHere;
            }
        }

        public void UnrenderRange(RenderPanelItem[] items)
        {
            foreach (RenderPanelItem item in items)
            {
                // ClearValue, unlike assigning an empty string, lets the Text dependency property
                // fall back to its default value.
                item.ClearValue(RenderPanelItem.TextProperty);
            }
        }

        public bool SupportsBackgroundRendering
        {
            get { return false; }
        }

        public event RenderProgressEventHandler RenderProgress;

        #endregion

        #region Private members

        /// <summary>
        /// Raises RenderProgress with a fixed 100, copying the delegate to a local first so a
        /// concurrent unsubscribe between the check and the call does not matter.
        /// </summary>
        private void OnRenderProgressChanged()
        {
            RenderProgressEventHandler handler = RenderProgress;
            if (handler != null)
            {
                handler(this, new RenderProgressEventArgs(100));
            }
        }

        #endregion
    }
}
