/*
 * Offers, creates and fills audio render panels for stream sets that are all audio, and switches
 * to a placeholder panel when any incoming stream is a persisted stream placeholder.
 * GetRenderPossibilities returns an up-to-date possibility, a replace possibility or none.
 * CreateDestination turns the chosen destination type name back into a panel. RenderRange hands
 * the streams to those panels and renders them in one batch, and UnrenderRange stops the audio
 * streams of the given items. The two type-name fields tie these steps together: a possibility's
 * DestinationType must match one of them for CreateDestination to return a panel.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.NetworkInformation;
using System.ComponentModel;
using Zenvito.Client.Sources;
using Zenvito.Common.Interfaces;
using Zenvito.Common.Utility;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Render extension that accepts audio streams only
    /// </summary>
    public class AudioRenderExtension : IRenderExtension
    {
        /// <summary>
        /// Returns an empty array, not null, when newStreams is empty or, outside the up-to-date
        /// case, when any stream is not audio. Otherwise the result has exactly one entry. It is
        /// UpToDate when the same streams are already shown in an audio or placeholder panel, or
        /// Replace when every stream is audio. Example: one audio and one video stream give no
        /// entry, while two audio streams for a new item give Replace.
        /// </summary>
        public RenderPossibility[] GetRenderPossibilities(RenderPanelItem existingItem, StreamCollection newStreams, string destinationType)
        {
            List<RenderPossibility> result = new List<RenderPossibility>();
            if (newStreams.Count > 0)
            {
                // Try to guess the destination type if not set
                if (destinationType == null)
                {
                    destinationType = DESTINATION_TYPE;
                    // A single placeholder anywhere in the set is enough to pick the placeholder
                    // panel for the whole set.
                    foreach (IStream stream in newStreams)
                    {
                        if (stream is Zenvito.Client.Sources.Persistence.StreamPlaceHolder)
                        {
                            destinationType = PLACEHOLDER_TYPE;
                            break;
                        }
                    }
                }
                // StreamCollection.Equals compares the two sets. When they match and the item
                // already holds one of this extension's panels, nothing needs rendering and the
                // method returns early.
                if (newStreams.Equals(existingItem.Streams))
                {
                    if (existingItem.RenderDestination is AudioRenderPanel || 
                        existingItem.RenderDestination is PlaceHolderRenderPanel)
                    {
                        result.Add(CreateRenderPossibility(RenderAction.UpToDate, destinationType));
                        return result.ToArray();
                    }
                }

                // Check if the specified streams contains audio only streams
                bool fOnlyAudio = true;
                foreach (IStream stream in newStreams)
                {
                    if (stream.Type != StreamType.Audio)
                    {
                        fOnlyAudio = false;
                        break;
                    }
                }
                // Only the all-audio case yields Replace; a mixed set gets no possibility from
                // this extension.
                if (fOnlyAudio)
                {
                    result.Add(CreateRenderPossibility(RenderAction.Replace, destinationType));
                }
            }
            return result.ToArray();
        }

        /// <summary>
        /// Maps the two type names used by GetRenderPossibilities back to new panels; any other
        /// name, including null, gives null.
        /// </summary>
        public object CreateDestination(string destinationType)
        {
            if (destinationType == DESTINATION_TYPE)
                return new AudioRenderPanel();
            if (destinationType == PLACEHOLDER_TYPE)
                return new PlaceHolderRenderPanel();
            return null;
        }

        /// <summary>
        /// Every stream of every audio or placeholder item goes into one collection, and its panel
        /// goes into a second list at the same position, so the two stay index-aligned. An item
        /// with three streams adds its panel three times. Items whose destination is neither panel
        /// type are skipped.
        /// </summary>
        public void RenderRange(RenderPanelItem[] items)
        {
            StreamCollection streamCollection = new StreamCollection();
            List<object> expectedVideoObjects = new List<object>();
            foreach (RenderPanelItem item in items)
            {
                AudioRenderPanel panel = item.RenderDestination as AudioRenderPanel;
                if (panel != null)
                {
                    // Clearing first makes the panel hold exactly the item's current streams
                    // instead of accumulating them across calls.
                    panel.Streams.Clear();
                    foreach (IStream stream in item.Streams)
                    {
                        panel.Streams.Add(stream);
                        streamCollection.Add(stream);
                        expectedVideoObjects.Add(panel);
                    }
                }
                PlaceHolderRenderPanel placeholderPanel = item.RenderDestination as PlaceHolderRenderPanel;
                if(placeholderPanel != null)
                {
                    placeholderPanel.SetStreams(item.Streams);
                    foreach (IStream stream in item.Streams)
                    {
                        streamCollection.Add(stream);
                        expectedVideoObjects.Add(placeholderPanel);
                    }
                }
            }
            // One call renders all collected streams, each to the destination at the same index in
            // expectedVideoObjects.
            streamCollection.RenderRange(expectedVideoObjects);
        }

        /// <summary>
        /// Gathers the render infos of every item, keeps only those whose stream is audio, and
        /// unrenders them together in a single call.
        /// </summary>
        public void UnrenderRange(RenderPanelItem[] items)
        {
            StreamRenderInfoCollection streamsCollection = new StreamRenderInfoCollection();
            foreach (RenderPanelItem item in items)
            {
                StreamRenderInfoCollection renderInfos = item.StreamRenderInfos;
                foreach (IStreamRenderInfo renderInfo in renderInfos)
                {
                    if (renderInfo.Stream.Type == StreamType.Audio)
                    {
                        streamsCollection.Add(renderInfo);
                    }
                }
            }
            streamsCollection.UnrenderRange(null);
        }

        public bool SupportsBackgroundRendering
        {
            get { return false; }
        }

        /// <summary>
        /// Begin region that contains implementation of the progress report mechanism
        /// </summary>
        public event RenderProgressEventHandler RenderProgress;
        /// <summary>
        /// Copying the delegate to a local before the null check means an unsubscribe on another
        /// thread between the check and the call cannot lead to invoking null.
        /// </summary>
        private void OnRenderProgressChanged(int progress)
        {
            RenderProgressEventHandler handler = RenderProgress;
            if (handler != null)
            {
                handler(this, new RenderProgressEventArgs(progress));
            }
        }
        /// End region

        /// <summary>
        /// Creates RenderPossibility structure
        /// </summary>
        /// <param name="action">How to render</param>
        /// <param name="destinationType">Destination type</param>
        /// <returns></returns>
        private RenderPossibility CreateRenderPossibility(RenderAction action, string destinationType)
        {
            // Each possibility names this instance as its RenderProvider, marking this extension
            // as the one that creates and renders it. Name and Description are fixed strings.
            return new RenderPossibility()
            {
                RenderAction = action,
                RenderProvider = this,
                DestinationType = destinationType,
                Name = "TEXT_NAME", 
                Description = "TEXT_DESCRIPTION"
            };
        }

        // Store here the fully qualified name of the render destination which implementing the same RenderProvider

        private const string DESTINATION_TYPE = "Zenvito.Client.Sources.UI.AudioRenderPanel";
        /// <summary>
        /// DESTINATION_TYPE is a literal that must equal AudioRenderPanel's full type name, while
        /// this value is read from the type itself and follows any rename.
        /// </summary>
        private static readonly string PLACEHOLDER_TYPE = typeof(PlaceHolderRenderPanel).FullName;
    }
}
