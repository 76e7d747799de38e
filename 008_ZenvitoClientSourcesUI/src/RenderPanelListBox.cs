/*
 * A WPF Selector that lays RenderPanelItem containers out in a LayoutPanel and runs Single,
 * Multiple and Extended selection itself. Mouse-down and keyboard-focus class handlers pick
 * MakeSingleSelection, MakeToggleSelection or MakeAnchorSelection, and each builds a candidate
 * list for SetSelection. SetSelection writes IsSelected on containers, the private _selectedItems
 * list, the public SelectedItems collection and SelectedItem. It then raises SelectionChanged and
 * moves focus to the selected item's render destination. The _selecting flag stops the callbacks
 * that these writes trigger from re-entering. Layout is copied to the first LayoutPanel found in
 * the visual tree.
 */
#region Using directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;

#endregion Using directives

namespace Zenvito.Client.Sources.UI
{
	internal class RenderPanelListBox : Selector
	{
		/// <summary>
		/// Held weakly, so the anchor does not keep an item alive; AnchorItem reads null once the
		/// target is collected or before it is first set.
		/// </summary>
		private WeakReference _anchorItem;
		private WeakReference _lastActionItem;
		/// <summary>
		/// Ordered selection, replaced wholesale by SetSelection and mirrored into SelectedItems;
		/// toggle and range selection start from a copy of it.
		/// </summary>
		private List<RenderPanelItem> _selectedItems;
		/// <summary>
		/// True while SetSelection runs. Setting SelectedItem and rewriting SelectedItems there
		/// raise OnSelectionChanged and OnSelectedItemsCollectionChanged, which return without
		/// acting while it is set.
		/// </summary>
		private bool _selecting;

		static RenderPanelListBox()
		{
			SelectionModeProperty =
				DependencyProperty.Register("SelectionMode",
				typeof(SelectionMode), typeof(RenderPanelListBox),
				new FrameworkPropertyMetadata(SelectionMode.Single));

			// Read-only property: only code holding the key can set it, which the constructor does
			// once.
			SelectedItemsPropertyKey = DependencyProperty.RegisterReadOnly("SelectedItems",
				typeof(IList), typeof(RenderPanelListBox),
				new FrameworkPropertyMetadata());
			SelectedItemsProperty = SelectedItemsPropertyKey.DependencyProperty;

			// Shares LayoutPanel's Layout property; OnLayoutChanged forwards each change to the
			// panel if it already exists.
			LayoutProperty = LayoutPanel.LayoutProperty.AddOwner(typeof(RenderPanelListBox), new PropertyMetadata(default(LayoutFormat), OnLayoutChanged));

			IsTabStopProperty.OverrideMetadata(typeof(RenderPanelListBox), new FrameworkPropertyMetadata(false));
			KeyboardNavigation.DirectionalNavigationProperty.OverrideMetadata(typeof(RenderPanelListBox), new FrameworkPropertyMetadata(KeyboardNavigationMode.Contained));
			KeyboardNavigation.TabNavigationProperty.OverrideMetadata(typeof(RenderPanelListBox), new FrameworkPropertyMetadata(KeyboardNavigationMode.Once));
			IsTextSearchEnabledProperty.OverrideMetadata(typeof(RenderPanelListBox), new FrameworkPropertyMetadata(true));

			// The items panel is always a LayoutPanel. The template is sealed because one instance
			// serves as the default for every list box.
			ItemsPanelTemplate p = new ItemsPanelTemplate(new FrameworkElementFactory(typeof(LayoutPanel)));
			p.Seal();
			ItemsPanelProperty.OverrideMetadata(typeof(RenderPanelListBox), new FrameworkPropertyMetadata(p));

			EventManager.RegisterClassHandler(typeof(RenderPanelListBox), Keyboard.GotKeyboardFocusEvent, new KeyboardFocusChangedEventHandler(OnGotKeyboardFocus));
			// handledEventsToo makes selection run even when a child element has already marked
			// the mouse-down handled.
			EventManager.RegisterClassHandler(typeof(RenderPanelListBox), Mouse.MouseDownEvent, new RoutedEventHandler(OnMouseDownClassHanlder), handledEventsToo: true);
		}

		public RenderPanelListBox()
		{
			_selectedItems = new List<RenderPanelItem>();
			var items = new System.Collections.ObjectModel.ObservableCollection<object>();
			// External edits to this collection come back through OnSelectedItemsCollectionChanged
			// and are turned into a SetSelection call.
			SetValue(SelectedItemsPropertyKey, items);
			items.CollectionChanged += OnSelectedItemsCollectionChanged;

			// The panel may not exist yet when Layout is set, so Layout is pushed again once
			// containers are generated.
			ItemContainerGenerator.StatusChanged += ItemContainerGenerator_StatusChanged;
		}

