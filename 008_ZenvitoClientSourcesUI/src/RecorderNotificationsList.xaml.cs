/*
 * Shows recorder notifications from a DataTransactionItemCollection in a list view, and merges
 * follow-up notifications into the row of the event they belong to. The host calls OnListChanged
 * for each change, and each added item goes through AddItemToList, which wraps it and asks
 * UpdateEventInfoFromCache whether it updates a cached event. An item with a StartTime that
 * matches nothing is cached under an id from GetEventId and appended to _eventListSource. A later
 * item that matches it, by id or by camera and event type through AnalyzeAndFind, copies its
 * EndTime, Alarmed and FrameCount into that row and removes the row from the cache.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Zenvito.Client.Sources;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows.Input;


namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Interaction logic for RecorderNotificationsList.xaml
    /// </summary>
    public partial class RecorderNotificationsList : UserControl, IDataTransactionItemHandler
    {
        /// <summary>
        /// RecorderNotificationsList control constructor
        /// </summary>
        public RecorderNotificationsList()
        {
            InitializeComponent();

            _eventListSource = new ObservableCollection<DataTransactionItemWrapper>();
            // CURRENTEVENT_MAX is used only here, as the dictionary's initial capacity; nothing
            // else limits how many entries the cache holds.
            _currentEventsCache = new Dictionary<Int64, DataTransactionItemWrapper>(CURRENTEVENT_MAX);

            _recorderNotificationsListView.MouseDown += new MouseButtonEventHandler(RecorderNotificationsListView_MouseDown);
            _recorderNotificationsListView.SelectionChanged += new SelectionChangedEventHandler(RecorderNotificationsListView_SelectionChanged);
            _recorderNotificationsListView.GotFocus += new RoutedEventHandler(RecorderNotificationsListView_GotFocus);
        }


        private void RecorderNotificationsListView_MouseDown(object sender, MouseButtonEventArgs e)
        {
        }

        private void RecorderNotificationsListView_SelectionChanged(object sender, SelectionChangedEventArgs args)
        {
        }

        private void RecorderNotificationsListView_GotFocus(object sender, RoutedEventArgs args)
        {
        }

        #region IDataTransactionItemHandler Members

        /// <summary>
        /// Handle data item client action
        /// </summary>
        /// <param name="action">Data item client action</param> 
        public void HandleClientAction(DataTransactionItem action)
        {
        }

        /// <summary>
        /// Handle property 'CurrentIndex' for rendered data transactions
        /// </summary>
        /// <param name="list">Data transaction list</param>
        /// <param name="currentIndex">Current index</param> 
        public void OnCurrentIndexChanged(DataTransactionItemCollection list, int currentIndex)
        {
        }

        /// <summary>
        /// Handle collection 'ListChanged' for rendered data transactions
        /// </summary>
        /// <param name="list">Data transaction list</param>
        /// <param name="e">List change information</param> 
        public void OnListChanged(DataTransactionItemCollection list, ListChangedEventArgs e)
        {
            try
            {
                // A null list leaves both the view and the cache untouched; an empty list is still
                // processed, so a Reset with no items clears them.
                if (list == null)
                    return;

                // The view is bound on the first change rather than in the constructor, so
                // FindResource runs once the control's resources are available.
                if (_recorderNotificationsListView.ItemsSource == null)
                {
                    // The resource is looked up by key; if it is missing or is not a
                    // CollectionViewSource, ItemsSource stays null and the lookup is retried on
                    // the next change, while _eventListSource is still filled.
                    CollectionViewSource srcViewCollection = this.FindResource("_srcViewCollection") as CollectionViewSource;
                    if (srcViewCollection != null)
                    {
                        srcViewCollection.Source = _eventListSource;
                        _recorderNotificationsListView.ItemsSource = srcViewCollection.View;
                    }
                }

                switch (e.ListChangedType)
                {
                    case ListChangedType.ItemAdded:

                        // Only the last element of the source list is taken, so this expects
                        // additions at the end. An update to an earlier event produces no new row
                        // (see AddItemToList).
                        AddItemToList(list[list.Count - 1]);
                        break;

                    case ListChangedType.ItemDeleted:

                        // The first displayed row is removed whatever index e reports. The cache
                        // keeps its entry for that row.
                        if (_eventListSource.Count > 0)
                            _eventListSource.RemoveAt(0);
                        break;

                    case ListChangedType.Reset:

                        // Both the rows and the cache are cleared before every item is replayed
                        // through AddItemToList, so merging is rebuilt from the source order.
                        _eventListSource.Clear();
                        _currentEventsCache.Clear();

                        for (int i = 0; i < list.Count; i++)
                            AddItemToList(list[i]);
                        break;
                }
            }
            catch (Exception)
            {

            }

        }

        #endregion
        /// <summary>
        /// _eventListSource is what the view displays, through the _srcViewCollection view.
        /// _currentEventsCache maps event ids to rows that can still receive an update; an entry
        /// leaves it once an update has been merged.
        /// </summary>
        private ObservableCollection<DataTransactionItemWrapper> _eventListSource;
        private Dictionary<long, DataTransactionItemWrapper> _currentEventsCache;
        private readonly int CURRENTEVENT_MAX = 100;

        /// <summary>
        /// Derives the cache key in order: a numeric EventID (for example "42" gives 42), else a
        /// GUID EventID's hash code widened to long, else a fresh _uniqueIndex value if
        /// CameraNumber is present, else 0. An EventID that is neither numeric nor a GUID falls
        /// through to the camera check. Each call on a camera-only item advances the counter, so
        /// such an item never finds its earlier key again.
        /// </summary>
        private long GetEventId(DataTransactionItemWrapper dt)
        {
            long id = 0;
            
            // try eventID attribute
            if (dt.FieldNames.Contains("EventID"))
            {
                if (Int64.TryParse(dt["EventID"], out id))
                    return id;

                try
                {
                    // guid
                    Guid g = new Guid(dt["EventID"]);
                    id = g.GetHashCode();
                    return id;
                }
                catch
                {}
            }

            // try camera attribute
            if (dt.FieldNames.Contains("CameraNumber"))
            {
                 
                // just return the next uniqueindex
                id = _uniqueIndex++;
                return id;
            }

            return id;
        }

        private void AddToCache(DataTransactionItemWrapper dt)
        {
            long id = GetEventId(dt);

            // Zero means no id, so an item without an EventID or CameraNumber is shown but never
            // cached and can never be updated.
            if (id != 0)
                _currentEventsCache[id] = dt;
        }
 
        private void RemoveFromCache(DataTransactionItemWrapper dt)
        {
            long id = GetEventId(dt);
            
            if (_currentEventsCache.ContainsKey(id))
            {
                _currentEventsCache.Remove(id);
            }
        }
        
        private void RemoveFromCache(long id)
        {
            if (_currentEventsCache.ContainsKey(id))
            {
                _currentEventsCache.Remove(id);
            }
        }

        private DataTransactionItemWrapper IsInCache(DataTransactionItemWrapper dt)
        {
            long id = GetEventId(dt);
            if (_currentEventsCache.ContainsKey(id))
            {
                return _currentEventsCache[id];
            }

            return null;
        }

        private DataTransactionItemWrapper UpdateEventInfoFromCache(DataTransactionItemWrapper dtNew)
        {
            DataTransactionItemWrapper dtExisting = null;
            long indexOfExisting = 0;
            // For a camera-only item IsInCache always misses, because GetEventId returns a new
            // key, so these items are matched through AnalyzeAndFind.
            if ((dtExisting = IsInCache(dtNew)) == null)
            {
                // An uncached item that carries both an EventID and a StartTime is treated as a
                // new event rather than matched by camera and type.
                if (dtNew.FieldNames.Contains("EventID") && dtNew.FieldNames.Contains("StartTime"))
                    return null;

                indexOfExisting = AnalyzeAndFind(dtNew);
                if (indexOfExisting == 0)
                    return null;
                dtExisting = _currentEventsCache[indexOfExisting];
            }

            if (dtNew.FieldNames.Contains("EndTime"))
            {
                dtExisting["EndTime"] = dtNew["EndTime"];
            }

            if (dtNew.FieldNames.Contains("Alarmed"))
                dtExisting["Alarmed"] = dtNew["Alarmed"];

            if (dtNew.FieldNames.Contains("FrameCount"))
                dtExisting["FrameCount"] = dtNew["FrameCount"];

            // Removing the entry means each cached event receives at most one update; later
            // notifications for it can only match other cached events.
            if (indexOfExisting != 0)
                RemoveFromCache(indexOfExisting);
            else
                RemoveFromCache(dtExisting);

            return dtExisting;
        }

        /// <summary>
        /// Starts at 1 so that generated ids are never 0, which AddToCache would skip.
        /// </summary>
        private long _uniqueIndex = 1;
    
        private long AnalyzeAndFind(DataTransactionItemWrapper dtNew)
        {
            long indexMatch = 0;
            List<DataTransactionItemWrapper> otherEvents = new List<DataTransactionItemWrapper>(_currentEventsCache.Values);
            List<long> otherEventsKeys = new List<long>(_currentEventsCache.Keys);

            // A cached event matches unless both items have a CameraNumber or a RecorderEventType
            // and the values differ by ordinal comparison. A missing field on either side counts
            // as a match.
            List<DataTransactionItemWrapper> matchList = otherEvents.FindAll(new Predicate<DataTransactionItemWrapper>(delegate(DataTransactionItemWrapper dtOrig)
                {
                    // end evaluation(return false for no match) if one of the conditions fail
                                  
                    // first check if camera is diffferent
                    if (dtOrig.FieldNames.Contains("CameraNumber") && dtNew.FieldNames.Contains("CameraNumber") && (string.CompareOrdinal(dtOrig["CameraNumber"], dtNew["CameraNumber"]) != 0))
                        return false;

                    // second check if it's the same event type
                    if (dtOrig.FieldNames.Contains("RecorderEventType") && dtNew.FieldNames.Contains("RecorderEventType") && (string.CompareOrdinal(dtOrig["RecorderEventType"], dtNew["RecorderEventType"]) != 0))
                        return false;

                    return true;
                }));

            // we'll choose the match with the lowest index

            if (matchList == null || matchList.Count == 0)
                return 0;

            if (matchList.Count > 0)
            {
                // sanity check
                if (matchList[0].FieldNames.Contains("CameraNumber"))
                {
                    try
                    {
                        // The parse only validates the first match. A non-integer CameraNumber
                        // makes the whole search report no match.
                        int i = Int32.Parse(matchList[0]["CameraNumber"]);
                    }
                    catch
                    {
                        return 0;
                    }
                }

                // get index of matching list
                List<long> indexList = new List<long>();
                long minIndex = 0;

                // Each key is recovered by comparing stored values by reference against the
                // matched wrapper.
                foreach (DataTransactionItemWrapper dt in matchList)
                {
                    foreach (long l in _currentEventsCache.Keys)
                    {
                        if (_currentEventsCache[l] == dt)
                        {
                            indexList.Add(l);
                            break;
                        }
                    }
                }

                // The smallest key wins. For example, matches stored under keys 5 and 3 give 3.
                // Because camera-only keys come from the rising counter, this picks the earliest
                // of those entries.
                foreach (long l in indexList)
                {
                    if (minIndex == 0)
                        minIndex = l;
                    else if (l < minIndex)
                        minIndex = l;
                }

                indexMatch = minIndex;

            }

            return indexMatch;
        }

        private void AddItemToList(DataTransactionItem dt)
        {
            if (dt == null)
                return;

            DataTransactionItemWrapper dtWrapper = new DataTransactionItemWrapper(dt);

            // this adds end time to existing event in cache
            DataTransactionItemWrapper existingItemInCache = UpdateEventInfoFromCache(dtWrapper);

            // if found existing, notify the list so the updated fields are shown
            if (existingItemInCache != null)
            {
                int index = _eventListSource.IndexOf(existingItemInCache);
                            
                // prevent switching selection
                if (index >= 0 && index < _eventListSource.Count)
                {
                    // Moving a row onto its own index raises a collection-change notification, so
                    // the view redraws the updated fields without the remove and insert that would
                    // drop the selection.
                    _eventListSource.Move(index, index);
                }                           
            }
            else
            {
                // An item that updates nothing and has no StartTime is neither shown nor cached.
                if (dtWrapper.FieldNames.Contains("StartTime"))
                {
                    AddToCache(dtWrapper);

                    // The reason we don't use insert + 'ValidSince' property is that
                    // 1) the other events that takes up the top slots like a VideoLoss using InsertIndex 
                    // will have to update using ValidSince which causes it to keep repositioning
                    // 2) we also want move operations to show a smoother change, an insert/ remove
                    // would cause the entirely list to be refreshed!
                    _eventListSource.Add(dtWrapper);
                }
            }
        }
    }
}
