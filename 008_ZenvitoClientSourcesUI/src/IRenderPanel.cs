using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Interface for a panel that contains rendered streams.
    /// </summary>
    public interface IRenderPanel : IDisposable
    {
        #region Properties

        /// <summary>
        /// Gets the layout format for the panel based on the current render
        /// groups. If no render groups exist, or they are of varying types,
        /// <c>LayoutFormat.Unknown</c> is returned.
        /// </summary>
        LayoutFormat LayoutFormat { get; set; }

        /// <summary>
        /// Gets or sets the layout group for this panel.
        /// </summary>
        RenderGroup RenderGroup { get; set; }

        /// <summary>
        /// Gets or sets whether the panel ignores the aspect ratios of streams in
        /// the render area and fits each stream exactly to the available space.
        /// </summary>
        bool IgnoreAspectRatio { get; set; }

        /// <summary>
        /// Gets the collection of items currently encapsulated within theis
        /// panel.
        /// </summary>
        IList<RenderPanelItem> Items { get; }

        /// <summary>
        /// Gets the collection of items currently selected within the
        /// panel.
        /// </summary>
        IList<RenderPanelItem> SelectedItems { get; }

        /// <summary>
        /// Gets or sets whether the transport control is visible.
        /// </summary>
        bool IsTransportVisible { get; set; }

        /// <summary>
        /// Gets or sets whether all the renders should loop continuously.
        /// </summary>
        bool LoopContinuously { get; set; }

        #endregion

        #region Events

        /// <summary>
        /// Occurs when a render progresses for a particular render
        /// extension.
        /// </summary>
        event ProgressChangedEventHandler RenderProgressChanged;

        /// <summary>
        /// Occurs when a rendering is complete.
        /// </summary>
        event EventHandler RenderComplete;

        /// <summary>
        /// Occurs when the render group for this panel is changed.
        /// </summary>
        event RoutedEventHandler RenderGroupChanged;

        /// <summary>
        /// Handlers receive the WPF SelectionChangedEventArgs, which lists the added and removed
        /// items. Subscribers can therefore react to the delta instead of re-reading SelectedItems.
        /// </summary>
        event SelectionChangedEventHandler SelectionChanged;

        /// <summary>
        /// Occurs when stop all audio streams is requested.
        /// </summary>
        event EventHandler StopAllAudioStreamsRequested;

        #endregion

        #region Methods        

        /// <summary>
        /// This method clears the current render panel item.
        /// </summary>
        void Clear();

        /// <summary>
        /// Stop all the current audio streams.
        /// </summary>
        /// <returns>status of the stop all audio streams action.</returns>
        bool StopAllAudioStreams();

        #endregion
    }
}
