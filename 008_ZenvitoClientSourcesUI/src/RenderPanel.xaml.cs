/*
 * Shows a grid of RenderPanelItem cells in an inner list box and maps a RenderGroup, a layout plus
 * group items keyed by cell index, onto those cells. Registered render extensions decide how each
 * cell's streams are rendered. Setting RenderGroup or LayoutFormat runs ProcessRenderGroup, which
 * conforms the cells to the layout, picks a RenderPossibility per cell, unrenders and renders,
 * replaces the list box contents, and updates the transport bar and selection. Drops arrive
 * through IDragDropAdvisor: drag-drop extensions are asked first, then built-in handling covers
 * cells, whole groups and single streams. Audio is stopped through StopAllAudioStreamsRequested
 * before a cell's audio starts, and _isRendering blocks re-entry and defers Dispose until a render
 * pass ends.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Runtime.Remoting.Messaging;
using System.Diagnostics;
using Zenvito.Client.Sources;
using Zenvito.Client.UI.Windows;
using Zenvito.Common;
using System.Collections.ObjectModel;
using Zenvito.Client.Sources.Util;
using Dranetia.UniversalKeyboard;
using System.Windows.Markup;

namespace Zenvito.Client.Sources.UI
{
	/// <summary>
	/// Interaction logic for RenderPanel.xaml
	/// </summary>
	[ContentProperty("RenderGroup")]
	public partial class RenderPanel : UserControl, IRenderPanel, IDisposable, IDragDropAdvisor
	{
		#region Fields

		/// <summary>
		/// Re-entry guard for selection mirroring. While ListBox_SelectionChanged or
		/// SelectedItems_Changed copies a change between the inner list box and SelectedItems, the
		/// change it causes on the other side is ignored instead of echoing back.
		/// </summary>
		private bool _forcedSelectionChange;
		/// <summary>
		/// Set while the selection is cleared and restored after audio starts, so that re-selection
		/// does not queue another audio restart in ListBox_SelectionChanged.
		/// </summary>
		private bool _forcedAudioChange;
		/// <summary>
		/// True from the start of SetOriginalRenderGroup, SetOriginalLayoutFormat or
		/// ProcessRenderGroup until ProcessRenderGroup's finally block. While it is set, the
		/// RenderGroup and LayoutFormat setters, drag over, drop and double-click do nothing, and
		/// Dispose is deferred.
		/// </summary>
		private bool _isRendering;
		/// <summary>
		/// Set at the start of every drop; ListBox_SelectionChanged reads it to tell selection
		/// changes caused by a drop from user clicks, then clears it.
		/// </summary>
		private bool _isDraggedSource;
		/// <summary>
		/// True when the last built-in drop was a whole RenderGroup, false after a cell or stream
		/// drop; it changes how ListBox_SelectionChanged treats audio.
		/// </summary>
		private bool _isDraggedRenderGroup;
		/// <summary>
		/// Set when Dispose is called during a render pass. ProcessRenderGroup's finally block then
		/// calls Dispose again, and Render stops visiting further extensions once it sees the flag.
		/// </summary>
		private bool _waitingDispose;
		/// <summary>
		/// Static counter shared by all panels; each call to SetRenderPanelItems takes new values
		/// from it to give every cell a distinct Name.
		/// </summary>
		private static long _uniqueRenderPanelId;
		/// <summary>
		/// Asked in list order by GetRenderPossibility; the register methods insert at the front,
		/// so the most recently registered extension is asked first.
		/// </summary>
		private IList<IRenderExtension> _renderExtensions;
		private IList<IDragDropExtension> _dragDropExtensions;
		/// <summary>
		/// The group most recently applied through SetOriginalRenderGroup, rebuilt from the cells
		/// after processing. Double-click restores it, Unrender writes pan, tilt and zoom back into
		/// it, and SwapRenderPanelItems exchanges its entries.
		/// </summary>
		private RenderGroup _originalRenderGroup;
		/// <summary>
		/// Layout last requested through SetOriginalLayoutFormat. Double-click compares it with the
		/// current LayoutFormat to decide whether to zoom into a single view or to return.
		/// </summary>
		private LayoutFormat _originalLayoutFormat;
		/// <summary>
		/// Selected index saved when double-click zooms a cell into the single view, so the cell
		/// can be swapped back and reselected on return.
		/// </summary>
		private int _originalLayoutSelection;
		/// <summary>
		/// Number of background render jobs; CalculateOverallProgress divides the summed
		/// percentages by this plus the foreground count.
		/// </summary>
		private int _backgroundRenderCount;
		private int _foregroundRenderCount;
		/// <summary>
		/// Static list of panels whose Dispose was deferred because they were rendering; every
		/// access locks the list itself.
		/// </summary>
		private static readonly List<RenderPanel> DelayedDisposes;
		/// <summary>
		/// Weak delegate lists backing RenderProgressChanged and RenderComplete, so subscribers are
		/// held weakly.
		/// </summary>
		private WeakMulticastDelegate _renderProgressChangedDelegate;
		private WeakMulticastDelegate _renderCompleteDelegate;
		/// <summary>
		/// Index of the cell to select after a render pass, or -1 when none is pending;
		/// ProcessRenderGroup sets it and SelectItemIfNecessary consumes it.
		/// </summary>
		private int _changedIndex = -1;
		/// <summary>
		/// Background render bookkeeping keyed by worker: the extension it renders with, the event
		/// Render waits on until the worker completes, and its last reported percentage.
		/// </summary>
		private Dictionary<BackgroundWorker, IRenderExtension> _backgroundRenderThreads = new Dictionary<BackgroundWorker, IRenderExtension>();
		private Dictionary<BackgroundWorker, ManualResetEvent> _backgroundRenderEvents = new Dictionary<BackgroundWorker, ManualResetEvent>();
		private Dictionary<BackgroundWorker, int> _backgroundRenderProgress = new Dictionary<BackgroundWorker, int>();
		/// <summary>
		/// Last reported percentage, 0 to 100, of each extension rendering on the calling thread in
		/// the current Render call.
		/// </summary>
		private Dictionary<IRenderExtension, int> _foregroundRenderProgress = new Dictionary<IRenderExtension, int>();
		private List<ISeekableSource> _seekableSources = new List<ISeekableSource>();

		#endregion

		#region Initialization

		/// <summary>
		/// Builds the control's state in an order that matters: the extension lists must exist
		/// before the closing RenderGroup assignment, because that assignment runs a full
		/// ProcessRenderGroup, which iterates _renderExtensions.
		/// </summary>
		public RenderPanel()
		{
			InitializeComponent();

			// Default style for cell containers, looked up from this control's resources; callers
			// may replace it through ItemContainerStyle.
			this.ItemContainerStyle = this.Resources["Default_ItemContainerStyle"] as Style;

			// Registered with handledEventsToo set to true, so Route_MouseRightButtonDown still
			// runs when the list box has already marked a right click as handled.
			_panelListBoxItems.AddHandler(RenderPanelListBox.MouseRightButtonDownEvent, new MouseButtonEventHandler(Route_MouseRightButtonDown), true);

			// SelectedItems is a read-only dependency property, so its collection is created once
			// here and set through the private key; SelectedItems_Changed mirrors every change
			// into the inner list box.
			ObservableCollection<RenderPanelItem> selectedItems = new ObservableCollection<RenderPanelItem>();
			selectedItems.CollectionChanged += new NotifyCollectionChangedEventHandler(SelectedItems_Changed);
			this.SetValue(SelectedItemsPropertyKey, selectedItems);

			_renderExtensions = new List<IRenderExtension>();
			_dragDropExtensions = new List<IDragDropExtension>();
			// With no extensions registered yet, GetRenderPossibility finds nothing for any cell,
			// so this only creates empty cells for the layout.
			this.RenderGroup = new RenderGroup(LayoutFormat.QuadView);
		}

		#endregion

		#region Static Constructor
		/// <summary>
		/// Assigns every static dependency property and routed event field; the instance code
		/// relies on these having been set before any panel exists.
		/// </summary>
		static RenderPanel()
		{
			RenderPanel.DelayedDisposes = new List<RenderPanel>();

			// Default NaN means no aspect constraint in ArrangeOverride; NaN passes
			// Validate_AspectRatio because NaN <= 0 is false. The final true argument prohibits
			// animating the value.
			RenderPanel.AspectRatioProperty = DependencyProperty.Register("AspectRatio", typeof(double), typeof(RenderPanel),
				new FrameworkPropertyMetadata(Double.NaN,
					FrameworkPropertyMetadataOptions.AffectsArrange | FrameworkPropertyMetadataOptions.AffectsRender,
					null, null, true),
					new ValidateValueCallback(RenderPanel.Validate_AspectRatio));

			// Changing IgnoreAspectRatio clears or recomputes AspectRatio and pushes the flag to
			// every video overlay, see IgnoreAspectRatio_Changed.
			RenderPanel.IgnoreAspectRatioProperty = DependencyProperty.Register("IgnoreAspectRatio", typeof(bool), typeof(RenderPanel),
				new FrameworkPropertyMetadata(
					false,
					FrameworkPropertyMetadataOptions.AffectsArrange | FrameworkPropertyMetadataOptions.AffectsRender,
					RenderPanel.IgnoreAspectRatio_Changed));

			// Shares the inner list box's SelectedIndex property identity and coercion; the
			// changed callback pushes each new value down into the inner box.
			RenderPanel.SelectedIndexProperty = RenderPanelListBox.SelectedIndexProperty.AddOwner(typeof(RenderPanel),
				new PropertyMetadata(RenderPanelListBox.SelectedIndexProperty.DefaultMetadata.DefaultValue,
					new PropertyChangedCallback(RenderPanel.SelectedIndexChanged),
					RenderPanelListBox.SelectedIndexProperty.DefaultMetadata.CoerceValueCallback));

			// Reuses the list box's coercion and validation callbacks so values set here are
			// checked the same way as on the inner box.
			RenderPanel.SelectedItemProperty = DependencyProperty.Register("SelectedItem", typeof(RenderPanelItem), typeof(RenderPanel),
				new PropertyMetadata(null, RenderPanel.SelectedItemChanged,
					RenderPanelListBox.SelectedItemProperty.DefaultMetadata.CoerceValueCallback),
					RenderPanelListBox.SelectedItemProperty.ValidateValueCallback);

			// Registered read-only: outside code can change the collection's contents but cannot
			// replace the collection itself.
			RenderPanel.SelectedItemsPropertyKey = DependencyProperty.RegisterReadOnly("SelectedItems", typeof(IList<RenderPanelItem>), typeof(RenderPanel),
				new PropertyMetadata(
					null,
					null,
					RenderPanelListBox.SelectedItemsProperty.DefaultMetadata.CoerceValueCallback),
				RenderPanelListBox.SelectedItemsProperty.ValidateValueCallback);
			RenderPanel.SelectedItemsProperty = RenderPanel.SelectedItemsPropertyKey.DependencyProperty;

			RenderPanel.IsTransportVisibleProperty = DependencyProperty.Register("IsTransportVisible", typeof(bool), typeof(RenderPanel),
				new FrameworkPropertyMetadata(
					false,
					FrameworkPropertyMetadataOptions.AffectsArrange | FrameworkPropertyMetadataOptions.AffectsRender));

			// Registered under the name LooopContinuously; the CLR wrapper LoopContinuously reads
			// and writes it, and OnSourcePlaybackComplete checks it.
			RenderPanel.LooopContinuouslyProperty = DependencyProperty.Register("LooopContinuously", typeof(bool), typeof(RenderPanel),
				new FrameworkPropertyMetadata(
					false));

			// When true, every render pass sets IsTransportVisible from whether the new group has
			// a seekable source.
			RenderPanel.AutoShowTransportProperty = DependencyProperty.Register("AutoShowTransport", typeof(bool), typeof(RenderPanel),
				new FrameworkPropertyMetadata(
					true,
					FrameworkPropertyMetadataOptions.None));

			RenderPanel.IsDoubleClickLayoutChangeAllowedProperty = DependencyProperty.Register("IsDoubleClickLayoutChangeAllowed", typeof(bool), typeof(RenderPanel),
				new FrameworkPropertyMetadata(
					true,
					FrameworkPropertyMetadataOptions.None));

			RenderPanel.RenderPossibilitySelectorProperty = DependencyProperty.Register("RenderPossibilitySelector", typeof(IRenderPossibilitySelector), typeof(RenderPanel),
				new FrameworkPropertyMetadata(
					null,
					FrameworkPropertyMetadataOptions.None));

			RenderPanel.ItemContainerStyleProperty = ItemsControl.ItemContainerStyleProperty.AddOwner(typeof(RenderPanel));

			// Tunnelling preview event raised first by RaiseRenderGroupChanged; a handler that
			// marks it handled suppresses the bubbling RenderGroupChanged.
			RenderPanel.PreviewRenderGroupChangedEvent = EventManager.RegisterRoutedEvent("PreviewRenderGroupChanged", RoutingStrategy.Tunnel, typeof(RoutedEventHandler), typeof(RenderPanel));
			RenderPanel.RenderGroupChangedEvent = EventManager.RegisterRoutedEvent("RenderGroupChanged", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(RenderPanel));
			// Reuses Selector.SelectionChangedEvent, so handlers for the standard selection event
			// also receive the panel's forwarded selection changes.
			RenderPanel.SelectionChangedEvent = System.Windows.Controls.Primitives.Selector.SelectionChangedEvent.AddOwner(typeof(RenderPanel));
		}
		#endregion Static Constructor

		#region Properties
		/// <summary>
		/// Returns the live list, so callers can add or remove extensions directly, bypassing the
		/// front insertion of RegisterRenderExtension.
		/// </summary>
		public IList<IRenderExtension> RenderExtensions
		{
			get
			{
				return _renderExtensions;
			}
		}
		public IList<IDragDropExtension> DragDropExtensions
		{
			get
			{
				return _dragDropExtensions;
			}
		}
		#region Public Dependency Properties
		public double AspectRatio
		{
			get
			{
				return (double)this.GetValue(RenderPanel.AspectRatioProperty);
			}
			set
			{
				this.SetValue(RenderPanel.AspectRatioProperty, value);
			}
		}

		public bool IgnoreAspectRatio
		{
			get
			{
				return (bool)this.GetValue(RenderPanel.IgnoreAspectRatioProperty);
			}
			set
			{
				this.SetValue(RenderPanel.IgnoreAspectRatioProperty, value);
			}
		}

		public bool IsTransportVisible
		{
			get
			{
				return (bool)this.GetValue(RenderPanel.IsTransportVisibleProperty);
			}
			set
			{
				this.SetValue(RenderPanel.IsTransportVisibleProperty, value);
			}
		}

		public bool LoopContinuously
		{
			get
			{
				return (bool)this.GetValue(RenderPanel.LooopContinuouslyProperty);
			}
			set
			{
				this.SetValue(RenderPanel.LooopContinuouslyProperty, value);
			}
		}

		public bool AutoShowTransport
		{
			get
			{
				return (bool)this.GetValue(RenderPanel.AutoShowTransportProperty);
			}
			set
			{
				this.SetValue(RenderPanel.AutoShowTransportProperty, value);
			}
		}

		public bool IsDoubleClickLayoutChangeAllowed
		{
			get
			{
				return (bool)this.GetValue(RenderPanel.IsDoubleClickLayoutChangeAllowedProperty);
			}
			set
			{
				this.SetValue(RenderPanel.IsDoubleClickLayoutChangeAllowedProperty, value);
			}
		}

		public IRenderPossibilitySelector RenderPossibilitySelector
		{
			get
			{
				return this.GetValue(RenderPanel.RenderPossibilitySelectorProperty) as IRenderPossibilitySelector;
			}
			set
			{
				this.SetValue(RenderPanel.RenderPossibilitySelectorProperty, value);
			}
		}

		/// <summary>
		/// Checked only when a cell is dropped from a different panel; drops within the same panel
		/// ignore it.
		/// </summary>
		bool _canAcceptDrops = true;
		public bool CanAcceptDrops
		{
			get
			{
				return _canAcceptDrops;
			}
			set
			{
				_canAcceptDrops = value;
			}
		}

		/// <summary>
		/// Passes straight through to the trackbar; the panel keeps no copy.
		/// </summary>
		public TimeSpan? UserSpecifiedDuration
		{
			get
			{
				return _trackbar.UserSpecifiedDuration;
			}
			set
			{
				_trackbar.UserSpecifiedDuration = value;
			}
		}
		#endregion

		#region Override Dependency Properties

		public Style ItemContainerStyle
		{
			get
			{
				return this.GetValue(RenderPanelListBox.ItemContainerStyleProperty) as Style;
			}
			set
			{
				this.SetValue(RenderPanelListBox.ItemContainerStyleProperty, value);
			}
		}
		#endregion
		#endregion

		/// <summary>
		/// Replaces the content with an empty group in the current layout; goes through the
		/// RenderGroup setter, so it is ignored during a render pass.
		/// </summary>
		public void Clear()
		{
			this.RenderGroup = new RenderGroup(this.LayoutFormat);
		}

		/// <summary>
		/// During a render pass the panel is queued and flagged instead of torn down;
		/// ProcessRenderGroup's finally block calls Dispose again once rendering ends. Repeated
		/// calls while rendering add the panel only once.
		/// </summary>
		public void Dispose()
		{
			if (_isRendering)
			{
				_waitingDispose = true;
				lock (DelayedDisposes)
				{
					if (!DelayedDisposes.Contains(this))
					{
						DelayedDisposes.Add(this);
					}
				}
			}
			else
			{
				// Clear unrenders every cell by applying an empty group; the extension lists are
				// emptied after it so unrendering can still reach the extensions.
				Clear();
				_renderExtensions.Clear();
				_dragDropExtensions.Clear();
				lock (DelayedDisposes)
				{
					DelayedDisposes.Remove(this);
				}

				// The trackbar is disposed last, after the empty group has already reset its
				// transport.
				_trackbar.Dispose();
			}
		}
		#region Render Extensions
		/// <summary>
		/// Adds a <see cref="IRenderExtension"/> to the <see cref="RenderPanel"/>.
		/// </summary>
		/// <param name="extension">The <see cref="IRenderExtension"/> being added.</param>
		public void RegisterRenderExtension(IRenderExtension extension)
		{
			// Front insertion means the newest extension is asked first, so its possibilities come
			// first in the results and win when GetRenderPossibility falls back to the first
			// entry.
			_renderExtensions.Insert(0, extension);
		}

		/// <summary>
		/// Returns a registered <see cref="IRenderExtension"/> of the specified Type.
		/// </summary>
		/// <typeparam name="T">The Type of the <see cref="IRenderExtension"/> to be returned.</typeparam>
		/// <returns>Returns an object that derives from <see cref="IRenderExtension"/> and matches the Type T.</returns>
		public T GetRegisteredRenderExtension<T>() where T : class, IRenderExtension
		{
			// Returns the first match in list order, which is the most recently registered
			// extension of type T; null when none matches.
			foreach (IRenderExtension extension in _renderExtensions)
			{
				if (extension is T)
				{
					return extension as T;
				}
			}
			return null;
		}
		#endregion

		#region Drag Drop Extensions
		public void RegisterDragDropExtension(IDragDropExtension extension)
		{
			// Front insertion gives the newest drag-drop extension first say in OnDragOver and
			// OnDragDrop.
			_dragDropExtensions.Insert(0, extension);
		}
		#endregion

		#region Structure Layout

		public LayoutFormat LayoutFormat
		{
			get
			{
				// Reads the layout the inner list box is showing, which ProcessRenderGroup sets on
				// each pass.
				return _panelListBoxItems.Layout;
			}
			set
			{
				if (_isRendering)
				{
					return;
				}

				// NotSet is treated as SingleView; the current original group is then re-laid out
				// in the new format.
				if (value == LayoutFormat.NotSet)
				{
					value = LayoutFormat.SingleView;
				}

				this.SetOriginalLayoutFormat(value, null);
			}
		}

		public RenderGroup RenderGroup
		{
			get
			{
				// Builds a new group from the cells on every read, so editing the returned group
				// changes nothing on screen until it is assigned back, as DragDropStream does.
				return this.GetRenderGroup();
			}
			set
			{
				if (_isRendering)
				{
					return;
				}

				this.SetOriginalRenderGroup(value, null);
			}
		}

		public void RefreshTrackbar()
		{
			_trackbar.Refresh();
		}

		public List<ISeekableSource> SeekableSources
		{
			get { return _seekableSources; }
			protected set { _seekableSources = value; }
		}
		/// <summary>
		/// Each cell adds its own entry to the group; the layout comes from the inner list box, not
		/// from _originalRenderGroup.
		/// </summary>
		protected virtual RenderGroup GetRenderGroup()
		{
			RenderGroup group = new RenderGroup();
			group.Layout = this.LayoutFormat;
			foreach (RenderPanelItem panItem in _panelListBoxItems.Items)
			{
				panItem.AddToRenderGroup(group);
			}
			return group;
		}
		/// <summary>
		/// Null becomes an empty SingleView group; otherwise a new group is built from the given
		/// one. After processing, _originalRenderGroup is replaced by the group rebuilt from the
		/// cells, so it reflects what was actually placed, including UniqueIds.
		/// </summary>
		protected void SetOriginalRenderGroup(RenderGroup group, RenderPanelItem dropTarget)
		{
			_isRendering = true;

			if (group == null)
			{
				_originalRenderGroup = new RenderGroup(LayoutFormat.SingleView);
			}
			else
			{
				_originalRenderGroup = new RenderGroup(group);
			}

			this.SetOriginalLayoutFormat(_originalRenderGroup.Layout, dropTarget);

			_originalRenderGroup = this.RenderGroup;
		}

		/// <summary>
		/// Re-applies _originalRenderGroup under the given format, then records the layout the list
		/// box actually ended up with.
		/// </summary>
		protected void SetOriginalLayoutFormat(LayoutFormat format, RenderPanelItem dropTarget)
		{
			_isRendering = true;

			_originalLayoutFormat = format;
			this.ProcessRenderGroup(_originalRenderGroup, format, dropTarget);

			_originalLayoutFormat = this.LayoutFormat;
		}

		/// <summary>
		/// Core render pass. It conforms the current cells to the format, chooses a
		/// RenderPossibility per cell, collects cells to unrender and render, applies both,
		/// replaces the list box items, updates the transport and picks a cell to select. The
		/// finally block clears _isRendering even when a step throws.
		/// </summary>
		protected void ProcessRenderGroup(RenderGroup group, LayoutFormat format, RenderPanelItem dropTarget)
		{
			_isRendering = true;

			// Handle cross-thread calling this method.
			if (!this.CheckAccess())
			{
				// Calls from other threads are marshalled synchronously at Background priority and
				// re-run on the UI thread; the calling thread only returns after that pass
				// completes.
				this.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Background,
											new System.Windows.Forms.MethodInvoker(delegate
														{
															this.ProcessRenderGroup(group, format, dropTarget);
														}));

				return;
			}

			try
			{
				/* 1.  Get source cells, aka the current RenderPanelItems */
				int formatPercentLength = LayoutHelper.GetLayoutFormatPercentages(format).Length;
				int count = _panelListBoxItems.Items.Count;
				RenderPanelItem[] existing = new RenderPanelItem[count];
				for (int i = 0; i < count; i++)
				{
					existing[i] = _panelListBoxItems.Items[i] as RenderPanelItem;
				}

				/* 2.  Determine if the current RenderPanelItems conform to the new format.  */
				RenderPanelItem[] target = this.ConformToLayout(existing, format);
				if (target == null)
				{
					target = new RenderPanelItem[0];
				}

				if (target.Length != formatPercentLength)
				{
					target = new RenderPanelItem[formatPercentLength];
					// Example: four existing cells and a one-cell format give a target of
					// existing[0] only; cells 1 to 3 stay in unrenderGroup and are unrendered.
					for (int i = 0; i < Math.Min(count, formatPercentLength); i++)
					{
						target[i] = existing[i];
					}
				}
				List<RenderPanelItem> renderGroup = new List<RenderPanelItem>();

				// Starts with every existing cell; each cell kept in the target is removed below,
				// so whatever remains is unrendered.
				List<RenderPanelItem> unrenderGroup = new List<RenderPanelItem>(existing);

				/* 3.  Deconstruct this bulk operation into manageable pieces.  Essentially, apply/test each RenderGroupItem to each of the obtained RenderPanelItems. */
				for (int i = 0; i < target.Length; i++)
				{
					/* Handle empty cells (RenderPanelItems to avoid NullPointerExceptions) */
					if (target[i] == null)
					{
						// Empty slots get a fresh cell so the steps below never meet a null cell.
						target[i] = new RenderPanelItem();

					}
					else
					{
						unrenderGroup.Remove(target[i]);
					}

					RenderPanelItem source = target[i];

					/* Get matching RenderGroupItem based on DestinationIndex.  If no RenderGroupItem is found, we still have to process the RenderPanelItem. */
					RenderGroupItem item = null;
					// Group items are keyed by cell index; a missing key leaves item null, and the
					// cell is still processed with an empty group item.
					group.Items.TryGetValue(i, out item);

					if (source != null && item != null)
					{
						/* If we are replacing a streams... swap unique identifiers.  Retain streamId */
						source.UniqueId = item.UniqueId;
					}

					RenderPossibility result = null;

					int oldIndex = source.DestinationIndex;
					// DestinationIndex is set to the target slot only while extensions are asked,
					// then restored; SetRenderPanelItems assigns final indices afterwards.
					source.DestinationIndex = i;

					if (item == null)
						item = new RenderGroupItem(); // we still have to find an appriate RenderPossibility

					// Only the cell that received a drop may prompt the user through
					// RenderPossibilitySelector when several possibilities exist.
					bool promptRenderPossibilitySelection = object.ReferenceEquals(source, dropTarget);

					result = GetRenderPossibility(source, item, promptRenderPossibilitySelection);

					source.DestinationIndex = oldIndex;

					if (result != null)
					{
						switch (result.RenderAction)
						{
							// The cell already shows what the group item asks for, so it is
							// neither unrendered nor rendered again.
							case RenderAction.UpToDate:
								continue;
							case RenderAction.Replace:
								RenderPanelItem replacement = GenerateRenderPanelItem(item, result);
								// An audio replacement landing on a cell with one video stream is
								// merged in: the audio stream is appended to the existing cell,
								// which is rendered again instead of replaced.
								if (source.Streams.Count == 1 && replacement.RenderExtension is AudioRenderExtension && source.RenderExtension is VideoRenderExtension)
								{
									existing[i].Streams.Add(replacement.Streams[0]);
									target[i] = existing[i];
									renderGroup.Add(existing[i]);
								}
								else if (source.Streams.Count >= 2 && replacement.RenderExtension is AudioRenderExtension)
								{
									// A cell with two or more streams has its second stream
									// swapped for the new audio stream, and the existing cell is
									// kept and rendered again.
									existing[i].Streams.Remove(existing[i].Streams[1]);
									existing[i].Streams.Add(replacement.Streams[0]);
									target[i] = existing[i];
									renderGroup.Add(existing[i]);
								}
								else
								{
									// Any other replacement queues the old cell for unrendering
									// and puts a newly generated cell in its slot.
									unrenderGroup.Add(source);
									source = replacement;
									target[i] = source;
									renderGroup.Add(source);
								}
								break;
							case RenderAction.AddReplace:
								// The old cell is unrendered and a new cell is generated; it keeps
								// the old cell's streams, then gets each group item stream it does
								// not already contain.
								unrenderGroup.Add(source);
								StreamCollection lastStreams = source.Streams;

								source = GenerateRenderPanelItem(item, result);
								if (lastStreams.Count > 0)
								{
									source.Streams.AddRange(lastStreams);
								}
								foreach (IStream stream in item.Streams)
								{
									if (!source.Streams.Contains(stream))
									{
										source.Streams.Add(stream);
									}
								}
								target[i] = source;
								renderGroup.Add(source);
								break;
							case RenderAction.Add:
								// The group item's streams are appended to the existing cell,
								// which is then rendered again with them.
								foreach (IStream stream in item.Streams)
								{
									source.Streams.Add(stream);
								}
								renderGroup.Add(source);
								break;
							default:
								break;
						}
					}
				}



				/* 4. Render/Unrender
				 * 5. Update RenderPanelItems
				 * 6. Update transport bar.
				 * 7. Select RenderPanelItem if necessary.  Useful when RenderPanelItems previously shown are unrendered. */
				RemovePlaybackCompleteHandler(this.RenderGroup);

				// Leftover cells are unrendered before the chosen cells are rendered.
				Unrender(unrenderGroup);
				Render(renderGroup);

				// The new layout is set before the items are replaced, so the list box arranges
				// the new cells in it.
				this._panelListBoxItems.Layout = format;

				this.SetRenderPanelItems(target);

				// Transport and trackbar get the new group's seekable transport, or null when the
				// group has none, which detaches both from the old source.
				ITransport seekableSource = null;
				if (group != null)
				{
					ISeekableSource seekableGroup = group.GetSeekableSource();
					if (seekableGroup != null)
						seekableSource = seekableGroup.Transport;
				}
				_transport.Transport = seekableSource;
				_trackbar.Transport = seekableSource;

				this.AddPlaybackCompleteHandler(group);

				if (this.AutoShowTransport)
				{
					// A null group clears the local value so the property falls back to its
					// default, false; otherwise the transport shows only for seekable groups.
					if (group == null)
						this.ClearValue(RenderPanel.IsTransportVisibleProperty);
					else
						this.IsTransportVisible = seekableSource != null;
				}

				// With an unchanged cell count, the first slot that received a new non-empty cell,
				// or whose cell lost all its streams, becomes the cell to select. Example: a
				// stream dropped into cell 2 of four makes target[2] a new cell with streams, so
				// _changedIndex becomes 2. A different count keeps the current selection, or 0
				// when none.
				if (existing.Length == target.Length)
				{
					for (int i = 0; i < target.Length; i++)
					{
						if (existing[i] != target[i] && target[i].Streams.Count > 0 && target[i].DestinationIndex != -1)
						{
							_changedIndex = i;
							break;
						}
						else if (existing[i].Streams.Count != target[i].Streams.Count && target[i].Streams.Count == 0)
						{
							_changedIndex = i;
							break;
						}
					}
				}
				else
				{
					if (SelectedIndex >= 0)
						_changedIndex = SelectedIndex;
					else
						_changedIndex = 0;
				}
				this.SelectItemIfNecessary();
			}
			finally
			{
				// Clearing the flag here lets the deferred Dispose run now that rendering has
				// finished.
				_isRendering = false;
				if (_waitingDispose)
				{
					_waitingDispose = false;
					Dispose();
				}
			}
		}

		/// <summary>
		/// Subscribes to the group's seekable source so playback looping can be handled;
		/// RemovePlaybackCompleteHandler must see the same source for the pair to match.
		/// </summary>
		protected virtual void AddPlaybackCompleteHandler(RenderGroup group)
		{
			if (group == null)
				return;
			ISeekableSource seekable = group.GetSeekableSource();
			if (seekable != null)
				seekable.PlaybackComplete += new PlaybackCompleteEventHandler(this.OnSourcePlaybackComplete);
		}

		protected virtual void RemovePlaybackCompleteHandler(RenderGroup group)
		{
			if (group == null)
				return;
			ISeekableSource seekable = group.GetSeekableSource();
			// Removal uses a new delegate for the same instance and method, which matches the one
			// added in AddPlaybackCompleteHandler.
			if (seekable != null)
				seekable.PlaybackComplete -= new PlaybackCompleteEventHandler(this.OnSourcePlaybackComplete);
		}

		/// <summary>
		/// Restarts playback when LoopContinuously is set. A negative rate jumps to the end and
		/// plays backward; otherwise playback jumps to the start. A rate of 0 restarts at 1.
		/// Example: rate -2 calls PlayEOF, then Play(-2).
		/// </summary>
		protected virtual void OnSourcePlaybackComplete(object sender, EventArgs e)
		{
			if (!this.Dispatcher.CheckAccess())
			{
				// Playback completion may be raised off the UI thread, so the handler re-queues
				// itself asynchronously on the dispatcher.
				this.Dispatcher.BeginInvoke(new EventHandler(OnSourcePlaybackComplete), new object[] { sender, e });
				return;
			}
			if (!LoopContinuously)
				return;
			ISeekableSource source = RenderGroup.GetSeekableSource();
			if (source == null)
				return;
			double rate = source.Rate;
			if (rate == 0)
				rate = 1;
			if (source.Rate < 0)
				source.PlayEOF();
			else
				source.PlayBOF();
			source.Play(rate);
		}

		/// <summary>
		/// Two passes over the list box: first detach and remove cells not in the new list, then
		/// insert new cells in order and stamp every cell with index, advisor, a new name and
		/// owner. Aspect ratio is recomputed and RenderGroupChanged raised last.
		/// </summary>
		protected void SetRenderPanelItems(IEnumerable<RenderPanelItem> items)
		{
			List<RenderPanelItem> itemsList = new List<RenderPanelItem>(items);

			// Remove exclusive
			for (int i = 0; i < _panelListBoxItems.Items.Count; i++)
			{
				RenderPanelItem panItem = (RenderPanelItem)_panelListBoxItems.Items[i];
				if (!itemsList.Contains(panItem))
				{
					panItem.MouseDoubleClick -= new MouseButtonEventHandler(this.RenderPanelItem_MouseDoubleClick);
					panItem.DestinationIndex = -1;
					panItem.DragDropAdvisor = null;
					// The index is stepped back because RemoveAt shifts the following cells down
					// one place.
					_panelListBoxItems.Items.RemoveAt(i--);
				}
			}

			// Add all
			int index = 0;
			foreach (RenderPanelItem item in items)
			{
				if (!_panelListBoxItems.Items.Contains(item))
				{
					// The double-click handler is attached only on insertion and detached only on
					// removal, so each cell holds it once.
					item.MouseDoubleClick += new MouseButtonEventHandler(this.RenderPanelItem_MouseDoubleClick);
					_panelListBoxItems.Items.Insert(index, item);
				}

				// Set all
				item.DestinationIndex = index++;
				item.DragDropAdvisor = (IDragDropAdvisor)this;
				item.Name = string.Format("RenderPanelItem_{0}", _uniqueRenderPanelId++);
				item.Owner = this;
			}

			if (this.IgnoreAspectRatio)
			{
				this.ClearValue(RenderPanel.AspectRatioProperty);
			}
			else
			{
				// With IgnoreAspectRatio off, the panel ratio follows the most common cell ratio.
				this.AspectRatio = this.DetermineDominateAspectRatio();
			}
			this.RaiseRenderGroupChanged();
		}

		/// <summary>
		/// Default conforming keeps the first cells in order up to the layout's cell count and
		/// leaves extra slots null for ProcessRenderGroup to fill.
		/// </summary>
		protected virtual RenderPanelItem[] ConformToLayout(RenderPanelItem[] pRenderPanelItems, LayoutFormat format)
		{
			int len = LayoutHelper.GetLayoutFormatPercentages(format).Length;
			RenderPanelItem[] panItems = new RenderPanelItem[len];
			for (int i = 0; i < Math.Min(len, pRenderPanelItems.Length); i++)
			{
				panItems[i] = pRenderPanelItems[i];
			}
			return panItems;
		}

		/// <summary>
		/// A null possibility gives an empty cell; otherwise the new cell is built from the group
		/// item, and the possibility's provider creates a destination of the chosen type.
		/// </summary>
		private static RenderPanelItem GenerateRenderPanelItem(RenderGroupItem item, RenderPossibility possibility)
		{
			if (possibility == null)
				return new RenderPanelItem();
			
			return new RenderPanelItem(item)
						{
							RenderExtension = possibility.RenderProvider,
							RenderDestination = possibility.RenderProvider.CreateDestination(possibility.DestinationType)
						};
		}
		/// <summary>
		/// Collects possibilities from every extension, tagging each with its provider, and chooses
		/// one. With several results and prompting on, the selector chooses, or the first is taken
		/// when there is no selector. Otherwise an UpToDate possibility is preferred, then the
		/// first result. Example: two results, prompting on, the selector returns null and neither
		/// is UpToDate, so null is returned and the cell is left unchanged.
		/// </summary>
		private RenderPossibility GetRenderPossibility(RenderPanelItem panel, RenderGroupItem item, bool promptRenderPossibilitySelection)
		{

			RenderPossibility result = null;
			List<RenderPossibility> results = new List<RenderPossibility>();

			if (item == null)
				return null;

			foreach (IRenderExtension ext in _renderExtensions)
			{
				try
				{
					RenderPossibility[] possibilities = ext.GetRenderPossibilities(panel, item.Streams, item.RenderDestinationType);
					if (possibilities != null && possibilities.Length > 0)
					{
						foreach (RenderPossibility possibility in possibilities)
						{
							if (possibility != null)
							{
								possibility.RenderProvider = ext;
								results.Add(possibility);
							}

						}
					}
				}
				catch (Exception ex)
				{
					// A failing extension is logged and skipped so the remaining extensions are
					// still asked.
					Trace.WriteLine(String.Format("RenderExtension: {0} failed to get render possibilites: DestinationType: [{1}] Item:{2} - Exception: {3}", ext.GetType(), item.RenderDestinationType, panel, ex));
				}
			}
			// When the requested destination type matched nothing, every extension is asked again
			// with no destination type.
			if (results.Count == 0 && !String.IsNullOrEmpty(item.RenderDestinationType))
			{
				foreach (IRenderExtension ext in _renderExtensions)
				{
					try
					{
						RenderPossibility[] possibilities = ext.GetRenderPossibilities(panel, item.Streams, null);
						if (possibilities != null && possibilities.Length > 0)
						{
							foreach (RenderPossibility possibility in possibilities)
							{
								if (possibility != null)
								{
									possibility.RenderProvider = ext;
									results.Add(possibility);
								}

							}
						}
					}
					catch (Exception ex)
					{
						Trace.WriteLine(String.Format("RenderExtension: {0} failed to get render possibilites: DestinationType: [{1}] Item:{2} - Exception: {3}", ext.GetType(), item.RenderDestinationType, panel, ex));
					}
				}
			}
			if (results.Count > 1)
			{
				if(promptRenderPossibilitySelection)
				{ 
					IRenderPossibilitySelector selector = this.RenderPossibilitySelector;
					if (selector != null)
					{
						result = selector.GetRenderPossibility(results);
						if (result != null)
						{
							// The chosen destination type is written back to the group item, which
							// stays attached to the group.
							item.RenderDestinationType = result.DestinationType;
						}
                    }
                    else
                    {
                        result = results[0];
                    }
                }
			}
			// if there was an Up2Date option, favor that.
			if (result == null)
			{
				foreach (RenderPossibility possibility in results)
				{
					if (possibility.RenderAction == RenderAction.UpToDate)
					{
						result = possibility;
						break;
					}
				}
			}
			// At this point, we should just go grittily and pick the first one available.
			if (result == null && results.Count > 0)
			{
				if (results.Count == 1 || !promptRenderPossibilitySelection)
				{
					result = results[0];
				}
			}
			return result;
		}

		/// <summary>
		/// Groups cells by extension and renders each group with one RenderRange call, reporting
		/// progress per extension. Audio is restricted to one cell per group: the first cell with
		/// audio keeps it, and differing audio on the others is unrendered. Failed cells are marked
		/// red, and RenderComplete is raised at the end.
		/// </summary>
		private void Render(IEnumerable<RenderPanelItem> items)
		{
			if (items == null)
				return;
			Dictionary<IRenderExtension, List<RenderPanelItem>> map = new Dictionary<IRenderExtension, List<RenderPanelItem>>();
			foreach (RenderPanelItem item in items)
			{
				if (item.RenderExtension != null)
				{
					if (map.ContainsKey(item.RenderExtension))
					{
						map[item.RenderExtension].Add(item);
					}
					else
					{
						List<RenderPanelItem> pItems = new List<RenderPanelItem>() { item };
						map.Add(item.RenderExtension, pItems);
					}
				}
			}
			// Progress counters start over for each call; each extension counts as one foreground
			// job at 0 percent.
			_backgroundRenderCount = 0;
			_foregroundRenderCount = 0;
			_backgroundRenderProgress.Clear();
			_foregroundRenderProgress.Clear();
			foreach (IRenderExtension ext in map.Keys)
			{
				_foregroundRenderCount++;
				_foregroundRenderProgress.Add(ext, 0);
			}
			// Whether any cell already plays a rendered audio stream; video extensions are told
			// not to render audio when one does.
			bool hasAudio = IsPlayingAudio();
			RenderPanelItem audioPanelItem = null;
			foreach (IRenderExtension ext in map.Keys)
			{
				ext.RenderProgress += new RenderProgressEventHandler(this.providerForeGroundRenderProgress);
				RenderPanelItem[] groupedItems = map[ext].ToArray();
				try
				{
					if (ext is VideoRenderExtension)
					{
						VideoRenderExtension videoExt = ext as VideoRenderExtension;
						videoExt.RenderAudio = !hasAudio;
					}
					else if (ext is AudioRenderExtension)
                    {
						// Before an audio extension renders, subscribers are asked to stop all
						// audio.
						RequestStopAllAudioStreams();
                    }

					foreach (RenderPanelItem pItem in groupedItems)
					{
						// Example: cells A with video only, then B with video and audio. A leaves
						// hasAudio false and sets audioPanelItem to A; B sets hasAudio true and
						// audioPanelItem to B; later cells are skipped, so B holds the audio.
						if (!hasAudio)
						{
							hasAudio = this.PanelHasAudio(pItem);
							audioPanelItem = pItem;
						}
						pItem.EnableAudio = true;
						pItem.Foreground = Brushes.DimGray;
					}
					using (new ActionTimer(string.Format("Rendering {0} PanelItems", groupedItems.Length), ext is VideoRenderExtension))
					{
						ext.RenderRange(groupedItems);
					}

					// If another cell in the same group rendered a different audio stream, that
					// audio is unrendered; the chosen cell's audio is then unrendered and
					// restarted through StartPlayingAudio.
					if (hasAudio && audioPanelItem != null)
					{
						bool unrender = false;
						IStreamRenderInfo audioInfo = audioPanelItem.StreamRenderInfos.FindByType(StreamType.Audio);
						if (audioInfo != null)
						{
							foreach (RenderPanelItem pItem in groupedItems)
							{
								if (pItem != audioPanelItem)
								{
									IStreamRenderInfo info = pItem.StreamRenderInfos.FindByType(StreamType.Audio);
									if (info != null && info.Stream != audioInfo.Stream)
									{
										info.Unrender();
										unrender = true;
									}
								}
							}
							if (unrender)
							{
								audioInfo.Unrender();
								this.StartPlayingAudio(audioPanelItem);
							}
						}
					}
					foreach (RenderPanelItem pItem in groupedItems)
					{
						foreach (IStreamRenderInfo info in pItem.StreamRenderInfos)
						{
							// Removing before adding keeps exactly one VideoSizeChanged
							// subscription per render info, even when a cell is rendered again.
							info.VideoSizeChanged -= new EventHandler(OnVideoSizeChanged);
							info.VideoSizeChanged += new EventHandler(OnVideoSizeChanged);

							IVideoOverlay overlay = info.VideoOverlay;
							if (overlay != null)
							{
								overlay.IgnoreAspectRatio = this.IgnoreAspectRatio;
							}
						}
					}
				}
				catch (RenderRangeException ex)
				{
					// Each failure is matched to its cell by destination reference; the cell loses
					// its destination, shows the error text in red, and the remote stream count is
					// decremented.
					foreach (RenderException subEx in ex.Failures)
					{
						foreach (RenderPanelItem pItem in groupedItems)
						{
							if (object.ReferenceEquals(pItem.RenderDestination, subEx.RenderDestination))
							{
								pItem.RenderDestination = null;
								pItem.Foreground = Brushes.Red;
								pItem.Text = Properties.Resources.UnknownError;

								DecrementRemoteStream(subEx.Stream);
								break;
							}
						}
					}
					Trace.WriteLine(ex);
				}
				catch (RenderException ex)
				{
					foreach (RenderPanelItem pItem in groupedItems)
					{
						if (object.ReferenceEquals(pItem.RenderDestination, ex.RenderDestination))
						{
							pItem.RenderDestination = null;
							pItem.Foreground = Brushes.Red;
							pItem.Text = Properties.Resources.UnknownError;

							DecrementRemoteStream(ex.Stream);
							break;
						}
					}
				}
				// An extension counts as complete once its RenderRange returns or fails, so
				// overall progress reaches 100 when all have finished.
				_foregroundRenderProgress[ext] = 100;
				this.UpdateProgress();
				ext.RenderProgress -= new RenderProgressEventHandler(this.providerForeGroundRenderProgress);
				// A Dispose requested during the pass stops remaining extensions from being
				// rendered.
				if (_waitingDispose)
					break;
			}

			if (_backgroundRenderEvents.Count > 0)
			{
				ManualResetEvent[] renderEvents = new ManualResetEvent[_backgroundRenderEvents.Values.Count];
				_backgroundRenderEvents.Values.CopyTo(renderEvents, 0);

				// Waits for all background render events, polling every 2 milliseconds and pumping
				// Windows Forms messages in between so the UI thread keeps processing.
				while (!WaitHandle.WaitAll(renderEvents, 2, false))
				{
					System.Windows.Forms.Application.DoEvents();
				}

				foreach (ManualResetEvent renderEvent in _backgroundRenderEvents.Values)
				{
					renderEvent.Close();
				}
				_backgroundRenderEvents.Clear();
			}
			OnRenderComplete(this, EventArgs.Empty);

		}

		/// <summary>
		/// Finds the cell owning the render info that raised the event; for a camera stream it
		/// copies the camera's aspect ratio to the cell and recomputes the panel ratio unless
		/// IgnoreAspectRatio is set. It stops at the first match.
		/// </summary>
		protected virtual void OnVideoSizeChanged(object sender, EventArgs e)
		{
			foreach (RenderPanelItem item in this.Items)
			{
				foreach (IStreamRenderInfo info in item.StreamRenderInfos)
				{
					if (info == sender)
					{
						ICamera camera = info.Stream as ICamera;
						if (camera != null)
						{
							item.AspectRatio = camera.AspectRatio;
							if (!this.IgnoreAspectRatio)
							{
								this.AspectRatio = this.DetermineDominateAspectRatio();
							}
							return;
						}
					}
				}
			}
		}


		/// <summary>
		/// Progress from an extension is recorded only if it is part of the current Render call;
		/// the overall percentage is re-raised either way.
		/// </summary>
		private void providerForeGroundRenderProgress(object sender, RenderProgressEventArgs e)
		{
			IRenderExtension ext = sender as IRenderExtension;
			if (ext != null && _foregroundRenderProgress.ContainsKey(ext))
			{
				_foregroundRenderProgress[ext] = e.ProgressPercentage;
			}
			UpdateProgress();
		}

		private void backgroundWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			BackgroundWorker w = sender as BackgroundWorker;
			if (_backgroundRenderProgress.ContainsKey(w))
			{
				_backgroundRenderProgress[w] = e.ProgressPercentage;
			}
			UpdateProgress();
		}

		private void UpdateProgress()
		{
			int overallProgress = CalculateOverallProgress();
			OnRenderProgressChanged(this, new RenderProgressEventArgs(overallProgress));
		}

		/// <summary>
		/// Average of all recorded percentages over the total job count, using integer division.
		/// Example: two foreground extensions at 100 and 50 with no background jobs give 150 / 2 =
		/// 75. With no jobs it returns 0.
		/// </summary>
		private int CalculateOverallProgress()
		{
			int prog = 0;
			foreach (int progressValue in _backgroundRenderProgress.Values)
			{
				prog += progressValue;
			}
			foreach (int progressValue in _foregroundRenderProgress.Values)
			{
				prog += progressValue;
			}
			int count = _foregroundRenderCount + _backgroundRenderCount;
			if (count > 0)
			{
				prog /= count;
			}
			return prog;
		}

		/// <summary>
		/// Forwards an extension's progress through the first worker mapped to that extension, so
		/// backgroundWorker_ProgressChanged records it under that worker.
		/// </summary>
		private void renderExtensionBackgroundRenderProgress(object sender, RenderProgressEventArgs e)
		{
			IRenderExtension ext = sender as IRenderExtension;
			if (ext != null)
			{
				foreach (KeyValuePair<BackgroundWorker, IRenderExtension> pair in _backgroundRenderThreads)
				{
					if (pair.Value == ext)
					{
						pair.Key.ReportProgress(e.ProgressPercentage);
						break;
					}
				}
			}
		}

		/// <summary>
		/// Signals the worker's event so the wait in Render can finish, then removes and disposes
		/// the worker; untracked workers are ignored.
		/// </summary>
		private void backgroundRenderer_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			BackgroundWorker w = sender as BackgroundWorker;
			if (_backgroundRenderThreads.ContainsKey(w))
			{
				if (_backgroundRenderEvents.ContainsKey(w))
				{
					_backgroundRenderEvents[w].Set();
				}
				_backgroundRenderThreads.Remove(w);
				w.Dispose();
			}
		}

		/// <summary>
		/// The whole list is rendered with the first cell's extension, so every cell in the list is
		/// expected to share it.
		/// </summary>
		private void backgroundRenderer_DoWork(object sender, DoWorkEventArgs e)
		{
			List<RenderPanelItem> list = e.Argument as List<RenderPanelItem>;
			if (list != null && list.Count > 0)
			{
				IRenderExtension ext = list[0].RenderExtension;
				ext.RenderProgress += new RenderProgressEventHandler(this.renderExtensionBackgroundRenderProgress);
				ext.RenderRange(list.ToArray());
			}
		}

		/// <summary>
		/// Groups cells by extension and unrenders each group. Pan, tilt and zoom of the unrendered
		/// cells are saved into _originalRenderGroup, and every cell is stripped of extension and
		/// destination. If any unrendered cell carried audio channels, audio is re-rendered on the
		/// first remaining audio-capable cell.
		/// </summary>
		private void Unrender(IEnumerable<RenderPanelItem> items)
		{
			if (items == null)
				return;
			Dictionary<IRenderExtension, List<RenderPanelItem>> map = new Dictionary<IRenderExtension, List<RenderPanelItem>>();
			foreach (RenderPanelItem item in items)
			{
				foreach (IStreamRenderInfo info in item.StreamRenderInfos)
				{
					info.VideoSizeChanged -= new EventHandler(OnVideoSizeChanged);
				}
				if (item.RenderExtension != null)
				{
					// Cleanup runs only on cells that were rendered by an extension.
					item.CleanupTag();
					if (map.ContainsKey(item.RenderExtension))
					{
						map[item.RenderExtension].Add(item);
					}
					else
					{
						List<RenderPanelItem> pItems = new List<RenderPanelItem>();
						pItems.Add(item);
						map.Add(item.RenderExtension, pItems);
					}
				}
			}
			bool hold = false;																		
			foreach (IRenderExtension ext in map.Keys)
            {
				foreach (RenderPanelItem pItem in map[ext].ToArray())
                {
					// Remembers that audio is being taken away, so audio can be handed to another
					// cell at the end.
					if (pItem.Streams.AudioChannels.Count > 0)
                    {
						hold = true;
                    }
				}
				try
				{
					ext.UnrenderRange(map[ext].ToArray());

					// record ptz of the streams being unrendered, preserving it for later use
					foreach (RenderPanelItem rpItem in items)
					{
						foreach (KeyValuePair<int, RenderGroupItem> groupItem in _originalRenderGroup.Items)
						{
							RenderGroupItem mainItem = groupItem.Value;
							// Only cells whose UniqueId matches an original group item and that
							// hold a nonzero ValidPtz update that item, so later renders can
							// restore the view.
							if (rpItem.UniqueId == mainItem.UniqueId && rpItem.ValidPtz != 0)
							{
								mainItem.Pan = rpItem.Pan;
								mainItem.Tilt = rpItem.Tilt;
								mainItem.Zoom = rpItem.Zoom;
								mainItem.ValidPtz = rpItem.ValidPtz;
							}
						}
					}
				}
				catch (RenderRangeException ex)
				{
					Trace.WriteLine(ex);
				}
				catch (RenderException ex)
				{
					Trace.WriteLine(ex);
				}

			}

			// Cleared on every given cell, including cells whose extension failed to unrender.
			foreach (RenderPanelItem item in items)
			{
				item.RenderExtension = null;
				item.RenderDestination = null;
			}

			if (hold)
            {
				// Cells just unrendered now have no extension and are skipped; the first other
				// cell with audio enabled and audio content is rendered again, and the method
				// returns.
				foreach (RenderPanelItem item in Items)
				{
					if (item.EnableAudio && item.RenderExtension != null)
					{
						try
						{
							if (item.RenderExtension is AudioRenderExtension)
							{
								this.Render(new RenderPanelItem[] { item });
								return;
							}
							else
							{
								foreach (IStream stream in item.Streams)
								{
									if (stream.Type == StreamType.Audio)
									{
										this.Render(new RenderPanelItem[] { item });
										return;
									}
								}
							}
						}
						catch (RenderRangeException ex)
						{
							Trace.WriteLine(ex);
						}
						catch (RenderException ex)
						{
							Trace.WriteLine(ex);
						}
					}
				}
			}
        }

		/// <summary>
		/// Swaps two placed cells, within one panel or across panels. Across panels, the group
		/// items at the two indices are exchanged and both panels re-render. Within one panel,
		/// entries in _originalRenderGroup are exchanged and the cell objects are moved in the list
		/// box without rendering.
		/// </summary>
		public void SwapRenderPanelItems(RenderPanelItem dst, RenderPanelItem src)
		{
			if (dst == null || src == null)
				return;

			if (dst.DestinationIndex < 0 || src.DestinationIndex < 0)
			{
				return;
			}
			// Each cell's panel is found by walking up the visual tree; cells outside a panel
			// cannot be swapped.
			RenderPanel dstOwner = RenderPanelFromItem(dst);
			RenderPanel srcOwner = RenderPanelFromItem(src);

			if (dstOwner == null || srcOwner == null)
				return;

			if (!object.ReferenceEquals(dstOwner, srcOwner))
			{
				RenderGroup srcGroup = srcOwner.RenderGroup;
				RenderGroup dstGroup = dstOwner.RenderGroup;
				RenderGroupItem srcItem = null;
				RenderGroupItem dstItem = null;

				if (dstGroup.Items.ContainsKey(dst.DestinationIndex))
				{
					// Each side's item is taken out of both the rendered group and the original
					// group; reassigning the groups below re-renders both panels.
					dstItem = new RenderGroupItem(dstGroup.Items[dst.DestinationIndex]);
					dstGroup.Items.Remove(dst.DestinationIndex);
					dstOwner._originalRenderGroup.Items.Remove(dst.DestinationIndex);
				}

				if (srcGroup.Items.ContainsKey(src.DestinationIndex))
				{
					srcItem = new RenderGroupItem(srcGroup.Items[src.DestinationIndex]);
					srcGroup.Items.Remove(src.DestinationIndex);
					srcOwner._originalRenderGroup.Items.Remove(src.DestinationIndex);
				}

				if (srcItem != null)
				{
					dstGroup.Items.Add(dst.DestinationIndex, srcItem);
				}
				if (dstItem != null)
				{
					srcGroup.Items.Add(src.DestinationIndex, dstItem);
				}
				// These setters do nothing while the respective panel is mid-render.
				dstOwner.RenderGroup = dstGroup;
				srcOwner.RenderGroup = srcGroup;
				dstOwner.SelectItemIfNecessary();
				srcOwner.SelectItemIfNecessary();
				return;
			}
			// Insufficent checking above.  Verify DestinationIndex and RenderPanel both match.
			if (dst.DestinationIndex == src.DestinationIndex && object.ReferenceEquals(dstOwner, srcOwner))
				return;

			// get lowest DestinationIndex
			RenderPanelItem low = new RenderPanelItem();
			RenderPanelItem high = new RenderPanelItem();
			RenderPanel lowPanel = null;
			RenderPanel highPanel = null;
			if (dst.DestinationIndex > src.DestinationIndex)
			{
				low = src;
				lowPanel = srcOwner;
				high = dst;
				highPanel = dstOwner;
			}
			else
			{
				low = dst;
				lowPanel = dstOwner;
				high = src;
				highPanel = srcOwner;
			}

			RenderGroupItem lowGroup;
			// Either slot may be empty, in which case only the other slot's item moves across.
			lowPanel._originalRenderGroup.Items.TryGetValue(low.DestinationIndex, out lowGroup);
			// may be null
			RenderGroupItem highGroup;
			highPanel._originalRenderGroup.Items.TryGetValue(high.DestinationIndex, out highGroup);
			// may be null

			lowPanel._originalRenderGroup.Items.Remove(low.DestinationIndex);
			highPanel._originalRenderGroup.Items.Remove(high.DestinationIndex);
			if (highGroup != null)
			{
				lowPanel._originalRenderGroup.Items.Add(low.DestinationIndex, highGroup);
			}

			if (lowGroup != null)
			{
				highPanel._originalRenderGroup.Items.Add(high.DestinationIndex, lowGroup);
			}
			int lowDest = low.DestinationIndex;
			int highDest = high.DestinationIndex;
			// Removing the lower slot first shifts the higher cell down one place when both are in
			// the same panel. Example: low at 1 and high at 3: RemoveAt(1), then RemoveAt(2), then
			// high is inserted at 1 and low at 3.
			lowPanel._panelListBoxItems.Items.RemoveAt(lowDest);
			if (object.ReferenceEquals(lowPanel, highPanel))
			{
				highPanel._panelListBoxItems.Items.RemoveAt(highDest - 1);
			}
			else
			{
				highPanel._panelListBoxItems.Items.RemoveAt(highDest);
			}
			lowPanel._panelListBoxItems.Items.Insert(lowDest, high);
			highPanel._panelListBoxItems.Items.Insert(highDest, low);
			// Indices are exchanged by hand because no SetRenderPanelItems pass runs on this path.
			low.DestinationIndex = highDest;
			high.DestinationIndex = lowDest;

			lowPanel.RaiseRenderGroupChanged();
			if (!object.ReferenceEquals(lowPanel, highPanel))
			{
				highPanel.RaiseRenderGroupChanged();
			}
		}

		/// <summary>
		/// A null group is valid. Otherwise it is invalid when it has more items than the layout
		/// has cells, or when any key is negative or not below the cell count. Example: for a
		/// layout with 4 cells, keys 0 to 3 pass and key 4 fails.
		/// </summary>
		private bool Validate_RenderGroup(RenderGroup group)
		{
			if (group != null)
			{
				int formatPercentLength = LayoutHelper.GetLayoutFormatPercentages(group.Layout).Length;
				if (formatPercentLength < group.Items.Count)
				{
					return false;
				}
				int max = 0;
				foreach (KeyValuePair<int, RenderGroupItem> pair in group.Items)
				{
					if (pair.Key < 0)
					{
						return false;
					}
					if (pair.Key > max)
					{
						max = pair.Key;
					}
				}
				if (max >= formatPercentLength)
				{
					return false;
				}
			}
			return true;
		}

		private void RaiseRenderGroupChanged()
		{
			// The same event args object is raised as the tunnelling preview and then, if
			// unhandled, relabelled and raised as the bubbling event.
			RoutedEventArgs newEventArgs = new RoutedEventArgs(RenderPanel.PreviewRenderGroupChangedEvent, this);
			this.RaiseEvent(newEventArgs);
			if (!newEventArgs.Handled)
			{
				newEventArgs.RoutedEvent = RenderPanel.RenderGroupChangedEvent;
				newEventArgs.Source = this;
				this.RaiseEvent(newEventArgs);
			}
		}
		#endregion

		#region ListBox Delegations

		/// <summary>
		/// Returns a new list copied from the list box on each read; changing it does not change
		/// the panel.
		/// </summary>
		public IList<RenderPanelItem> Items
		{
			get
			{
				List<RenderPanelItem> items = new List<RenderPanelItem>(_panelListBoxItems.Items.Count);
				foreach (RenderPanelItem item in _panelListBoxItems.Items)
				{
					items.Add(item);
				}
				return items;
			}
		}

		#region Dependency Properties
		public int SelectedIndex
		{
			get
			{
				return (int)(this.GetValue(RenderPanel.SelectedIndexProperty));
			}
			set
			{
				this.SetValue(RenderPanel.SelectedIndexProperty, value);
			}
		}

		public RenderPanelItem SelectedItem
		{
			get
			{
				return (RenderPanelItem)this.GetValue(RenderPanel.SelectedItemProperty);
			}
			set
			{
				this.SetValue(RenderPanel.SelectedItemProperty, value);
			}
		}

		public IList<RenderPanelItem> SelectedItems
		{
			get
			{
				return (IList<RenderPanelItem>)this.GetValue(RenderPanel.SelectedItemsProperty);
			}
		}
		#endregion Dependency Properties

		#region Selection Event Forwarding
		/// <summary>
		/// Mirrors an inner list box selection change into SelectedItems, SelectedIndex and
		/// SelectedItem and relabels the event for this panel. It then decides whether the change
		/// should move audio to the newly selected cell, using the drag flags to tell drops from
		/// clicks.
		/// </summary>
		private void ListBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			if (_forcedSelectionChange)
				return;
			_forcedSelectionChange = true;

			foreach (object item in e.AddedItems)
			{
				RenderPanelItem panItem = item as RenderPanelItem;
				if (panItem != null && !this.SelectedItems.Contains(panItem))
				{
					this.SelectedItems.Add(panItem);
				}
			}

			foreach (object item in e.RemovedItems)
			{
				RenderPanelItem panItem = item as RenderPanelItem;
				int index = this.SelectedItems.IndexOf(panItem);
				if (index >= 0)
				{
					this.SelectedItems.RemoveAt(index);
				}
			}


			// Captured before the copy so the audio logic below can tell whether the selected
			// index actually changed.
			int lastSelectedIndex = this.SelectedIndex;
			RenderPanelListBox lst = (RenderPanelListBox)sender;
			this.SelectedIndex = lst.SelectedIndex;
			this.SelectedItem = lst.SelectedItem as RenderPanelItem;

			// Forward Event
			e.Source = this;
			e.RoutedEvent = RenderPanel.SelectionChangedEvent;

			// A cell or stream drop sets lastSelectedIndex to -1, so the selection counts as
			// changed and audio follows the new selection.
			if (_isDraggedRenderGroup && _isDraggedSource)
			{
				_isDraggedSource = true;
			}
			else
			{
				if (_isDraggedSource && !_isDraggedRenderGroup)
				{
					lastSelectedIndex = -1;
				}
				_isDraggedSource = false;
			}
			_forcedSelectionChange = false;
            //Audio Change

			bool hasAudio = this.PanelHasAudio(this.SelectedItem);
			bool playingAudio = this.IsPlayingAudio();

			if (!hasAudio)
            {
				// After a group drop, selecting a cell without audio while audio plays still lets
				// the audio switch run.
				if (playingAudio && _isDraggedRenderGroup)
                {
					lastSelectedIndex = -1;
					_isDraggedSource = false;
                }
            }
			if (!_forcedAudioChange && lastSelectedIndex != SelectedIndex && !_isDraggedSource)
			{
				// Queued on the dispatcher, so it runs after this selection change completes. Once
				// the new cell's audio starts, the selection is cleared and set again with
				// _forcedAudioChange set, so the change is re-raised without queuing another
				// restart.
				this.Dispatcher.BeginInvoke(new System.Threading.ThreadStart(delegate ()
				{
					if (lst.SelectedItems.Count > 0)
                    {
						this.RequestStopAllAudioStreams();
					}
					if (this.StartPlayingAudio(this.SelectedItem))
					{
						_forcedAudioChange = true;
						RenderPanelItem item = this.SelectedItem;
						this.SelectedItem = null;
						this.SelectedItem = item;
						_forcedAudioChange = false;
					}
				}));
			}

			_isDraggedSource = false;
		}

		/// <summary>
		/// True when any cell is playing a rendered audio stream, unlike PanelHasAudio, which only
		/// checks for audio content.
		/// </summary>
		private bool IsPlayingAudio()
		{
			foreach (RenderPanelItem panItem in this.Items)
			{
				if(IsPlayingAudio(panItem))
                {
					return true;
				}
			}
			return false;
		}

		private bool IsPlayingAudio(RenderPanelItem panItem)
		{
			if (panItem != null)
			{
				foreach (StreamRenderInfo info in panItem.StreamRenderInfos)
				{
					if (info.Stream.Type == StreamType.Audio && info.IsRendered)
					{
						return true;
					}
				}
			}
			return false;
		}
		/// <summary>
		/// True when the cell renders with the audio extension or contains an audio stream, whether
		/// or not it is playing.
		/// </summary>
		private bool PanelHasAudio(RenderPanelItem panItem)
		{
			if (panItem != null)
			{
				if (panItem.RenderExtension is AudioRenderExtension)
				{
					return true;
				}
				foreach (IStream stream in panItem.Streams)
				{
					if (stream.Type == StreamType.Audio)
					{
						return true;
					}
				}
			}
			return false;
		}
		/// <summary>
		/// Re-entry guard: rendering inside StartPlayingAudio can lead back into it, and nested
		/// calls return false.
		/// </summary>
		protected bool IsStartingAudio { get; set; }
		/// <summary>
		/// Returns false for null cells, cells with audio disabled, cells without audio, or cells
		/// already playing audio. Otherwise it asks for all audio to stop, re-renders the cell, and
		/// restores its playback state. True only when an audio stream is rendered afterwards.
		/// </summary>
		public bool StartPlayingAudio(RenderPanelItem item)
		{
			if (this.IsStartingAudio)
				return false;
			try
			{
				this.IsStartingAudio = true;
				if (item == null || (item != null && !item.EnableAudio))
					return false;
				if (!PanelHasAudio(item))
					return false;
				if (IsPlayingAudio(item))
					return false;

				// Stop any audio streams that are playing
				RequestStopAllAudioStreams();

				try
				{
					// Position, running state and rate of the first stream's seekable source are
					// saved because re-rendering the cell can reset them; they are restored right
					// after.
					ISeekableSource seekableSource = item.Streams[0].Source as ISeekableSource;
					TimeSpan pos = seekableSource == null ? TimeSpan.Zero : seekableSource.CurrentPosition;
					bool isRunning = (seekableSource == null) ? false : seekableSource.IsRunning;
					double rate = (seekableSource == null) ? 1 : seekableSource.Rate;

					Render(new RenderPanelItem[] { item });

					if (seekableSource != null)
					{
						seekableSource.SetCurrentPositionFinal(pos);
						if (isRunning)
							seekableSource.Play(rate);
					}

					if (!item.StreamRenderInfos.Exists(info => info.Stream.Type == StreamType.Audio && ((StreamRenderInfo)info).IsRendered))
						return false;
					return true;
				}
				catch (RenderException ex)
				{
					Trace.WriteLine(ex);
				}
				return false;
			}
			finally
			{
				this.IsStartingAudio = false;
			}
		}
		/// <summary>
		/// Unrenders audio on every cell through a new AudioRenderExtension; returns false if any
		/// render exception was logged.
		/// </summary>
		public bool StopAllAudioStreams()
		{
			List<RenderPanelItem> items = new List<RenderPanelItem>(this.Items);
			AudioRenderExtension ext = new AudioRenderExtension();
			try
			{
				ext.UnrenderRange(items.ToArray());
				return true;
			}
			catch (RenderRangeException ex)
			{
				Trace.WriteLine(ex);
			}
			catch (RenderException ex)
			{
				Trace.WriteLine(ex);
			}
			return false;
		}

		/// <summary>
		/// Handles cross communication between SelectedItems and the Sub-listbox instance/SelectedItems.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void SelectedItems_Changed(object sender, NotifyCollectionChangedEventArgs e)
		{
			if (_forcedSelectionChange)
				return;
			_forcedSelectionChange = true;
			switch (e.Action)
			{
				case NotifyCollectionChangedAction.Add:
					if (e.NewItems != null)
					{
						foreach (object item in e.NewItems)
						{
							_panelListBoxItems.SelectedItems.Add(item);
						}
					}
					break;
				case NotifyCollectionChangedAction.Remove:
					if (e.OldItems != null)
					{
						foreach (object item in e.OldItems)
						{
							_panelListBoxItems.SelectedItems.Remove(item);
						}
					}
					break;
				case NotifyCollectionChangedAction.Reset:
					// Reset clears the inner selection and then adds any new items reported with
					// it.
					_panelListBoxItems.SelectedItems.Clear();
					if (e.NewItems != null)
					{
						foreach (object item in e.NewItems)
						{
							_panelListBoxItems.SelectedItems.Add(item);
						}
					}
					break;
				case NotifyCollectionChangedAction.Replace:
				case NotifyCollectionChangedAction.Move:
					if (e.OldItems != null)
					{
						foreach (object item in e.OldItems)
						{
							_panelListBoxItems.SelectedItems.Remove(item);
						}
					}
					if (e.NewItems != null)
					{
						foreach (object item in e.NewItems)
						{
							_panelListBoxItems.SelectedItems.Add(item);
						}
					}
					break;
				default:
					break;
			}

			SelectionChangedEventArgs args = new SelectionChangedEventArgs(System.Windows.Controls.Primitives.Selector.SelectionChangedEvent, e.OldItems ?? new List<object>(), e.NewItems ?? new List<object>());
			args.Source = this;
			this.RaiseEvent(args);
			_forcedSelectionChange = false;

		}
		#endregion Selection Event Forwarding

		#region Selection Event Handler
		/// <summary>
		/// Pushes the panel's new SelectedIndex into the inner list box, whose own selection change
		/// then flows back through ListBox_SelectionChanged.
		/// </summary>
		private static void SelectedIndexChanged(DependencyObject sender,
			DependencyPropertyChangedEventArgs e)
		{
			RenderPanel renderPanel = sender as RenderPanel;
			if (renderPanel == null)
				return;
			renderPanel._panelListBoxItems.SelectedIndex = (int)e.NewValue;
		}

		/// <summary>
		/// Pushes the panel's new SelectedItem into the inner list box.
		/// </summary>
		private static void SelectedItemChanged(DependencyObject sender,
			DependencyPropertyChangedEventArgs e)
		{
			RenderPanel renderPanel = sender as RenderPanel;
			if (renderPanel == null)
				return;
			renderPanel._panelListBoxItems.SelectedItem = e.NewValue;
		}
		#endregion Selection Event Handler

		#endregion ListBox Delegations

		#region Drag Drop Handlers

		/// <summary>
		/// Drag-over feedback. It returns None while rendering, for senders that are not cells, or
		/// when the data cannot be read. The first drag-drop extension that supports the data
		/// decides if it handled it; otherwise the built-in rules choose Move for cells, and Copy
		/// for groups or renderable streams.
		/// </summary>
		DragDropEffects IDragDropAdvisor.OnDragOver(object sender, DragDropEffects allowEffects, IDataObject dataObject, DragDropKeyStates keyStates)
		{
			if (_isRendering)
				return DragDropEffects.None;
			RenderPanelItem item = sender as RenderPanelItem;
			if (item == null)
				return DragDropEffects.None;
			object data = null;
			try
			{
				string[] formats = dataObject.GetFormats();
				if (formats != null && formats.Length > 0)
				{
					// Only the first format offered by the data object is read; read failures are
					// swallowed and treated as no data.
					data = dataObject.GetData(formats[0]);
				}
			}
			catch (Exception)
			{
			}
			if (data == null)
			{
				return DragDropEffects.None;
			}
			DragDropEffects effect = allowEffects;
			bool handled = false;
			foreach (IDragDropExtension ext in _dragDropExtensions)
			{
				effect = allowEffects;
				handled = false;
				if (ext.IsDropSupported(this, item, ref data, ref effect, keyStates, out handled))
				{
					if (!handled)
					{
						// An extension that supports the drop but leaves it unhandled hands the
						// decision to the built-in rules; later extensions are not asked.
						break;
					}
					else
					{
						return effect;
					}
				}
			}
			effect = DragDropEffects.None;
			if (data is RenderPanelItem)
			{
				RenderPanelItem dropped = data as RenderPanelItem;
				bool promptRenderPossibilitySelection = false;
				// Moving a cell between panels is not offered when either panel's group is
				// seekable.
				if (item.Owner != dropped.Owner)
				{
					promptRenderPossibilitySelection = item.Owner.RenderGroup.IsSeekable
														|| dropped.Owner.RenderGroup.IsSeekable;
				}
				if ((dropped != null && (dropped.DestinationIndex != item.DestinationIndex || dropped.Owner != item.Owner))
					&& !promptRenderPossibilitySelection)
				{
					effect = DragDropEffects.Move;
				}
			}
			else if (data is RenderGroup)
			{
				effect = DragDropEffects.Copy;
			}
			else if (data is IStream)
			{
				RenderGroupItem rgi = new RenderGroupItem(data as IStream);
				// A stream is accepted only if some extension can render it into this cell,
				// checked without prompting.
				RenderPossibility result = GetRenderPossibility(item, rgi,false);
				if (result != null)
				{
					effect = DragDropEffects.Copy;
				}
			}
			return effect;
		}


		/// <summary>
		/// Performs a drop. The first extension supporting the data is notified; if it handles the
		/// drop, its effect is returned. Otherwise cells are swapped, groups replace the whole
		/// content, and streams are placed in the target cell. Every extension is then told the
		/// drop happened elsewhere.
		/// </summary>
		DragDropEffects IDragDropAdvisor.OnDragDrop(object sender, DragDropEffects effect, IDataObject dataObject, DragDropKeyStates keyStates)
		{
			if (_isRendering)
				return DragDropEffects.None;
			// Marks the selection changes this drop causes so ListBox_SelectionChanged can treat
			// them differently from user clicks.
			_isDraggedSource = true;
			RenderPanelItem item = sender as RenderPanelItem;
			if (item == null)
				return DragDropEffects.None;
			object data = null;
			try
			{
				string[] formats = dataObject.GetFormats();
				if (formats != null && formats.Length > 0)
				{
					data = dataObject.GetData(formats[0]);
				}
			}
			catch (Exception)
			{
			}
			if (data == null)
			{
				return DragDropEffects.None;
			}
			IDragDropExtension handlingExt = null;
			DragDropEffects initialEffect = effect;
			bool handled = false;
			foreach (IDragDropExtension ext in _dragDropExtensions)
			{
				initialEffect = effect;
				handled = false;
				if (ext.IsDropSupported(this, item, ref data, ref initialEffect, keyStates, out handled))
				{
					handlingExt = ext;
					break;
				}
			}
			if (handlingExt != null)
			{
				initialEffect = effect;
				handled = false;
				handlingExt.NotifyDrop(this, item, ref data, ref initialEffect, keyStates, out handled);
			}
			if (handlingExt == null || !handled)
			{
				handled = false;
				initialEffect = DragDropEffects.None;
				handlingExt = null;
				if (data is RenderPanelItem)
				{
					_isDraggedRenderGroup = false;
					RenderPanelItem dropped = data as RenderPanelItem;
					RenderPanel droppedRenderPanel = RenderPanelFromItem(dropped);
					RenderPanel itemRenderPanel = RenderPanelFromItem(item);
					if (droppedRenderPanel == null || itemRenderPanel == null)
						return DragDropEffects.None;
					if (!object.ReferenceEquals(droppedRenderPanel, itemRenderPanel))
					{
						// Cross-panel moves are refused when either group is seekable or either
						// panel has CanAcceptDrops turned off.
						if (droppedRenderPanel.RenderGroup.IsSeekable
							|| itemRenderPanel.RenderGroup.IsSeekable
							|| !itemRenderPanel.CanAcceptDrops
							|| !droppedRenderPanel.CanAcceptDrops)
							return DragDropEffects.None;
					}
					if (item != null && (dropped.DestinationIndex != item.DestinationIndex || !object.ReferenceEquals(droppedRenderPanel, itemRenderPanel)))
					{
						this.SwapRenderPanelItems(item, dropped);
						if (object.ReferenceEquals(droppedRenderPanel, itemRenderPanel))
						{
							// Within one panel the selection follows the dropped cell to the index
							// it took during the swap.
							this.SelectedIndex = dropped.DestinationIndex;
						}
						initialEffect = DragDropEffects.Move;
						handled = true;
					}
				}
				else if (data is RenderGroup)
				{
					_isDraggedRenderGroup = true;
					this.SetOriginalRenderGroup(data as RenderGroup, null);
					initialEffect = DragDropEffects.Copy;
					handled = true;
				}
				else if (data is IStream)
				{
					_isDraggedRenderGroup = false;
					int maxRemoteStreams = 0;
					// A remote source that refuses another stream makes the drop fail;
					// RenderComplete is raised with RemoteStreamArgs carrying the source's maximum
					// stream count.
					if (!CheckForRemoteStream(data as IStream, out maxRemoteStreams))
					{
						OnRenderComplete(this, new RemoteStreamArgs(true, maxRemoteStreams));
						return DragDropEffects.None;
					}

					initialEffect = this.DragDropStream(item, data, out handled);

				}
				if (handled)
				{
					// Here handlingExt is always null, so every extension is told the drop was
					// handled elsewhere.
					foreach (IDragDropExtension ext in _dragDropExtensions)
					{
						if (!object.ReferenceEquals(ext, handlingExt))
						{
							ext.NotifyDropElsewhere(this, item, data);
						}
					}
				}
			}
			return initialEffect;
		}

		/// <summary>
		/// Turns a dropped stream into a group item for the target cell. A camera with an
		/// associated audio channel gets that channel paired in, if its system cannot be found or
		/// the user holds the audio right. The item replaces the cell's entry in the rebuilt group,
		/// which is applied with this cell as drop target.
		/// </summary>
		private DragDropEffects DragDropStream(RenderPanelItem renderPanelItem, object data, out bool isHandled)
		{
			// If we are dragging an audio stream, need to associate it with video
			RenderGroupItem rgi = new RenderGroupItem(data as IStream);
			ICamera camera = data as ICamera;
			INetworkEndpoint endpoint = (data as IStream).Source as INetworkEndpoint;
			isHandled = false;

			if (camera != null && endpoint != null)
			{
				IAudioChannel channel = camera.AssociatedAudioChannel;
				if (channel != null)
				{
					// get system from ip address
					IDVRSystem system = SystemFactory.FindSystem<IDVRSystem>(endpoint.IPAddress, endpoint.Port, endpoint.Username);

					if(system == null || system.UserRights.HasRight(system, UserRightList.AudioEx))
                    {
						rgi = new RenderGroupItem(new StreamCollection(data as IStream, channel));
					}
				}
			}
			RenderPossibility result = this.GetRenderPossibility(renderPanelItem, rgi, false);
			// No extension can render the stream here, so nothing changes and the drop is refused.
			if (result == null)
			{
				return DragDropEffects.None;
			}
			RenderGroup group = this.RenderGroup;
			rgi.AssignUniqueIdentifier();

			if (group.Items.ContainsKey(renderPanelItem.DestinationIndex))
			{
				group.Items[renderPanelItem.DestinationIndex] = rgi;
			}
			else
			{
				group.Items.Add(renderPanelItem.DestinationIndex, rgi);
			}

			// Passing the cell as drop target lets GetRenderPossibility prompt through
			// RenderPossibilitySelector for this slot only.
			this.SetOriginalRenderGroup(group, renderPanelItem);
			isHandled = true;
			return DragDropEffects.Copy;
		}

		/// <summary>
		/// Returns true unless a remote source refuses the stream; the maximum is -1 when the
		/// stream's source is not remote.
		/// </summary>
		private static bool CheckForRemoteStream(IStream pStream, out int pMaxRemoteStreams)
		{
			bool retVal = true;
			pMaxRemoteStreams = -1;
			if (pStream != null && pStream.Source != null && pStream.Source is IRemoteSource)
			{
				IRemoteSource remoteSource = pStream.Source as IRemoteSource;
				if (remoteSource.IsRemoteSource)
				{
					pMaxRemoteStreams = remoteSource.MaxCameraStreams;
					retVal = remoteSource.AllowRemoteStream(pStream);
				}
			}
			return retVal;
		}

		/// <summary>
		/// Called when a stream fails to render, so the remote source's stream count goes down
		/// again.
		/// </summary>
		private static void DecrementRemoteStream(IStream pStream)
		{
			if (pStream != null && pStream.Source != null && pStream.Source is IRemoteSource)
			{
				IRemoteSource remoteSource = pStream.Source as IRemoteSource;
				if (remoteSource.IsRemoteSource)
				{
					remoteSource.DecrementRemoteStream();
				}
			}
		}
		#endregion Drag Drop Handlers

		/// <summary>
		/// Double-click toggles between the original layout and a single view of the clicked cell.
		/// It is ignored when not allowed, during a render pass, when the original layout is
		/// already single view, for empty cells, and for exporting Search sources. Audio that was
		/// playing is restarted on the selected cell.
		/// </summary>
		private void RenderPanelItem_MouseDoubleClick(object sender, MouseButtonEventArgs e)
		{
			if (!this.IsDoubleClickLayoutChangeAllowed)
				return;
			if (this._isRendering)
				return;
			if (this._originalLayoutFormat == Zenvito.Client.Sources.LayoutFormat.SingleView)
				return;

			RenderPanelItem item = sender as RenderPanelItem;
			if (item != null)
			{
				if (item.Streams.Count == 0)
					return;

				bool hasAudio = this.IsPlayingAudio();

				Search search = item.Streams[0].Source as Search;
				if (search != null)
				{
					// For Search sources, audio counts as playing only if the search is also
					// running.
					hasAudio = IsPlayingAudio() && (search != null && search.IsRunning);
				}
				if (search != null && search.IsExporting)
				{
					return;
				}

				using (var playstate = new SearchResumer(search))
				{
					// A layout differing from the original means the panel is zoomed in. The
					// original group is re-rendered, then the cell at slot 0 is swapped back to
					// its saved slot and reselected.
					if (this._originalLayoutFormat != this.LayoutFormat)
					{
						this.ProcessRenderGroup(_originalRenderGroup, _originalLayoutFormat, null);

						if (this._originalLayoutSelection > 0)
						{
							SwapRenderPanelItems(this.Items[0], this.Items[this._originalLayoutSelection]);
						}
						this.SelectedIndex = this._originalLayoutSelection;
					}
					else
					{
						// Zooming in keeps _originalLayoutFormat unchanged, because
						// ProcessRenderGroup is called directly, so the next double-click takes
						// the restore branch.
						this._originalLayoutSelection = this.SelectedIndex;
						if (this.SelectedIndex > 0)
						{
							// The swap also exchanges entries in _originalRenderGroup, which is
							// why the restore branch swaps slot 0 back after re-rendering.
							SwapRenderPanelItems(this.Items[0], this.SelectedItem);
						}
						RenderGroup group = new RenderGroup();
                        group.Layout = LayoutFormat.SingleView;
						RenderGroupItem rgi = new RenderGroupItem(item.Streams);
						rgi.RenderDestinationType = item.RenderDestinationType;
						group.Items.Add(0, rgi);
						this.ProcessRenderGroup(group, LayoutFormat.SingleView, null);
						this.SelectedIndex = 0;
					}
				}
				if (hasAudio)
				{
					this.StartPlayingAudio(this.SelectedItem);
				}
				e.Handled = true;
			}
		}

		#region Protected Implementation

		/// <summary>
		/// Arranges the cell list inside the _listBounds area, converted to this panel's
		/// coordinates, shrunk to AspectRatio when one is set. Example: 800 by 600 at 16/9 gives
		/// 1067 &gt; 800, so height becomes 450 and stays top-aligned. At ratio 1 the width becomes
		/// 600 and X moves right by 100.
		/// </summary>
		protected override Size ArrangeOverride(Size arrangeBounds)
		{
			arrangeBounds = base.ArrangeOverride(arrangeBounds);

			Point pt = this.PointFromScreen(this._listBounds.PointToScreen(new Point()));

			Rect dest = new Rect(pt.X, pt.Y, this._listBounds.ActualWidth, this._listBounds.ActualHeight);

			// Handle Aspect Ratio
			double ratio = this.AspectRatio;
			if (!double.IsNaN(ratio))
			{
				// need to factor height
				if (dest.Height * ratio > dest.Width)
				{
					int height = (int)(dest.Width / ratio);
					dest.Height = height;
				}
				// Need to factor width
				else
				{
					int width = (int)(dest.Height * ratio);
					dest.X += (int)((dest.Width - width) / 2);
					dest.Width = width;
				}
			}

			this._panelListBoxItems.Arrange(dest);
			return arrangeBounds;
		}

		/// <summary>
		/// Returns the most common cell aspect ratio. NaN entries are ignored unless NaN is the
		/// only value, and ties go to the first ratio met in dictionary order. Example: ratios
		/// 1.333, 1.333, NaN, NaN, NaN give 1.333. With no cells the result is NaN.
		/// </summary>
		private double DetermineDominateAspectRatio()
		{
			IDictionary<double, int> counts = new Dictionary<double, int>();
			foreach (RenderPanelItem item in this.Items)
			{
				if (counts.ContainsKey(item.AspectRatio))
				{
					counts[item.AspectRatio]++;
				}
				else
				{
					counts.Add(item.AspectRatio, 1);
				}
			}

			double aspectRatio = double.NaN;
			int maxCount = 0;
			foreach (object o in counts.Keys)
			{
				double ratio = (double)o;
				if (counts[ratio] > maxCount)
				{
					if (counts.Count > 1)
					{
						if (!double.IsNaN(ratio))
						{
							aspectRatio = ratio;
							maxCount = counts[ratio];
						}
					}
					else
					{
						aspectRatio = ratio;
						maxCount = counts[ratio];
					}
				}
			}
			return aspectRatio;
		}


		/// <summary>
		/// Clearing Handled lets a right click already handled by the list box keep routing to
		/// outer handlers.
		/// </summary>
		private void Route_MouseRightButtonDown(object sender, MouseButtonEventArgs e)
		{
			if (e.Handled)
				e.Handled = false;
		}

		/// <summary>
		/// Walks up visual parents to the nearest RenderPanel; returns null when the object is not
		/// inside one.
		/// </summary>
		private RenderPanel RenderPanelFromItem(DependencyObject obj)
		{
			while (obj != null && !(obj is RenderPanel))
			{
				obj = System.Windows.Media.VisualTreeHelper.GetParent(obj);
			}
			return obj as RenderPanel;
		}

		/// <summary>
		/// Selects the pending cell if it has streams. Otherwise it searches forward from the
		/// pending index, then from 0, for the first cell with streams. Example: pending 2 of four
		/// cells, cell 2 empty and cell 3 filled, so cell 3 is selected. If nothing is found, the
		/// index stays pending.
		/// </summary>
		private void SelectItemIfNecessary()
		{
			if (_changedIndex != -1 && _changedIndex < Items.Count && Items[_changedIndex].Streams.Count >= 1)
			{
				SelectedIndex = _changedIndex;
				_changedIndex = -1;
			}
			else if (_changedIndex >= 0)
			{
				bool selected = false;
				for (int i = _changedIndex; i < Items.Count; i++)
				{
					if (Items[i].Streams.Count >= 1)
					{
						SelectedIndex = i;
						_changedIndex = -1;
						selected = true;
						break;
					}
				}
				if (!selected)
				{
					for (int i = 0; i < _changedIndex; i++)
					{
						if (_changedIndex < Items.Count && Items[i].Streams.Count >= 1)
						{
							SelectedIndex = i;
							_changedIndex = -1;
							break;
						}
					}
				}
			}
		}
		#endregion Protected

		#region Dependency Properties Implementation

		/// <summary>
		/// True clears AspectRatio back to NaN so cells use the full area; false recomputes the
		/// dominant ratio. The flag is then pushed to every video overlay.
		/// </summary>
		private static void IgnoreAspectRatio_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
		{
			RenderPanel renderPanel = sender as RenderPanel;
			if (renderPanel != null)
			{
				bool value = (bool)e.NewValue;
				if (value == true)
				{
					renderPanel.ClearValue(RenderPanel.AspectRatioProperty);
				}
				else
				{
					renderPanel.AspectRatio = renderPanel.DetermineDominateAspectRatio();
				}
				foreach (RenderPanelItem item in renderPanel.Items)
				{
					foreach (IStreamRenderInfo info in item.StreamRenderInfos)
					{
						IVideoOverlay overlay = info.VideoOverlay;
						if (overlay != null)
						{
							overlay.IgnoreAspectRatio = value;
						}
					}
				}
			}
		}


		/// <summary>
		/// Rejects zero, negative values, both infinities and double.Epsilon. NaN passes, which the
		/// NaN default depends on.
		/// </summary>
		private static bool Validate_AspectRatio(object value)
		{
			double val = (double)value;
			if (val <= 0)
				return false;
			if (val == double.PositiveInfinity)
				return false;
			if (val == double.NegativeInfinity)
				return false;
			if (val == double.Epsilon)
				return false;
			return true;
		}

		#endregion Dependency Properties Implementation

		#region Events

		#region Events - Explicit Dependency Properties
		public static readonly DependencyProperty AspectRatioProperty;
		public static readonly DependencyProperty IgnoreAspectRatioProperty;
		public static readonly DependencyProperty SelectedIndexProperty;
		public static readonly DependencyProperty SelectedItemProperty;
		public static readonly DependencyProperty SelectedItemsProperty;
		private static readonly DependencyPropertyKey SelectedItemsPropertyKey;
		public static readonly DependencyProperty IsTransportVisibleProperty;
		public static readonly DependencyProperty LooopContinuouslyProperty;
		public static readonly DependencyProperty AutoShowTransportProperty;
		public static readonly DependencyProperty IsDoubleClickLayoutChangeAllowedProperty;
		public static readonly DependencyProperty RenderPossibilitySelectorProperty;
		public static readonly DependencyProperty ItemContainerStyleProperty;
		#endregion Events - Explicit Dependency Properties

		#region Events - Delegated (simple) Render Events

		/// <summary>
		/// Notifies clients that rendering has progressed.
		/// </summary>
		public event ProgressChangedEventHandler RenderProgressChanged
		{
			add
			{
				// CombineUnique means adding the same handler twice still leaves it registered
				// once.
				_renderProgressChangedDelegate = WeakMulticastDelegate.CombineUnique(_renderProgressChangedDelegate, value);
			}
			remove
			{
				_renderProgressChangedDelegate = WeakMulticastDelegate.Remove(_renderProgressChangedDelegate, value);
			}
		}

		/// <summary>
		/// Converts the render progress into the standard ProgressChangedEventArgs for
		/// RenderProgressChanged subscribers.
		/// </summary>
		private void OnRenderProgressChanged(object sender, RenderProgressEventArgs e)
		{
			WeakMulticastDelegate renderProgressDelegate = _renderProgressChangedDelegate;
			if (renderProgressDelegate != null)
			{
				ProgressChangedEventArgs progArgs = new ProgressChangedEventArgs(e.ProgressPercentage, null);
				renderProgressDelegate.InvokeSafe(this, progArgs);
			}
		}

		/// <summary>
		/// Notifies clients that the operation has completed.
		/// </summary>
		public event EventHandler RenderComplete
		{
			add
			{
				_renderCompleteDelegate = WeakMulticastDelegate.CombineUnique(_renderCompleteDelegate, value);
			}
			remove
			{
				_renderCompleteDelegate = WeakMulticastDelegate.Remove(_renderCompleteDelegate, value);
			}
		}

		/// <summary>
		/// Raises RenderComplete. When the sender is a StreamCollection, this panel's handlers are
		/// also removed from it.
		/// </summary>
		private void OnRenderComplete(object sender, EventArgs e)
		{
			WeakMulticastDelegate renderCompleteDelegate = _renderCompleteDelegate;
			if (renderCompleteDelegate != null)
			{
				renderCompleteDelegate.InvokeSafe(this, e);
			}
			StreamCollection s = sender as StreamCollection;
			if(s != null)
			{
				s.RenderProgress -= new RenderProgressEventHandler(this.OnRenderProgressChanged);
				s.RenderComplete -= new RenderCompleteEventHandler(this.OnRenderComplete);
            }
		}
		#endregion Events - Delegated (simple) Render Events

		#region Events - Routed (bubble) Events

		public static RoutedEvent PreviewRenderGroupChangedEvent;
		public event RoutedEventHandler PreviewRenderGroupChanged
		{
			add
			{
				this.AddHandler(RenderPanel.PreviewRenderGroupChangedEvent, value);
			}
			remove
			{
				this.RemoveHandler(RenderPanel.PreviewRenderGroupChangedEvent, value);
			}
		}


		public static RoutedEvent RenderGroupChangedEvent;
		public event RoutedEventHandler RenderGroupChanged
		{
			add
			{
				this.AddHandler(RenderPanel.RenderGroupChangedEvent, value);
			}
			remove
			{
				this.RemoveHandler(RenderPanel.RenderGroupChangedEvent, value);
			}
		}

		public static RoutedEvent SelectionChangedEvent;
		public event SelectionChangedEventHandler SelectionChanged
		{
			add
			{
				this.AddHandler(RenderPanel.SelectionChangedEvent, value);
			}
			remove
			{
				this.RemoveHandler(RenderPanel.SelectionChangedEvent, value);
			}
		}
		#endregion Events - Routed (bubble) Events

		#region Events - AudioStopRequested
		/// <summary>
		/// Raised before audio is started; stopping audio is left to subscribers, and with none
		/// attached nothing is stopped.
		/// </summary>
		public event EventHandler StopAllAudioStreamsRequested;

		private void RequestStopAllAudioStreams()
        {
			if(this.StopAllAudioStreamsRequested != null)
            {
				this.StopAllAudioStreamsRequested(this, EventArgs.Empty);
            }
        }
		#endregion Events - AudioStopRequested

		#endregion Events

	}
}
