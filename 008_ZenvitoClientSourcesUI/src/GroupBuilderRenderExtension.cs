using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using Zenvito.Client.Sources;
using Zenvito.Common.Interfaces;
using Pub = Zenvito.Common.Utility;
namespace Zenvito.Client.Sources.UI
{
    public class GroupBuilderRenderExtension : IRenderExtension
    {
        #region IRenderExtension Members

        /// <summary>
        /// Only accepts no destination type or its own panel type. It asks child extensions first,
        /// then falls back to grouping all streams in a GroupBuilderPanel.
        /// </summary>
        public RenderPossibility[] GetRenderPossibilities(RenderPanelItem existingItem, StreamCollection newStreams, string destinationType)
        {
            if (!string.IsNullOrEmpty(destinationType) &&
                destinationType != typeof(GroupBuilderPanel).FullName)
            {
                // Wrong destination type, give up. 
                return null; 
            }
            RenderPossibility[] result = GetRenderPossibilites(existingItem, newStreams);
            // The fallback is only used when children offer nothing and there are streams, so an
            // empty set gives an empty array.
            if (result.Length == 0 && newStreams.Count > 0)
            {
                // No possibilites supplied by child render extensions, but we must provide something
                // So fallback on our own behaviour - a number of streams get packaged into a single render panel. 
                result = new RenderPossibility[1];
                result[0] = new RenderPossibility();
                result[0].RenderAction = RenderAction.Replace;
                result[0].Description = "Insert localizable description here";
                result[0].Name = "Insert localizable name here";
                result[0].DestinationType = typeof(GroupBuilderPanel).FullName;
                result[0].RenderProvider = this;
            }
            else
            {
                // Set the render provider to be the comosite provider. 
                // In this way the high-level code will know to call back here when the user selects an item. 
                foreach (RenderPossibility poss in result)
                {
                    poss.RenderProvider = this;
                }
            }
            return result;
        }

        /// <summary>
        /// Always returns a GroupBuilderPanel, whatever type is asked for.
        /// </summary>
        public object CreateDestination(string destinationType)
        {
            // Don't check destination type, as we know it must be ours. 
            return new GroupBuilderPanel();
        }

        public void RenderRange(RenderPanelItem[] items)
        {
            // Render the streams in all the subsets, and then create 
            // this control and populate it with meta data on the streams 
            // (name and source)
            foreach (RenderPanelItem item in items)
            {
                GroupBuilderPanel panel = item.RenderDestination as GroupBuilderPanel;
                if (panel != null)
                {
                    panel.SetStreams(item.Streams);
                }
            }
        }

        public void UnrenderRange(RenderPanelItem[] items)
        {
           // Nothing to do here, as all done by child extensions
        }

        public bool SupportsBackgroundRendering
        {
            get { return false; }
        }

        public event RenderProgressEventHandler RenderProgress;

        void OnRenderProgress(RenderProgressEventArgs e)
        {
            RenderProgressEventHandler handler = RenderProgress;
            if (handler != null)
                handler(this, e);
        }

        #endregion

        #region Private members
        /// <summary>
        /// Asks every child with a null destination type, so each chooses its own. A child that
        /// throws is skipped and the others are still asked.
        /// </summary>
        RenderPossibility[] GetRenderPossibilites(RenderPanelItem item, StreamCollection streams)
        {
            List<RenderPossibility> result = new List<RenderPossibility>();
            foreach (IRenderExtension extension in RenderExtensions)
            {
                try
                {

                    RenderPossibility[] extensionPossibilities = extension.GetRenderPossibilities(item, streams, null);
                    if (extensionPossibilities != null && extensionPossibilities.Length > 0)
                    {
                        foreach (RenderPossibility possibility in extensionPossibilities)
                        {
                            if (possibility != null)
                            {
                                possibility.RenderProvider = extension;
                                result.Add(possibility);
                            }
                        }
                    }
                }
                catch (Exception)
                {
                }
            }
            return result.ToArray();
        }

        #endregion

        #region Public members

        /// <summary>
        /// Created on first access, so callers can add children before any query.
        /// </summary>
        public System.Collections.Generic.IList<IRenderExtension> RenderExtensions
        {
            get
            {
                if (_extensions == null)
                {
                    _extensions = new System.Collections.Generic.List<IRenderExtension>();
                }
                return _extensions;
            }
        }

        #endregion

        #region Private members

        System.Collections.Generic.IList<IRenderExtension> _extensions;

        #endregion
    }
}
