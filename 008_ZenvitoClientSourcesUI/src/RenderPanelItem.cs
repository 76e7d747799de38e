/*
 * A WPF content control that shows one render destination for a set of streams and lets the user
 * drag it between panel slots. Assigning RenderDestination tears down the previous content, then
 * either wraps a WinForms control in a WindowsFormsHoster or shows the object directly. Streams,
 * destination type, pan/tilt/zoom and UniqueId are copied in from a RenderGroupItem on
 * construction and written back by AddToRenderGroup, keyed by DestinationIndex. Mouse handlers
 * start a drag once the pointer leaves a small rectangle around the press point, and drag-over and
 * drop decisions go to the IDragDropAdvisor. A non-null Tag turns dragging off.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Zenvito.Client.UI.Windows;
using Zenvito.Common.Utility;

namespace Zenvito.Client.Sources.UI
{
	public class RenderPanelItem : ContentControl, IPtzSavedCoordinates
	{
        /// <summary>
        /// Registered in the static constructor with AffectsRender, so changing Text causes the
        /// control to re-render.
        /// </summary>
        public static System.Windows.DependencyProperty TextProperty;

        #region Construction

        static RenderPanelItem()
		{
			DefaultStyleKeyProperty.OverrideMetadata(typeof(RenderPanelItem),
													 new FrameworkPropertyMetadata(typeof(RenderPanelItem)));

			// Hooks Tag_Changed so that any non-null Tag disables dragging from this item and
			// clearing it re-enables dragging.
			TagProperty.OverrideMetadata(typeof(RenderPanelItem),
										 new FrameworkPropertyMetadata(Tag_Changed));

            TextProperty = System.Windows.DependencyProperty.Register("Text", typeof(string), typeof(RenderPanelItem), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender));
		}

		private StreamCollection _streams;
		private object _renderDestination;
		/// <summary>
		/// NaN until a caller assigns a ratio.
		/// </summary>
		private double _aspectRatio = double.NaN;
		private string _renderDestinationType;
		private bool _isDragSource = true;
		/// <summary>
		/// Rect.Empty means no drag is armed; OnMouseDown sets it, and mouse-up or the start of a
		/// drag clears it.
		/// </summary>
		private Rect _dragRect = Rect.Empty;
		/// <summary>
		/// Key under which AddToRenderGroup stores this item in RenderGroup.Items.
		/// </summary>
		private int _destinationIndex;
		private IDragDropAdvisor _dragDropHandler;
		private IRenderExtension _renderExtension;
		private IRenderPanel _owner;
        private bool _enableAudio = true;

		internal RenderPanelItem()
		{
			_streams = new StreamCollection();
			// The "RenderPanelItem_" prefix keeps the name a valid identifier, and the ticks vary
			// it between instances.
			this.Name = string.Format("RenderPanelItem_{0}", DateTime.UtcNow.Ticks);
		}

		internal RenderPanelItem(RenderGroupItem item) :

			this()
		{
			// A null item leaves an empty item with no streams, zero PTZ values and UniqueId 0.
			if (item != null)
			{
				this.Streams.AddRange(item.Streams);
				this.RenderDestinationType = item.RenderDestinationType;
                this.Pan = item.Pan;
                this.Tilt = item.Tilt;
                this.Zoom = item.Zoom;
                this.ValidPtz = item.ValidPtz;
                this.UniqueId = item.UniqueId;
			}
		}

		internal RenderPanelItem(RenderGroupItem item, int destinationIndex) :

			this(item)
		{
			// The chained constructor has already copied the group item's fields before a negative
			// index is rejected here.
			if (destinationIndex < 0)
			{
				throw new ArgumentOutOfRangeException("destinationIndex");
			}

			this.DestinationIndex = destinationIndex;
		    UniqueId = item.UniqueId;
		}

		/// <summary>
		/// Only streams and destination type are compared; PTZ values and UniqueId do not affect
		/// the result.
		/// </summary>
		public bool EqualsGroupItem(RenderGroupItem item)
		{
			if (!this._streams.Equals(item.Streams))
			{
				return false;
			}

			if (this.RenderDestinationType != item.RenderDestinationType)
			{
				return false;
			}

			return true;
		}

		#endregion

		#region Properties

		public int DestinationIndex
		{
			get { return _destinationIndex; }
			internal set { _destinationIndex = value; }
		}

		public StreamCollection Streams
		{
			get { return _streams; }
		}

		public string RenderDestinationType
		{
			get { return this._renderDestinationType; }
			set { _renderDestinationType = value; }
		}

		public object RenderDestination
		{
			get
			{
				return _renderDestination;
			}
			internal set
			{
				// Assigning the same reference does nothing, so the content is not rebuilt. Any
				// other value, including null, first cleans up the Tag and the old content.
				if (!ReferenceEquals(this.RenderDestination, value))
				{
					this.DetachRenderDestination();
					this.AttachRenderDestination(value);
				}
			}
		}

		public StreamRenderInfoCollection StreamRenderInfos
		{
			// Recomputed on every read from the shared collection, filtered by the current
			// destination.
			get { return StreamRenderInfoCollection.Instance.FindAllByRenderDestination(this.RenderDestination); }
		}

		public double AspectRatio
		{
			get { return this._aspectRatio; }
			set { this._aspectRatio = value; }
		}

		public bool IsDragSource
		{
			get { return this._isDragSource; }
			set
			{
				this._isDragSource = value;

				// The hoster keeps its own drag flag for mouse input on the WinForms side, so it
				// is kept in step here.
				if (this.Content is WindowsFormsHoster)
				{
					(this.Content as WindowsFormsHoster).IsDragSource = value;
				}
			}
		}

        public bool EnableAudio
        {
            get { return this._enableAudio; }
            set
            {
                _enableAudio = value;
            }
        }
        
        public int Pan { get; set; }
        
        public int Tilt { get; set; }
        
        public int Zoom { get; set; }
        
        public int ValidPtz { get; set; }
        
        public IRenderPanel Owner
		{
			get { return _owner; }
			set { _owner = value; }
		}

        public string Text
        {
            get { return this.GetValue(TextProperty) as string; }
            set { this.SetValue(TextProperty, value); }
        }
        
        public int UniqueId { get; set; }

        /// <summary>
        /// Gets or sets the Layout PlugIn/Extension associated with this Item
        /// </summary>
        internal IRenderExtension RenderExtension
        {
			get { return this._renderExtension; }
			set { this._renderExtension = value; }
		}

		internal IDragDropAdvisor DragDropAdvisor
		{
			get { return this._dragDropHandler; }
			set
			{
				this._dragDropHandler = value;

				if (this.HasContent)
				{
					WindowsFormsHoster host = this.Content as WindowsFormsHoster;
					if (host != null)
					{
						host.DragDropAdvisor = value;
					}
				}
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// An overload, not an override of object.Equals. The extension must be the same instance,
		/// while destinations use object.Equals.
		/// </summary>
		public bool Equals(RenderPanelItem other)
		{
			if (other == null)
			{
				return false;
			}

			return
				this.Streams.Equals(other.Streams) &&
				object.Equals(this.RenderDestination, other.RenderDestination) &&
				object.ReferenceEquals(this.RenderExtension, other.RenderExtension);
		}

		internal void AddToRenderGroup(RenderGroup group)
		{
			if (group == null)
			{
				return;
			}

			// Items with no streams or a negative index leave the group unchanged. For example,
			// index 2 with one stream replaces whatever is stored under key 2.
			if (Streams.Count > 0 && DestinationIndex >= 0)
			{
				RenderGroupItem item = new RenderGroupItem(Streams, this.RenderDestinationType);

                item.Pan = this.Pan;
                item.Tilt = this.Tilt;
                item.Zoom = this.Zoom;
                item.ValidPtz = this.ValidPtz;

                // A UniqueId of 0 is treated as unset, so the new group item keeps its own value.
                if (UniqueId != 0)
                {
                    item.UniqueId = UniqueId;
                }

				// Overwrites the entry because Dictionary-style Add would throw on an existing
				// key.
				if (group.Items.ContainsKey(DestinationIndex))
				{
					group.Items[DestinationIndex] = item;
				}
				else
				{
					group.Items.Add(DestinationIndex, item);
				}
			}
		}

		private void AttachRenderDestination(object destination)
		{
			// A WinForms control must be hosted. Its Tag points back to this item, and the host's
			// double-clicks are forwarded.
			if (destination is System.Windows.Forms.Control)
			{
				WindowsFormsHoster host = new WindowsFormsHoster();

				host.MouseDoubleClick += WinForms_DoubleClick;
				host.IsDragSource = true;

				host.DragDropSource = this;
				host.DragDropAdvisor = this.DragDropAdvisor;

				host.HorizontalAlignment = HorizontalAlignment.Stretch;
				host.VerticalAlignment = VerticalAlignment.Stretch;

				System.Windows.Forms.Control ctl = destination as System.Windows.Forms.Control;
				ctl.Tag = this;

				host.Child = ctl;

				this.Content = host;
			}
			else
			{
				this.Content = destination;
			}

			this._renderDestination = destination;
		}

		/// <summary>
		/// Disposes every disposable element of an enumerable Tag, then the Tag itself if it is
		/// disposable. Setting Tag to null fires Tag_Changed, which makes the item a drag source
		/// again.
		/// </summary>
		internal void CleanupTag()
		{
			object tag = this.Tag;
			if (tag != null)
			{
				if (tag is IEnumerable)
				{
					foreach (object item in tag as IEnumerable)
					{
						if (item is IDisposable)
						{
							(item as IDisposable).Dispose();
						}
					}
				}

				if (tag is IDisposable)
				{
					(tag as IDisposable).Dispose();
				}
			}

			this.Tag = null;
		}

		private void DetachRenderDestination()
		{
			// Runs before the content is cleared, so tag resources are released while the
			// destination still exists.
			CleanupTag();

			this._renderDestination = null;
			object oldContent = this.Content;
			this.Content = null;

			if (oldContent is WindowsFormsHoster)
			{
				WindowsFormsHoster host = (oldContent as WindowsFormsHoster);

				// Unhooking the handlers and clearing the back-references stops the disposed host
				// and its child from reaching this item.
				host.MouseDoubleClick -= WinForms_DoubleClick;
				host.IsDragSource = false;

				host.DragDropSource = null;
				host.DragDropAdvisor = null;

				if (host.Child != null)
				{
					host.Child.Tag = null;
				}

				host.Dispose();
			}
			else if (oldContent is IDisposable)
			{
				(oldContent as IDisposable).Dispose();
			}
		}

		private static void Tag_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
		{
			RenderPanelItem item = sender as RenderPanelItem;
			if (item != null)
			{
				if (e.NewValue == null)
				{
					item.IsDragSource = true;
				}
				else
				{
					item.IsDragSource = false;
				}
			}
		}

		private void WinForms_DoubleClick(object sender, MouseButtonEventArgs e)
		{
			// Re-raises the host's double-click as this control's MouseDoubleClickEvent, so
			// listeners on the item receive it with the item as source.
			e.Source = this;
			e.RoutedEvent = Control.MouseDoubleClickEvent;
			this.RaiseEvent(e);
		}

		#endregion

		#region Mouse Handlers

		protected override void OnMouseDown(MouseButtonEventArgs e)
		{
			// A drag is armed only by a left press on an item that has streams; any other press
			// disarms it.
			if (IsDragSource && e.LeftButton == MouseButtonState.Pressed)
			{
				if (_streams.Count > 0)
				{
					// get size of drag rectangle
					Size dragSize = new Size(System.Windows.Forms.SystemInformation.DragSize.Width, System.Windows.Forms.SystemInformation.DragSize.Height);

					// get position of mouse
					Point position = e.GetPosition(this);

					// compute drag rectangle
					_dragRect = new Rect(position.X - dragSize.Width / 2, position.Y - dragSize.Height / 2, dragSize.Width, dragSize.Height);

					// Capture keeps move events arriving even after the pointer leaves the
					// control.
					this.CaptureMouse();
				}
				else
				{
					_dragRect = Rect.Empty;
				}
			}
			else
			{
				_dragRect = Rect.Empty;
			}

			base.OnMouseDown(e);
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			if (this.IsDragSource && !_dragRect.IsEmpty)
			{
				// get position of mouse
				Point position = e.GetPosition(this);

				// With a 4x4 drag size and a press at (100,50), the rectangle spans (98,48) to
				// (102,52), so a move to (103,50) starts the drag.
				if (!_dragRect.Contains(position))
				{
					// Cleared before DoDragDrop, which blocks until the drop finishes, so later
					// moves do not start a second drag.
					_dragRect = Rect.Empty;
					this.ReleaseMouseCapture();

					DataObject data = new DataObject(this);

					// Publishes this item as the object being dragged for the duration of
					// DoDragDrop, then clears it.
					DragDropHelper.DragDropObject = this;
					DragDrop.DoDragDrop(this, data, DragDropEffects.Move);
					DragDropHelper.DragDropObject = null;
				}
			}

			base.OnMouseMove(e);
		}

		protected override void OnMouseUp(MouseButtonEventArgs e)
		{
			_dragRect = Rect.Empty;
			this.ReleaseMouseCapture();

			base.OnMouseUp(e);
		}

		#endregion

		#region Drag/Drop Handlers

		protected override void OnDragOver(DragEventArgs e)
		{
			IDragDropAdvisor dragAdvisor = DragDropAdvisor;
			if (dragAdvisor != null)
			{
				// Without an advisor, the effects are left as WPF supplied them.
				e.Effects = dragAdvisor.OnDragOver(this, e.AllowedEffects, e.Data, e.KeyStates);
			}

			base.OnDragOver(e);
		}

		protected override void OnDrop(DragEventArgs e)
		{
			IDragDropAdvisor dragAdvisor = DragDropAdvisor;
			if (dragAdvisor != null)
			{
				e.Effects = dragAdvisor.OnDragDrop(this, e.AllowedEffects, e.Data, e.KeyStates);
			}

			base.OnDrop(e);
		}

		#endregion

		#region Debug Overrides

		public override string ToString()
		{
			return string.Format("RenderPanelItem [{0}] Text:[{1}] RenderDestinationType:[{2}] Streams:[{3}]",
				DestinationIndex, Text, RenderDestinationType, Streams.Count);
		}

	    #endregion
    }
}