		protected override void OnItemsChanged(NotifyCollectionChangedEventArgs e)
		{
			base.OnItemsChanged(e);

			//validate that selected items actually exist
			List<RenderPanelItem> toRemove = new List<RenderPanelItem>();
			// Stale entries are gathered first and removed afterwards, because removing while
			// enumerating would break the enumerator. Each Remove fires the SelectedItems handler,
			// which calls SetSelection without that item.
			foreach (RenderPanelItem item in this.SelectedItems)
			{
				if (!this.Items.Contains(item))
					toRemove.Add(item);
			}
			foreach (RenderPanelItem item in toRemove)
			{
				this.SelectedItems.Remove(item);
			}
		}

		/// <summary>
		/// Runs when the base Selector changes selection, for example after SelectedItem is set
		/// from outside. The new list is the current selection minus RemovedItems plus AddedItems.
		/// With {A,B} selected, removed A and added C, the list is {B,C} and B becomes anchor.
		/// </summary>
		protected override void OnSelectionChanged(SelectionChangedEventArgs e)
		{
			if (_selecting)
				return;

			base.OnSelectionChanged(e);

			List<RenderPanelItem> list = new List<RenderPanelItem>(this.SelectedItems.Count);
			foreach (RenderPanelItem item in this.SelectedItems)
			{
				if (!e.RemovedItems.Contains(item))
					list.Add(item);
			}
			foreach (RenderPanelItem item in e.AddedItems)
			{
				list.Add(item);
			}
			if (list.Count > 0)
			{
				RenderPanelItem anchorItem = list[0];
				this.UpdateAnchorAndActionItem(anchorItem);
			}

			this.SetSelection(list);
		}

		internal object AnchorItem
		{
			get { return GetWeakReferenceTarget(ref _anchorItem); }
			set { _anchorItem = new WeakReference(value); }
		}

		internal RenderPanelItem LastActionItem
		{
			get { return GetWeakReferenceTarget(ref _lastActionItem) as RenderPanelItem; }
			set { _lastActionItem = new WeakReference(value); }
		}

		/// <summary>
		/// A RenderPanelItem in Items is its own container; other items get the base container.
		/// </summary>
		protected override bool IsItemItsOwnContainerOverride(object item)
		{
			return item is RenderPanelItem;
		}

		protected override DependencyObject GetContainerForItemOverride()
		{
			return base.GetContainerForItemOverride();
		}

		protected void OnMouseLeftButtonDown(RoutedEventArgs e)
		{
			// Maps the clicked element to its RenderPanelItem; clicks outside any item change
			// nothing.
			RenderPanelItem tvi = ElementFromSubtree(e.OriginalSource as DependencyObject);
			if (tvi != null)
			{
				switch (this.SelectionMode)
				{
					case SelectionMode.Single:
						// In Single mode a Ctrl-click on an unselected item skips
						// MakeSingleSelection; every other click selects only that item.
						if (!this.ItemGetIsSelected(tvi) &&
							((Keyboard.Modifiers & ModifierKeys.Control) == ModifierKeys.Control))
							this.ItemSetIsSelected(tvi, false);
						else
							this.MakeSingleSelection(tvi);
						break;

					case SelectionMode.Multiple:
						this.MakeToggleSelection(tvi);
						break;

					// Ctrl+Shift adds the anchor range to the current selection, Ctrl toggles,
					// Shift replaces the selection with the range, and a plain click selects one
					// item.
					case SelectionMode.Extended:
						if ((Keyboard.Modifiers & (ModifierKeys.Control | ModifierKeys.Shift))
							== (ModifierKeys.Control | ModifierKeys.Shift))
							this.MakeAnchorSelection(tvi, clearCurrent: false);
						else if ((Keyboard.Modifiers & ModifierKeys.Control) == ModifierKeys.Control)
							this.MakeToggleSelection(tvi);
						else if ((Keyboard.Modifiers & ModifierKeys.Shift) == ModifierKeys.Shift)
							this.MakeAnchorSelection(tvi, clearCurrent: true);
						else
							this.MakeSingleSelection(tvi);

						break;
				}

				// The clicked item becomes anchor afterwards, so the next Shift-click measures its
				// range from here.
				this.UpdateAnchorAndActionItem(tvi);
			}
		}

		void ItemContainerGenerator_StatusChanged(object sender, EventArgs e)
		{
			if (this.ItemContainerGenerator.Status == GeneratorStatus.ContainersGenerated)
			{
				LayoutPanel lp = FindLayoutPanel(this);
				if (lp != null)
				{
					lp.Layout = this.Layout;
				}
			}
		}

