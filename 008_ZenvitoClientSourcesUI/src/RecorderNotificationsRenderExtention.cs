using System;
using System.Collections.Generic;
using Zenvito.Client.Sources;
using Zenvito.Client.Sources.UI;
using System.Windows.Controls;
using System.Windows.Media;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Class for stream render extensions for RecorderNotifications control implementation
    /// </summary>
    public class RecorderNotificationsRenderExtention : IRenderExtension
    {
        /// <summary>
        /// Full type name handed to Type.GetType in CreateDestination, so it must match the
        /// control's namespace and class name exactly or no destination is created.
        /// </summary>
        private const string CONTROL_TYPE = "Zenvito.Client.Sources.UI.RecorderNotificationsList";

        #region IRenderExtension Members

        /// <summary>
        /// Get render possibilities for RecorderNotifications control implementation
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

            // When the existing item already shows this same set of streams, UpToDate is reported
            // instead of Replace.
            if (existingItem.RenderDestination is RecorderNotificationsList)
            {
                // check if already rendered
                bool allMatch = false;
                // Equal counts plus containment of each existing stream means the two sets match,
                // as long as neither holds duplicates.
                if (existingItem.Streams.Count == newStreams.Count)
                {
                    allMatch = true;
                    foreach (IStream stream in existingItem.Streams)
                    {
                        // the reference must be equal for this to work
                        if (!newStreams.Contains(stream))
                        {
                            allMatch = false;
                            break;
                        }
                    }
                }

                if (allMatch)
                    results[0].RenderAction = Zenvito.Client.Sources.UI.RenderAction.UpToDate;

            }

            #region Descriptions
            results[0].Description = Zenvito.Client.Sources.UI.Properties.Resources.RecorderNotificationRenderExtension_Description;
            results[0].Name = Zenvito.Client.Sources.UI.Properties.Resources.RecorderNotificationRenderExtension_Name;
            #endregion

            results[0].DestinationType = CONTROL_TYPE;
            results[0].RenderProvider = this;

            // Offered only for exactly one stream that is a data channel of type
            // "RecorderNotifications".
            if (newStreams.Count == 1 && newStreams.DataChannels.Count == 1
                 && (newStreams[0] as IDataChannel).ChannelType.Name == "RecorderNotifications")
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
            // Each stream is rendered separately, so a failure can be shown on its own item.
            foreach (RenderPanelItem item in items)
            {
                foreach (IStream stream in item.Streams)
                {
                    // A null render info is taken as failure: the item turns red, shows the
                    // failure text, loses its destination, and its remaining streams are skipped.
                    IStreamRenderInfo renderInfo = stream.Render(item.RenderDestination);
                    if (renderInfo == null)
                    {
                        item.SetValue(ComboBox.ForegroundProperty, new SolidColorBrush(Color.FromRgb(0xFF, 0x05, 0x05)));
                        item.Text = Zenvito.Client.Sources.UI.Properties.Resources.RecorderNotificationRenderExtension_RenderFailure;
                        item.RenderDestination = null;
                        break;
                    }
                    else
                        item.ClearValue(ComboBox.ForegroundProperty);
                }
            }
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
            {
                // Clears the failure colour and text so a later render starts from a clean item.
                item.ClearValue(ComboBox.ForegroundProperty);
                item.Text = null;
                renderInfos.AddRange(item.StreamRenderInfos);
            }
            renderInfos.UnrenderRange(null);
        }

        /// <summary>
        /// Check if this extension supports background rendering
        /// </summary>
        /// <returns>TRUE if supports background rendering, FALSE if not</returns>
        public bool SupportsBackgroundRendering { get { return true; } }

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
