/*
 * Shows one row per rendered data-count stream, with its name, count, filter and time range. The
 * IDataCountHandler callbacks Add, Remove and Update keep Items in step with the stream renders.
 * Each DataCountItem wraps an IStreamRenderInfo and reads its filter and time range back from the
 * render parameters "DATA_FILTER" and "DATA_COUNT_TIMERANGE". Changing either value unrenders the
 * stream and renders it again with the new parameters. The control's TimeRange property pushes its
 * value into every item, and the reset button and application time-format changes act on that
 * shared range.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using Zenvito.Time;

namespace Zenvito.Client.Sources.UI
{
    public partial class DataCountControl : UserControl, IDataCountHandler
    {
        #region DataCountItem
        /// <summary>
        /// Stores dependency properties for a DataCountItem instance.
        /// </summary>
        private class DataCountItem : INotifyPropertyChanged
        {
            /// <summary>
            /// Specifies the IStreamRenderInfo instance this DataCountItem represents.
            /// </summary>
            private IStreamRenderInfo _info;

            /// <summary>
            /// Specifies the current count of the represented stream.
            /// </summary>
            private int _count;

            /// <summary>
            /// Specifies whether the represented stream is currently being re-rendered.
            /// </summary>
            private bool _rendering;

            /// <summary>
            /// True only inside Rerender; Add and Remove read it to ignore handler callbacks while
            /// any item is being re-rendered.
            /// </summary>
            public bool IsRendering
            {
                get
                {
                    return _rendering;
                }
            }

            public IStreamRenderInfo RenderInfo
            {
                get { return _info; }
                // Raises change notices for every derived property, because Name, Filter and
                // TimeRange are all computed from the info and not stored.
                set
                {
                    _info = value;
                    OnPropertyChanged("Name");
                    OnPropertyChanged("Filter");
                    OnPropertyChanged("Count");
                    OnPropertyChanged("TimeRange");
                }
            }

            public IDataFilter Filter
            {
                get
                {
                    // With no info, or no "DATA_FILTER" parameter in its render parameters, the
                    // filter reads as null.
                    if (_info != null)
                    {
                        IDataFilter result;
                        if (RenderParameter.TryGetValue<IDataFilter>("DATA_FILTER", out result, _info.RenderParameters))
                            return result;
                    }
                    return null;
                }
                set
                {
                    // Compares by reference, so an equal but distinct filter instance still causes
                    // a full re-render.
                    if (!ReferenceEquals(Filter, value))
                    {
                        Rerender(_info, value, TimeRange);
                    }
                }
            }

            public string Name
            {
                get
                {
                    if (_info != null)
                        return _info.Stream.ToString();
                    // "ERROR" is what a row with no render info shows as its name.
                    return "ERROR";
                }
            }

            public ITimeRange TimeRange
            {
                get
                {
                    if (_info != null)
                    {
                        ITimeRange result;
                        if (RenderParameter.TryGetValue<ITimeRange>("DATA_COUNT_TIMERANGE", out result, _info.RenderParameters))
                            return result;
                    }
                    return null;
                }
                set
                {
                    // Same reference test as Filter; TimeRange_Changed and Add reach this setter,
                    // so each item re-renders only when its range is a different instance.
                    if (!ReferenceEquals(TimeRange, value))
                    {
                        Rerender(_info, Filter, value);
                    }
                }
            }

            public int Count
            {
                get { return _count; }
                set
                {
                    _count = value;
                    // Always raises the notice, even when the count has not changed.
                    OnPropertyChanged("Count");
                }
            }

            public IEnumerable Filters
            {
                get
                {
                    // The first entry is the string "No Filter", which is not an IDataFilter, so
                    // picking it reaches Filter as null through OnFilterSelectionChanged. For
                    // example, a channel with two data-count filters yields three entries: "No
                    // Filter" and then the two filters.
                    List<object> filters = new List<object>();
                    filters.Add("No Filter");

                    if (_info != null)
                    {
                        IDataChannel channel = _info.Stream as IDataChannel;
                        if (channel != null)
                        {
                            // Only filters whose usage type is DataCount are offered; streams that
                            // are not data channels get only "No Filter".
                            DataFilterCollection channelFilters = channel.ChannelType.Filters.FindAllByUsageType(DataFilterUsageTypes.DataCount);
                            if (channelFilters != null && channelFilters.Count > 0)
                            {
                                foreach (IDataFilter filter in channelFilters)
                                {
                                    filters.Add(filter);
                                }
                            }
                        }
                    }

                    return filters;
                }
            }

            private void Rerender(IStreamRenderInfo info, IDataFilter filter, ITimeRange time)
            {
                // Set before unrendering so Add and Remove see the item as busy while the old
                // render goes away and the new one arrives.
                _rendering = true;
                try
                {
                    IStream stream = info.Stream;
                    RenderParameter parameter = new RenderParameter(info.RenderDestination);
                    // The new filter and range are added first, and the loop skips these two keys,
                    // so the old values never overwrite the new ones.
                    parameter.AddParameter("DATA_FILTER", filter);
                    parameter.AddParameter("DATA_COUNT_TIMERANGE", time);
                    foreach (var param in info.RenderParameters)
                    {
                        if (param.Key == "DATA_FILTER" || param.Key == "DATA_COUNT_TIMERANGE")
                            continue;
                        parameter.AddParameter(param.Key, param.Value);
                    }

                    // The old render is removed before the new one is made; the info returned by
                    // Render replaces _info directly, without change notices.
                    info.Unrender();
                    _info = stream.Render(parameter);
                }
                finally
                {
                    // Cleared in finally so the item is never left marked as rendering if Unrender
                    // or Render throws.
                    _rendering = false;
                }
            }

            #region INotifyPropertyChanged Members

            /// <summary>
            /// Provides synchronized raises for the PropertyChanged event.
            /// </summary>
            private Zenvito.Common.WeakMulticastDelegate _propertyChanged;

            /// <summary>
            /// Event triggered when a property value changes.
            /// </summary>
            public event PropertyChangedEventHandler PropertyChanged
            {
                // Handler storage goes through the project's WeakMulticastDelegate, the same
                // scheme ApplicationTimeFormat uses for its event.
                add { _propertyChanged = Zenvito.Common.WeakMulticastDelegate.CombineUnique(_propertyChanged, value); }
                remove { _propertyChanged = Zenvito.Common.WeakMulticastDelegate.Remove(_propertyChanged, value); }
            }

            /// <summary>
            /// Raises the PropertyChanged event
            /// </summary>
            private void OnPropertyChanged(string propertyName)
            {
                if (_propertyChanged != null)
                {
                    _propertyChanged.InvokeSafe(this, new PropertyChangedEventArgs(propertyName));
                }
            }
            #endregion
        }
        #endregion

        #region Dependency Properties
        /// <summary>
        /// Read-only outside the control; the constructor is the only place that assigns it.
        /// </summary>
        private static DependencyPropertyKey ItemsPropertyKey =
            DependencyProperty.RegisterReadOnly("Items", typeof(IList), typeof(DataCountControl), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsArrange | FrameworkPropertyMetadataOptions.AffectsRender));
        public static DependencyProperty ItemsProperty = ItemsPropertyKey.DependencyProperty;
        public IList Items
        {
            get
            {
                return GetValue(ItemsProperty) as IList;
            }
            private set
            {
                SetValue(ItemsPropertyKey, value);
            }
        }

        public static DependencyProperty TimeRangeProperty =
            DependencyProperty.Register("TimeRange", typeof(ITimeRange), typeof(DataCountControl), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender, new PropertyChangedCallback(TimeRange_Changed), new CoerceValueCallback(TimeRange_Coerce)));
        public ITimeRange TimeRange
        {
            get
            {
                return GetValue(TimeRangeProperty) as ITimeRange;
            }
            set
            {
                SetValue(TimeRangeProperty, value);
            }
        }
        #endregion

        #region Dependency Property Callbacks
        private static void TimeRange_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            DataCountControl control = sender as DataCountControl;
            if (control != null)
            {
                // Pushes the new range into every row, which re-renders each row whose range is a
                // different instance.
                foreach (DataCountItem item in control.Items)
                {
                    item.TimeRange = e.NewValue as ITimeRange;
                }
            }
        }

        /// <summary>
        /// A null range is replaced with a new FixedStartTimeRange, so TimeRange never reads as
        /// null and TimeFormat_Changed can read TimeRange.Start.
        /// </summary>
        private static object TimeRange_Coerce(DependencyObject sender, object value)
        {
            if (value == null)
                return new FixedStartTimeRange();
            return value;
        }
        #endregion

        #region Constructors
        public DataCountControl()
        {
            ObservableCollection<DataCountItem> items = new ObservableCollection<DataCountItem>();
            // Items must be set before TimeRange, because setting TimeRange runs
            // TimeRange_Changed, which enumerates Items; at that point the list is empty, so
            // nothing re-renders.
            Items = items;

            TimeRange = new FixedStartTimeRange(DateTime.UtcNow);

            InitializeComponent();

            // The handler is kept for the control's lifetime; no matching unsubscribe is made
            // here.
            ApplicationTimeFormat.SelectedTimeFormatChanged += TimeFormat_Changed;
        }
        #endregion

        #region IDataCountHandler Implementation
        public void RemoveSelectedItem()
        {
            if (_dataCountControlListView.SelectedItem == null)
                return;

            DataCountItem item = _dataCountControlListView.SelectedItem as DataCountItem;
            if (item == null)
                return;

            // Only unrenders the selected row's stream; Items itself is not changed here.
            item.RenderInfo.Unrender();
        }

        public void Refresh()
        {

        }

        public bool HasSelections()
        {
            return !(_dataCountControlListView.SelectedItem == null);
        }

        public bool HasItems()
        {
            return Items.Count > 0;
        }

        void IDataCountHandler.Add(IStreamRenderInfo info)
        {
            // While any row is re-rendering, a new info is ignored, so the render made by Rerender
            // does not become a second row.
            foreach (DataCountItem existing in Items)
            {
                if (existing.IsRendering)
                    return;
            }

            {
                DataCountItem item = new DataCountItem();
                item.RenderInfo = info;
                // Assigning the control's range triggers a re-render unless the info already
                // carries this same instance. The item is listed first, so the Add and Remove
                // that the re-render calls back see it re-rendering and leave it one row.
                Items.Add(item);
                item.TimeRange = TimeRange;
            }
        }

        void IDataCountHandler.Remove(IStreamRenderInfo info)
        {
            for (int i = 0; i < Items.Count; i++)
            {
                DataCountItem existing = Items[i] as DataCountItem;
                // Rows are matched by reference to their current render info; an info that matches
                // no row is ignored.
                if (object.ReferenceEquals(info, existing.RenderInfo))
                {
                    // A row that is being re-rendered keeps its place even though its old render
                    // is being removed.
                    if (existing.IsRendering)
                        return;
                    Items.RemoveAt(i);
                    return;
                }
            }
        }

        void IDataCountHandler.Update(IStreamRenderInfo info, int count)
        {
            foreach (DataCountItem existing in Items)
            {
                if (object.ReferenceEquals(info, existing.RenderInfo))
                {
                    // Setting Count raises a change notice, so the row's displayed count updates;
                    // an unknown info leaves every row unchanged.
                    existing.Count = count;
                    return;
                }
            }
        }
        #endregion

        #region Event Handlers
        /// <summary>
        /// Event handler for ComboBoxes selection changed method.  This coalesces to the data
        /// item assigned to the parent list view item and updates the underlying data transform.
        /// </summary>
        /// <param name="sender">A ComboBoxItem</param>
        /// <param name="args"> The selection changed arguments.</param>
        private void OnFilterSelectionChanged(object sender, SelectionChangedEventArgs args)
        {
            Selector combo = sender as Selector;
            if (combo != null)
            {
                // Null when "No Filter" or nothing is selected.
                IDataFilter filter = combo.SelectedItem as IDataFilter;
                
                // first find the item that hosts us
                object item = sender;
                // Walks up the visual tree from the combo box until a ListViewItem is found or the
                // root is passed, in which case item ends as null and nothing changes.
                while (item != null)
                {
                    item = VisualTreeHelper.GetParent(item as DependencyObject);
                    if (item is ListViewItem)
                        break;
                }

                ListViewItem expectedContentItem = item as ListViewItem;
                if (expectedContentItem != null)
                {
                    DataCountItem countItem = expectedContentItem.Content as DataCountItem;
                    if (countItem != null)
                    {
                        // Goes through the Filter setter, which re-renders the row's stream only
                        // if the chosen filter is a different instance.
                        countItem.Filter = filter;
                    }
                }
            }
        }
        #endregion

        private void Reset_Click(object sender, RoutedEventArgs e)
        {
            // Only a FixedStartTimeRange can be reset; any other range kind leaves the button with
            // no effect.
            FixedStartTimeRange time = TimeRange as FixedStartTimeRange;
            if (time != null)
            {
                time.SynchronizeWithNow();
                // Start is moved to the current UTC time after SynchronizeWithNow, so the count
                // window restarts from the click.
                time.Start = DateTime.UtcNow;
            }
        }


        private void TimeFormat_Changed(object sender, EventArgs e)
        {
            DateTime value = TimeRange.Start;

            // Quite a hack, but force update to TimeRange
            FixedStartTimeRange time = TimeRange as FixedStartTimeRange;
            if (time != null)
            {
                // Start is moved one tick forward and then back, so it changes twice but ends on
                // its original value; for example, a start of 12:00:00 becomes 12:00:00 plus one
                // tick and then 12:00:00 again. Range kinds other than FixedStartTimeRange are
                // left untouched.
                time.Start = value.AddTicks(1);
                time.Start = value;
            }
        }
    }
}