		private void MakeAnchorSelection(RenderPanelItem item, bool clearCurrent)
		{
			// With no anchor, the last selected item is used, then the first item; with neither
			// there is nothing to select.
			if (this.AnchorItem == null)
			{
				if (_selectedItems.Count > 0)
					this.AnchorItem = _selectedItems[_selectedItems.Count - 1];
				else if (this.Items.Count > 0)
					this.AnchorItem = this.Items[0];

				if (this.AnchorItem == null)
					return;
			}

			int itemIndex = this.Items.IndexOf(item);
			int anchorIndex = this.Items.IndexOf(this.AnchorItem);
			// Indices are ordered so the loop runs low to high. Anchor at 5 and click at 2 gives
			// the loop 2..5 and selects four items.
			if (itemIndex > anchorIndex)
			{
				int index = itemIndex;
				itemIndex = anchorIndex;
				anchorIndex = index;
			}

			IList<RenderPanelItem> items = new List<RenderPanelItem>(_selectedItems);
			if (clearCurrent)
			{
				items.Clear();
			}

			for (int i = itemIndex; i <= anchorIndex; ++i)
			{
				// IndexOf returns -1 for an item not in Items. Anchor missing (-1) and click at 3
				// runs -1..3; -1 is skipped and items 0..3 are selected.
				if (i >= 0 && i < this.Items.Count)
				{
					RenderPanelItem curItem = this.Items[i] as RenderPanelItem;
					if (!items.Contains(curItem))
					{
						items.Add(curItem);
					}
				}
			}

			// Marking the clicked item as last action makes SetSelection choose it as
			// SelectedItem.
			this.LastActionItem = item;
			this.SetSelection(items);
		}

		/// <summary>
		/// Runs when focus moves between items. In Single mode a Ctrl move changes nothing.
		/// Multiple mode only moves the anchor. Extended mode selects a range on Shift, keeps the
		/// existing selection when Ctrl is also held, and leaves a Ctrl-only move unselected.
		/// </summary>
		private void MakeKeyboardSelection(RenderPanelItem item)
		{
			if (item != null)
			{
				switch (this.SelectionMode)
				{
					case SelectionMode.Single:
						if ((Keyboard.Modifiers & ModifierKeys.Control) != ModifierKeys.Control)
							this.MakeSingleSelection(item);

						break;
					case SelectionMode.Multiple:
						this.UpdateAnchorAndActionItem(item);

						break;
					case SelectionMode.Extended:
						if ((Keyboard.Modifiers & ModifierKeys.Shift) == ModifierKeys.Shift)
						{
							bool clearCurrent = (Keyboard.Modifiers & ModifierKeys.Control) != ModifierKeys.Control;
							this.MakeAnchorSelection(item, clearCurrent);
						}
						else
						{
							if ((Keyboard.Modifiers & ModifierKeys.Control) != ModifierKeys.Control)
								this.MakeSingleSelection(item);
						}

						break;
				}
			}
		}

		private void MakeSingleSelection(RenderPanelItem item)
		{
			// Only items owned by this list box can be selected this way.
			if (ItemsControl.ItemsControlFromItemContainer(item) == this)
			{
				this.UpdateAnchorAndActionItem(item);

				List<RenderPanelItem> selectedItems = new List<RenderPanelItem>();
				selectedItems.Add(item);
				this.SetSelection(selectedItems);
			}
		}

		private void MakeToggleSelection(RenderPanelItem item)
		{
			this.UpdateAnchorAndActionItem(item);

			// Works on a copy so _selectedItems stays unchanged until SetSelection compares old
			// and new.
			List<RenderPanelItem> selectedItems = new List<RenderPanelItem>(_selectedItems);
			if (selectedItems.Contains(item))
				selectedItems.Remove(item);
			else
				selectedItems.Add(item);

			this.SetSelection(selectedItems);
		}

		private void UpdateAnchorAndActionItem(RenderPanelItem item)
		{
			this.AnchorItem = item;
			this.LastActionItem = item;
		}

