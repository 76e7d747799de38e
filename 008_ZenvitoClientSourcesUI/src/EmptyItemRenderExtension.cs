/*
 * Handles only the empty stream set by showing a configurable text in the render item. It offers
 * one Replace possibility with no destination type and creates no destination control. Rendering
 * copies Text into each item, and unrendering clears the item's Text property again.
 */
namespace Zenvito.Client.Sources.UI
{
    public class EmptyItemRenderExtension : IRenderExtension
    {
        #region Constructors

        /// <summary>
        /// Chaining to the text constructor with string.Empty keeps Text non-null unless a caller
        /// sets it to null later.
        /// </summary>
        public EmptyItemRenderExtension() : this(string.Empty)
        {
        }

        public EmptyItemRenderExtension(string text)
        {
            Text = text;
        }

        #endregion

        #region Public members 

        /// <summary>
        /// Read on every RenderRange call, so a change after construction affects later renders but
        /// not items already rendered.
        /// </summary>
        public string Text
        {
            get;
            set;
        }

        #endregion

        #region IRenderExtension Members

        public RenderPossibility[] GetRenderPossibilities(RenderPanelItem existingItem, StreamCollection newStreams, string destinationType)
        {
            // Any non-empty set gets null rather than an empty array, so callers must check for
            // null.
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

        public object CreateDestination(string destinationType)
        {
            return null;
        }

        public void RenderRange(RenderPanelItem[] items)
        {
            foreach (RenderPanelItem item in items)
            {
                // Every item in the batch receives the same text.
                item.Text = Text;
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
