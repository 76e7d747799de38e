using System;
using System.Collections.Generic;

using Zenvito.Client.Sources.Data;
using Zenvito.Client.Sources.Data.CommonChannelDataTransforms;
using Zenvito.Client.Sources.UI.Properties;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Render extension that maps data channel alert notifications
    /// to an ActiveAlertNotificationsList.
    /// </summary>
    public class ActiveAlertNotificationsRenderExtention : IRenderExtension
    {
        #region Private Member Variables
        /// <summary>
        /// Constant describing the destination type of this render extension.
        /// </summary>
        private const string CONTROL_TYPE = "Zenvito.Client.Sources.UI.ActiveAlertNotificationsList";
        #endregion

        #region IRenderExtension Members

        /// <summary>
        /// Gets a list of RenderPossibilties for the specified collection of
        /// streams.
        /// </summary>
        /// <param name="existingItem">The item that will be replaced.</param>
        /// <param name="newStreams">The collection of streams to render in the specified RenderDestination.</param>
        /// <param name="destinationType">
        /// The type of an object that the caller is requesting to render the stream(s) in.
        /// May (should) be string.Empty to indicate flexibility.
        /// </param>
        /// <returns>A RenderPossibility.</returns>
        public RenderPossibility[] GetRenderPossibilities(RenderPanelItem existingItem, StreamCollection newStreams, string destinationType)
        {
            // An empty destination type means any destination is acceptable. Any other type
            // besides this control's rules out this extension.
            if (!String.IsNullOrEmpty(destinationType)
                && destinationType != ActiveAlertNotificationsRenderExtention.CONTROL_TYPE)
            {
                return null;
            }

            RenderPossibility[] possibility = new RenderPossibility[1];
            possibility[0] = new RenderPossibility();
            possibility[0].RenderAction = RenderAction.Replace;

            // existingItem must not be null. When the current destination already shows exactly
            // the same set of streams, in any order, the action becomes UpToDate so nothing is
            // re-rendered.
            if (existingItem.RenderDestination is ActiveAlertNotificationsList)
            {
                bool alreadyRendering = false;
                if (existingItem.Streams.Count == newStreams.Count)
                {
                    alreadyRendering = true;
                    foreach (IStream digitalInput in existingItem.Streams)
                    {
                        if (!newStreams.Contains(digitalInput))
                        {
                            alreadyRendering = false;
                            break;
                        }
                    }
                }
                if (alreadyRendering) possibility[0].RenderAction = RenderAction.UpToDate;
            }

            possibility[0].Description = Resources.ActiveAlertNotificationRenderExtention_Description;
            possibility[0].Name = Resources.ActiveAlertNotificationRenderExtention_Name;
            possibility[0].DestinationType = ActiveAlertNotificationsRenderExtention.CONTROL_TYPE;
            possibility[0].RenderProvider = this;

            // A possibility is offered only for a single data channel whose channel type is named
            // "ActivEye". Otherwise null is returned after the possibility has been built.
            if (newStreams.Count == 1 && newStreams.DataChannels.Count == 1 && newStreams[0] as IDataChannel != null &&
                (newStreams[0] as IDataChannel).ChannelType.Name == "ActivEye")
                return possibility;
            else
                return null;
        }

        /// <summary>
        /// Creates a destination object of the specified type.
        /// </summary>
        /// <param name="destinationType">
        /// A Type instance indicating what type of object should be created.
        /// </param>
        /// <returns>An instance of the specified Type.</returns>
        public System.Object CreateDestination(string destinationType)
        {
            if (destinationType == ActiveAlertNotificationsRenderExtention.CONTROL_TYPE)
            {
                // Type.GetType with a name that is not assembly-qualified resolves only within the
                // calling assembly or mscorlib, so this control's type must live in this assembly.
                Type type = Type.GetType(destinationType);
                return Activator.CreateInstance(type);
            }
            return null;
        }

        /// <summary>
        /// Renders the specified items
        /// </summary>
        /// <param name="items">
        /// A collection of stream representations.
        /// </param>
        public void RenderRange(RenderPanelItem[] items)
        {
            StreamCollection streams = new StreamCollection();
            List<Object> destinations = new List<Object>();
            foreach (RenderPanelItem item in items)
            {
                destinations.Add(item.RenderDestination);
                foreach (IStream stream in item.Streams)
                {
                    streams.Add(stream);
                }
            }
            // All streams from every item are rendered together into the combined list of
            // destinations, so the pairing of items to destinations is left to
            // StreamCollection.RenderRange.
            streams.RenderRange(destinations);
        }

        /// <summary>
        /// Unrenders the specified items.
        /// </summary>
        /// <param name="items">
        /// A collection of stream representations.
        /// </param>
        public void UnrenderRange(RenderPanelItem[] items)
        {
            StreamRenderInfoCollection renderInfos = new StreamRenderInfoCollection();
            foreach (RenderPanelItem item in items)
            {
                renderInfos.AddRange(item.StreamRenderInfos);
            }
            // The render infos from all items are unrendered in one batch.
            renderInfos.UnrenderRange(null);
        }

        /// <summary>
        /// Gets a flag indicating whether the extension actually shifts
        /// actual rendering to the background.
        /// </summary>
        public bool SupportsBackgroundRendering
        {
            get { return true; }
        }

        /// <summary>
        /// An event that can be raised by for rendering progress.
        /// </summary>
        public event RenderProgressEventHandler RenderProgress;

        /// <summary>
        /// Raises the RenderProgress event
        /// </summary>
        /// <param name="e">
        /// Contains the data for the event.
        /// </param>
        private void OnRenderProgress(RenderProgressEventArgs e)
        {
            RenderProgressEventHandler handler = RenderProgress;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        #endregion
    }
}