		private void SetSelection(IList<RenderPanelItem> items)
		{
			//if no items, no changes
			if (items == null)
				return;

			_selecting = true;

			// SelectedItem is the last action item if it is in the list, else the last entry, else
			// null. With {A,B,C} and last action B it is B; with last action D it is C.
			if (this.LastActionItem != null && items.Contains(this.LastActionItem))
				this.SelectedItem = this.LastActionItem;
			else if (items.Count > 0)
				this.SelectedItem = items[items.Count - 1];
			else
				this.SelectedItem = null;

			List<RenderPanelItem> removedSelectedItems = new List<RenderPanelItem>(_selectedItems);
			List<RenderPanelItem> addedSelectedItems = new List<RenderPanelItem>();
			List<RenderPanelItem> processedItems = new List<RenderPanelItem>();
			// Builds the diff against the previous selection, taking each item once. Previous
			// {A,B} and new {B,C} give removed {A} and added {C}.
			foreach (RenderPanelItem item in items)
			{
				//dont process same item more than once
				if (!processedItems.Contains(item))
				{
					processedItems.Add(item);
					ItemSetIsSelected(item, true);

					if (removedSelectedItems.Contains(item))
					{
						removedSelectedItems.Remove(item);
					}
					else
					{
						addedSelectedItems.Add(item);
					}
				}
			}
			foreach (RenderPanelItem item in removedSelectedItems)
			{
				ItemSetIsSelected(item, false);
			}

			_selectedItems.Clear();
			// The list is stored as given, order and any duplicates included.
			_selectedItems.AddRange(items);
			this.SelectedItems.Clear();
			foreach (object v in _selectedItems)
				this.SelectedItems.Add(v);

			// The event carries the diff computed above, not the whole lists.
			SelectionChangedEventArgs e = new SelectionChangedEventArgs(SelectionChangedEvent, removedSelectedItems, addedSelectedItems);
			e.Source = this;
			this.RaiseEvent(e);

			//can only do this on the selected item, because programaticly setting the selected item does not change focus!
			//we only know what the selected item is at this point.
			RenderPanelItem rpSelectedItem = this.SelectedItem as RenderPanelItem;
			if (rpSelectedItem != null)
			{
				// Focus goes to the render destination if there is one, otherwise the content, and
				// only when the item has no window or its window is active.
				object c = rpSelectedItem.Content;
				if (rpSelectedItem.RenderDestination != null)
					c = rpSelectedItem.RenderDestination;
				Window window = Window.GetWindow(rpSelectedItem);
				if (window == null || window.IsActive)
				{
					bool focused = true;
					// Control.Focus returns true on success, so WPF focus is attempted only if
					// focusing the WinForms control failed. Other content always falls through to
					// WPF focus.
					if (c is System.Windows.Forms.Control)
						focused = !(c as System.Windows.Forms.Control).Focus();
					if (focused)
					{
						if (c is UIElement)
							(c as UIElement).Focus();
						else
							rpSelectedItem.Focus();
					}
				}
			}

			_selecting = false;
		}

		/// <summary>
		/// Only single-item Add, Remove and Replace and Reset are translated; multi-item changes
		/// and Move throw NotSupportedException. Entries that are not RenderPanelItem are ignored.
		/// </summary>
		private void OnSelectedItemsCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
		{
			if (!_selecting)
			{
				IList<RenderPanelItem> value = new List<RenderPanelItem>(_selectedItems);
				switch (e.Action)
				{
					case NotifyCollectionChangedAction.Add:
						if (e.NewItems.Count != 1)
							throw new NotSupportedException();

						if (e.NewItems[0] is RenderPanelItem)
							value.Add(e.NewItems[0] as RenderPanelItem);

						break;

					case NotifyCollectionChangedAction.Remove:
						if (e.OldItems.Count != 1)
							throw new NotSupportedException();

						if (e.OldItems[0] is RenderPanelItem)
							value.Remove(e.OldItems[0] as RenderPanelItem);

						break;

					case NotifyCollectionChangedAction.Replace:
						if (e.NewItems.Count != 1 || e.OldItems.Count != 1)
							throw new NotSupportedException();

						if (e.OldItems[0] is RenderPanelItem && e.NewItems[0] is RenderPanelItem)
						{
							// The new item is inserted where the old one stood, keeping selection
							// order.
							int index = value.IndexOf(e.OldItems[0] as RenderPanelItem);
							value.Remove(e.OldItems[0] as RenderPanelItem);
							value.Insert(index, e.NewItems[0] as RenderPanelItem);
						}

						break;

					case NotifyCollectionChangedAction.Reset:
						value = new List<RenderPanelItem>();
						// Reset rebuilds the selection from the sender's current contents.
						IEnumerable newCollection = sender as IEnumerable;
						if (newCollection != null)
						{
							foreach (object v in newCollection)
							{
								if (v is RenderPanelItem)
									value.Add(v as RenderPanelItem);
							}
						}

						break;

					default:
						throw new NotSupportedException();
				}

				this.SetSelection(value);
			}
		}

