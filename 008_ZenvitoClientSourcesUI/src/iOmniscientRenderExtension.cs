using System;
using System.Collections.Generic;
using System.Linq;
using Zenvito.Client.Sources;
using Zenvito.Client.Sources.UI;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Class for stream render extensions for iOmniscient control implementation
    /// </summary>
    public class iOmniscientRenderExtension : Zenvito.Client.Sources.UI.IRenderExtension
    {
        /// <summary>
        /// Full type name handed to Type.GetType in CreateDestination, so it must match the
        /// control's namespace and class name exactly or no destination is created.
        /// </summary>
        private const string CONTROL_TYPE = "Zenvito.Client.Sources.UI.iOmniscientNotificationsList";

        #region IRenderExtension Members

        /// <summary>
        /// Get render possibilities for iOmniscient control implementation
        /// </summary>
        /// <param name="existingItem">Render panel item (where the new streams are to be rendered) from render panel</param>
        /// <param name="newStreams">Streams to be rendered</param>
        /// <param name="destinationType">Render destination (name)</param>
        /// <returns>Possible render combinations in render panel</returns>
        public RenderPossibility[] GetRenderPossibilities(RenderPanelItem existingItem, StreamCollection newStreams, string destinationType)
        {
            // A null or empty destination type means any destination may be offered; only a
            // different named type is refused.
            if (!string.IsNullOrEmpty(destinationType) && destinationType != CONTROL_TYPE)
                return null;

            RenderPossibility[] results = new RenderPossibility[1];
            results[0] = new RenderPossibility();
            results[0].RenderAction = RenderAction.Replace;

            #region Descriptions
            results[0].Description = Zenvito.Client.Sources.UI.Properties.Resources.iOmniscientRenderExtension_Description;
            results[0].Name = Zenvito.Client.Sources.UI.Properties.Resources.iOmniscientRenderExtension_Name;
            #endregion

            results[0].DestinationType = CONTROL_TYPE;
            results[0].RenderProvider = this;

            // Offered only for exactly one stream that is a data channel of type "iOmniscient";
            // anything else gives no possibility at all.
            if (newStreams.Count == 1 && newStreams.DataChannels.Count == 1
                 && (newStreams[0] as IDataChannel).ChannelType.Name == "iOmniscient")
                return results;
            else
                return null;
        }

        /// <summary>
        /// Create object to be used as render destination
        /// </summary>
        /// <param name="destinationType">Render destination (name)</param> 
        /// <returns>Render destination</returns>
        public object CreateDestination(string destinationType)
        {
            if (destinationType == CONTROL_TYPE)
            {
                // Type.GetType with a bare name only resolves types in the calling assembly or
                // mscorlib, so the control class must live in this assembly.
                Type destinationClass = Type.GetType(destinationType);
                return Activator.CreateInstance(destinationClass);
            }
            return null;
        }

        /// <summary>
        /// Render list of items
        /// </summary>
        /// <param name="items">Array of items to be rendered</param>
        /// <remarks>Called only if item state is 'ToRender'</remarks>
        public void RenderRange(RenderPanelItem[] items)
        {
            StreamCollection streams = new StreamCollection();
            List<object> destinations = new List<object>();
            foreach (RenderPanelItem item in items)
            {
                destinations.Add(item.RenderDestination);

                foreach (IStream stream in item.Streams)
                    streams.Add(stream);

            }
            // All streams of all items are rendered in one call against the full list of
            // destinations.
            streams.RenderRange(destinations);
        }

        /// <summary>
        /// Remove rendered items
        /// </summary>
        /// <param name="items">Array of items to remove rendering</param>
        /// <remarks>Called only if item state is 'ToUnrender'</remarks>
        public void UnrenderRange(RenderPanelItem[] items)
        {
            StreamRenderInfoCollection renderInfos = new StreamRenderInfoCollection();
            foreach (RenderPanelItem item in items)
                renderInfos.AddRange(item.StreamRenderInfos);
            // Render infos of every item are gathered first so all items are unrendered in one
            // call.
            renderInfos.UnrenderRange(null);
        }

        /// <summary>
        /// Check if this extension supports background rendering
        /// </summary>
        /// <returns>TRUE if supports background rendering, FALSE if not</returns>
        public bool SupportsBackgroundRendering { get { return false; } }

        /// <summary>
        /// Occurs when the render process is complete
        /// </summary>
        public event RenderProgressEventHandler RenderProgress;
        private void OnRenderProgress(RenderProgressEventArgs e)
        {
            RenderProgressEventHandler handler = RenderProgress;
            if (handler != null)
                handler(this, e);
        }

        #endregion
    }
}