		private static void OnMouseDownClassHanlder(object sender, RoutedEventArgs e)
		{
			RenderPanelListBox listBox = sender as RenderPanelListBox;
			MouseButtonEventArgs mouse = e as MouseButtonEventArgs;
			if (listBox != null && mouse != null)
			{
				// Left clicks always select. Other buttons select only when at most one item is
				// selected, so a right-click leaves a multi-selection intact.
				if (mouse.ChangedButton == MouseButton.Left || listBox.SelectedItems.Count <= 1)
					listBox.OnMouseLeftButtonDown(e);
			}
		}

		private static void OnGotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
		{
			RenderPanelListBox listBox = (RenderPanelListBox)sender;
			RenderPanelItem newFocusedItem = e.NewFocus as RenderPanelItem;
			if (newFocusedItem != null && ItemsControl.ItemsControlFromItemContainer(newFocusedItem) == listBox)
			{
				DependencyObject oldFocus = e.OldFocus as DependencyObject;
				// Keyboard selection runs only when focus moves to one of this box's own items
				// from inside the box or from the box itself; focus coming from outside leaves the
				// selection unchanged.
				if (oldFocus != null && listBox.IsAncestorOf(oldFocus) || oldFocus == listBox) // check whether focus is moving within ListBox
					listBox.MakeKeyboardSelection(newFocusedItem);
			}
		}

		private static void OnLayoutChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
		{
			if (sender is RenderPanelListBox)
			{
				LayoutPanel lp = FindLayoutPanel(sender);
				if (lp != null)
				{
					lp.Layout = (LayoutFormat)e.NewValue;
				}
			}
		}

		private RenderPanelItem ElementFromSubtree(DependencyObject obj)
		{
			// Find the containing RenderPanelItem
			while (obj != null && !(obj is RenderPanelItem) && !object.ReferenceEquals(obj, this))
				obj = VisualTreeHelper.GetParent(obj);

			if ((obj is RenderPanelItem) && this.IsAncestorOf(obj))
				return obj as RenderPanelItem;

			return null;
		}

		private bool ItemGetIsSelected(object item)
		{
			if (item != null)
			{
				// The generated container is preferred; an item that is its own container is read
				// directly.
				DependencyObject container = this.ItemContainerGenerator.ContainerFromItem(item);
				if (container != null)
					return GetIsSelected(container);

				if (item is DependencyObject)
					return GetIsSelected(item as DependencyObject);
			}

			return false;
		}

		private void ItemSetIsSelected(object item, bool value)
		{
			if (item != null)
			{
				DependencyObject container = this.ItemContainerGenerator.ContainerFromItem(item);
				if (container != null)
				{
					// IsSelected is written only when it differs, avoiding redundant
					// property-change notifications.
					if (GetIsSelected(container) != value)
						container.SetValue(Selector.IsSelectedProperty, value);
				}
				else if (item is DependencyObject && GetIsSelected(item as DependencyObject) != value)
					(item as DependencyObject).SetValue(Selector.IsSelectedProperty, value);
			}
		}

		private object GetWeakReferenceTarget(ref WeakReference weakReference)
		{
			if (weakReference != null)
			{
				return weakReference.Target;
			}
			return null;
		}

		/// <summary>
		/// Depth-first search returning the first LayoutPanel found, which may be o itself; null
		/// when none exists.
		/// </summary>
		private static LayoutPanel FindLayoutPanel(DependencyObject o)
		{
			if (o == null)
				return null;

			if (o is LayoutPanel)
				return o as LayoutPanel;

			LayoutPanel result = null;

			int count = System.Windows.Media.VisualTreeHelper.GetChildrenCount(o);
			for (int i = 0; i < count; ++i)
			{
				result = FindLayoutPanel(System.Windows.Media.VisualTreeHelper.GetChild(o, i));
				if (result != null)
					return result;
			}

			return null;
		}

		static readonly DependencyPropertyKey SelectedItemsPropertyKey;
		public static readonly DependencyProperty SelectedItemsProperty;
		[Bindable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Category("Appearance")]
		public IList SelectedItems
		{
			get { return GetValue(SelectedItemsProperty) as IList; }
		}

		public static readonly DependencyProperty SelectionModeProperty;
		public SelectionMode SelectionMode
		{
			get { return (SelectionMode)GetValue(SelectionModeProperty); }
			set { SetValue(SelectionModeProperty, value); }
		}

		public static readonly DependencyProperty LayoutProperty;
		public LayoutFormat Layout
		{
			get { return (LayoutFormat)GetValue(LayoutProperty); }
			set { SetValue(LayoutProperty, value); }
		}
	}
}
