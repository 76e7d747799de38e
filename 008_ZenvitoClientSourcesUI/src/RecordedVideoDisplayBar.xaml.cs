/*
 * Shows recorded video over a time window as a row of 15-minute bars, each bar's coloured segments
 * scaled against the busiest slot, and lets the user select a run of slots with the mouse.
 * RepopulateList builds one empty slot per 15 minutes from TimeStart over Duration. Each slot is
 * kept in _listItems by its start time and the same DisplayBarItem in _listBar. Blocks added to or
 * removed from VideoBlocks are merged into or subtracted from the slot with the same start, and
 * that slot's item is replaced with a recalculated one.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Controls;

namespace Zenvito.Client.Sources.UI
{
    public partial class RecordedVideoDisplayBar : UserControl
    {
        public RecordedVideoDisplayBar()
        {
            InitializeComponent();
            // Subscribing before the first RepopulateList means every later change to VideoBlocks
            // reaches the handler, while this call lays out the default window before any block
            // arrives.
            VideoBlocks.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(VideoBlocks_CollectionChanged);
            RepopulateList();
        }

        /// <summary>
        /// Called whenever the collection content changes.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void VideoBlocks_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // Every case updates _listItems, _listBar and _largestSampleCount together; the lock
            // makes concurrent calls on this instance run one at a time.
            lock (this)
            {
                switch (e.Action)
                {
                    // A Reset, such as VideoBlocks.Clear(), discards every merged count and
                    // rebuilds empty slots.
                    case System.Collections.Specialized.NotifyCollectionChangedAction.Reset:
                        RepopulateList();
                        break;

                    case System.Collections.Specialized.NotifyCollectionChangedAction.Add:
                        // A block is counted only when its TimeStart equals a slot start exactly;
                        // one starting at 10:07 matches no key and is ignored. The slot's block is
                        // combined with the new one through RecordedVideoBlock.Add, and a new
                        // DisplayBarItem carries the sum.
                        foreach (object block in e.NewItems)
                        {
                            //process set of new items to be added
                            RecordedVideoBlock addedRvb = block as RecordedVideoBlock;

                            if (_listItems.ContainsKey(addedRvb.TimeStart))
                            {
                                int index = _listBar.Items.IndexOf(_listItems[addedRvb.TimeStart]);

                                RecordedVideoBlock summedRvb = (_listItems[addedRvb.TimeStart].UnderlyingObject as RecordedVideoBlock).Add(addedRvb);

                                DisplayBarItem modifiedListItem = new DisplayBarItem();
                                modifiedListItem.UnderlyingObject = summedRvb;

                                // The dictionary is updated before any height calculation, so
                                // RecalculateRelativeBarHeights sees the new item rather than the
                                // replaced one.
                                _listItems[addedRvb.TimeStart] = modifiedListItem;

                                // A new maximum changes the scale of every slot, so all heights
                                // are recomputed; otherwise only this slot needs it. Example: with
                                // a largest count of 200, a slot now totalling 250 rescales every
                                // bar against 250.
                                if (summedRvb.TotalImageCount > _largestSampleCount)
                                {
                                    _largestSampleCount = summedRvb.TotalImageCount;
                                    RecalculateRelativeBarHeights();
                                }
                                else
                                {
                                    CalculateRelativeBarHeight(modifiedListItem);
                                }

                                // Removing and inserting at the same index swaps in the new item
                                // while keeping the bar in its time position.
                                _listBar.Items.RemoveAt(index);
                                _listBar.Items.Insert(index, _listItems[addedRvb.TimeStart]);
                            }
                        }
                        break;

                    case System.Collections.Specialized.NotifyCollectionChangedAction.Remove:
                        foreach (object block in e.OldItems)
                        {
                            RecordedVideoBlock removedRvb = block as RecordedVideoBlock;

                            // Mirrors the Add case: blocks without an exactly matching slot are
                            // ignored, and the slot's block is reduced through
                            // RecordedVideoBlock.Subtract into a fresh DisplayBarItem.
                            if (_listItems.ContainsKey(removedRvb.TimeStart))
                            {
                                int index = _listBar.Items.IndexOf(_listItems[removedRvb.TimeStart]);

                                bool adjustLargest = false;

                                // A rescan for a new maximum is done only when the removed block's
                                // own total equals the current largest count.
                                if (removedRvb.TotalImageCount == _largestSampleCount)
                                {
                                    adjustLargest = true;
                                }
                                //process set of new items to be removed
                                RecordedVideoBlock subtractedRvb = (_listItems[removedRvb.TimeStart].UnderlyingObject as RecordedVideoBlock).Subtract(removedRvb);

                                DisplayBarItem modifiedListItem = new DisplayBarItem();
                                modifiedListItem.UnderlyingObject = subtractedRvb;
                                CalculateRelativeBarHeight(modifiedListItem);


                                _listItems[removedRvb.TimeStart] = modifiedListItem;

                                _listBar.Items.RemoveAt(index);
                                _listBar.Items.Insert(index, _listItems[removedRvb.TimeStart]);

                                //adjust largest sample if required

                                if (adjustLargest)
                                {
                                    //iterate through all the BarItems and find the largest sample count
                                    int largestTemp = 0;

                                    // Walks every slot, including the one just replaced, so the
                                    // maximum reflects the subtraction; if it changed, all bars
                                    // are rescaled.
                                    foreach (DisplayBarItem barItem in _listItems.Values)
                                    {
                                        largestTemp = Math.Max((barItem.UnderlyingObject as RecordedVideoBlock).TotalImageCount, largestTemp);
                                    }
                                    //if the largest sample count has changed, update the display bar and bar heights
                                    if (largestTemp != _largestSampleCount)
                                    {
                                        _largestSampleCount = largestTemp;
                                        RecalculateRelativeBarHeights();
                                    }

                                }

                            }

                        }
                        break;
                }
            }
        }

        /// <summary>
        /// When the largest bar height changes, we need to recalculate the heights of all the elements
        /// </summary>
        void RecalculateRelativeBarHeights()
        {

            foreach (DisplayBarItem barItem in _listItems.Values)
            {
                CalculateRelativeBarHeight(barItem);
            }

        }


        /// <summary>
        /// Converts a slot's counts into percentages of _largestSampleCount by integer division, so
        /// values round down and white fills the rest up to 100. Example: largest 200 with alarm
        /// 20, motion 30, event 10 and total 100 gives red 10, blue 15, yellow 5, green
        /// (100-20-10-30)*100/200 = 20, and white 100-50 = 50.
        /// </summary>
        void CalculateRelativeBarHeight(DisplayBarItem dbi)
        {
            RecordedVideoBlock rvb = dbi.UnderlyingObject as RecordedVideoBlock;

            if (_largestSampleCount > 0)
            {
                dbi.RedHeight = (rvb.AlarmImageCount * 100) / _largestSampleCount;
                dbi.BlueHeight = (rvb.MotionImageCount * 100) / _largestSampleCount;
                dbi.YellowHeight = (rvb.EventImageCount * 100) / _largestSampleCount;
                // Green is the share of the total not counted as alarm, event or motion, clamped
                // at 0 if those three add up to more than the total.
                dbi.GreenHeight = Math.Max(0, (rvb.TotalImageCount - rvb.AlarmImageCount - rvb.EventImageCount - rvb.MotionImageCount) * 100 / _largestSampleCount);
                dbi.WhiteHeight = 100 - (dbi.RedHeight + dbi.BlueHeight + dbi.YellowHeight + dbi.GreenHeight);
            }
            else
            {
                // With no largest count the bar is all white, which also avoids dividing by zero.
                dbi.RedHeight = 0;
                dbi.YellowHeight = 0;
                dbi.BlueHeight = 0;
                dbi.GreenHeight = 0;
                dbi.WhiteHeight = 100;
            }

        }


        /// <summary>
        /// Rebuilds the slots from scratch and resets the maximum, so counts merged earlier from
        /// VideoBlocks are lost. The default 7-day duration gives 7 × 24 × 4 = 672 slots. A
        /// duration of 20 minutes gives slots at 0 and 15, the second ending at 30, past the
        /// window.
        /// </summary>
        void RepopulateList()
        {
            _listItems.Clear();
            _listBar.Items.Clear();
            _largestSampleCount = 0;

            for (DateTime dt = _timeStart; dt < _timeStart.Add(_duration); dt = dt.Add(new TimeSpan(0, 15, 0)))
            {
                RecordedVideoBlock rvb = new RecordedVideoBlock();
                rvb.TimeStart = dt;
                rvb.TimeEnd = dt.Add(new TimeSpan(0, 15, 0));
                DisplayBarItem dbi = new DisplayBarItem();
                dbi.UnderlyingObject = rvb;
                _listItems.Add(dt, dbi);
                _listBar.Items.Add(dbi);
            }


        }

        /// <summary>
        /// Retrieves the brush based on the RecordVideoBlockBrush value
        /// </summary>
        /// <param name="rvb"></param>
        /// <returns></returns>
        System.Windows.Media.Brush GetBrushFromRecordedVideoBlock(RecordedVideoBlock rvb)
        {

            //See what video we have
            if (rvb.AlarmImageCount > 0)
            {
                return System.Windows.Media.Brushes.Red;

            }
            else if (rvb.EventImageCount > 0)
            {
                return System.Windows.Media.Brushes.Yellow;

            }
            else if (rvb.MotionImageCount > 0)
            {
                return System.Windows.Media.Brushes.Blue;

            }
            else if (rvb.TotalImageCount > 0)
            {
                return System.Windows.Media.Brushes.Gray;


            }

            // Reached only when all four counts are zero. The checks above run alarm, event,
            // motion, then total, so a slot holding both alarm and motion images gets Red.
            return null;

        }

        /// <summary>
        /// As custom underlying object and DisplayBarItem are used, we cannot hook events to the parent dropdown.
        /// However, we can overide the OnMouseLeftButtonDown within the RecordedVideoDisplayBar.
        /// 
        /// Hit test to find the relevant DisplayBarItem stored as DataContext and work out what item is selected.
        /// 
        /// Set selected index.
        /// </summary>
        protected override void OnMouseLeftButtonDown(System.Windows.Input.MouseButtonEventArgs e)
        {

            //find the nearest object to the point

            DisplayBarItem hitCheck = GetHitTestDisplayBarItem(e.GetPosition(this));

            // A miss returns null, which the items never contain, so clicking outside the bars
            // leaves the selection as it was.
            if (_listBar.Items.Contains(hitCheck))
            {
                DeselectAll();
                // The clicked index becomes the anchor that OnMouseMove extends from.
                _firstSelectedIndex = _listBar.Items.IndexOf(hitCheck);

                SelectRange(_firstSelectedIndex, _firstSelectedIndex);
                (_listBar.Items[_firstSelectedIndex] as DisplayBarItem).IsSelected = true;
            }


            base.OnMouseLeftButtonDown(e);
        }

        protected override void OnMouseMove(System.Windows.Input.MouseEventArgs e)
        {

            // Only a drag with the left button pressed changes the selection.
            if (e.LeftButton == System.Windows.Input.MouseButtonState.Pressed)
            {
                System.Windows.Point p = e.GetPosition(this);
                DisplayBarItem hitCheck = GetHitTestDisplayBarItem(e.GetPosition(this));

                int index = _listBar.Items.IndexOf(hitCheck);

                // Needs an anchor from a prior click and a bar under the pointer. Min and Max let
                // the drag run either way: anchor 5 with the pointer on bar 2 selects bars 2 to 5.
                if (_firstSelectedIndex != -1 && index != -1)
                {
                    int beginRange = Math.Min(index, _firstSelectedIndex);
                    int endRange = Math.Max(index, _firstSelectedIndex);
                    SelectRange(beginRange, endRange);
                }
            }

            base.OnMouseMove(e);
        }

        /// <summary>
        /// Marks bars startIndex to endIndex inclusive as selected and sets the span from the first
        /// bar's start to the last bar's end, so a single 10:00 bar gives 10:00 to 10:15. It writes
        /// the backing fields directly, so the public selection setters and their closest-key
        /// lookup do not run.
        /// </summary>
        void SelectRange(int startIndex, int endIndex)
        {
            for (int i = startIndex; i <= endIndex; i++)
            {
                (_listBar.Items[i] as DisplayBarItem).IsSelected = true;

            }

            _selectionTimeStart = (((_listBar.Items[startIndex] as DisplayBarItem).UnderlyingObject) as RecordedVideoBlock).TimeStart;
            _selectionTimeEnd = (((_listBar.Items[endIndex] as DisplayBarItem).UnderlyingObject) as RecordedVideoBlock).TimeEnd;

        }

        /// <summary>
        /// Clears IsSelected on every slot and drops the anchor, so OnMouseMove ignores drags until
        /// the next click.
        /// </summary>
        void DeselectAll()
        {
            foreach (DisplayBarItem dbi in _listItems.Values)
            {
                dbi.IsSelected = false;
            }

            _firstSelectedIndex = -1;
        }

        /// <summary>
        /// Returns the DisplayBarItem hit directly, or the one carried as DataContext by a
        /// Rectangle from the item template. Any other hit, or none, gives null.
        /// </summary>
        DisplayBarItem GetHitTestDisplayBarItem(System.Windows.Point p)
        {

            System.Windows.Media.HitTestResult htr = System.Windows.Media.VisualTreeHelper.HitTest(this, p);

            if (htr != null)
            {
                //on the bar item
                if (htr.VisualHit is DisplayBarItem)
                {
                    return htr.VisualHit as DisplayBarItem;

                }
                    //on the rectangle in the canvas (child of the bar item data template)
                else if (htr.VisualHit is System.Windows.Shapes.Rectangle)
                {
                    System.Windows.Shapes.Rectangle rect = htr.VisualHit as System.Windows.Shapes.Rectangle;
                    if (rect.DataContext is DisplayBarItem)
                    {
                        return rect.DataContext as DisplayBarItem;
                    }



                }

            }

            return null;
        }

        //this list keeps track of the DBI's placed in the bar item control, so we can update them when needed, instead of using FIndLogicalChild.
        Dictionary<DateTime, DisplayBarItem> _listItems = new Dictionary<DateTime, DisplayBarItem>();

        /// <summary>
        /// Define the start time of displayed data.
        /// </summary>
        public DateTime TimeStart
        {
            get
            {  return _timeStart; }
            set 
            { 
                // A different value rebuilds every slot and discards merged counts; assigning the
                // same value does nothing.
                if (_timeStart != value)
                {
                    _timeStart = value;
                    RepopulateList();
                } 
            }
        }
        DateTime _timeStart = DateTime.UtcNow.Date.AddDays(-7);//defaults to a week ago
        
        /// <summary>
        /// Define the length of time of displayed data
        /// </summary>
        public TimeSpan Duration
        {
            get
            { return _duration; }
            set
            {
                // A different value rebuilds every slot and discards merged counts; assigning the
                // same value does nothing.
                if (_duration != value)
                {
                    _duration = value;
                    RepopulateList();
                }
            }
        }
        TimeSpan _duration = new TimeSpan(7, 0, 0, 0);

        /// <summary>
        /// The beginning selected time from the bar
        /// </summary>
        public DateTime SelectionTimeStart
        {
            get
            {
                return _selectionTimeStart;
            }
            
            set
            {
                if(_selectionTimeStart != value)
                {
                    _selectionTimeStart = value;
                    DateTime dtClosestRounded = _selectionTimeStart;

                    // For a value that is not a slot start, the loop walks the keys in enumeration
                    // order and keeps the first key later than the value, or the last key if none
                    // is later. With keys in time order 00:00, 00:15, 00:30, a value of 00:20
                    // gives 00:30.
                    if (!_listItems.ContainsKey(_selectionTimeStart))
                    {
                        //find the closest value to the end time selected
                        foreach (DateTime key in _listItems.Keys)
                        {
                            dtClosestRounded = key;
                            if (_selectionTimeStart < key)
                            {
                                break;
                            }
                        }

                    }

                    _selectionTimeStartClosestKey = dtClosestRounded;

                }
            }
            
        }

        /// <summary>
        /// The ending selected time from the bar (end of bar)
        /// </summary>
        public DateTime SelectionTimeEnd
        {
            get
            {
                return _selectionTimeEnd;


            }

            set
            {
                if (_selectionTimeEnd != value)
                {
                    _selectionTimeEnd = value;
                    DateTime dtClosestRounded = _selectionTimeEnd;

                    // The end lookup keeps the last key not later than the value and stops at the
                    // first later one, so 00:20 gives 00:15. If the first key is already later,
                    // the value itself is kept.
                    if (!_listItems.ContainsKey(_selectionTimeEnd))
                    {
                     
                        //find the closest value to the end time selected
                        foreach (DateTime key in _listItems.Keys)
                        {
                            if (_selectionTimeEnd < key)
                            {
                                break;
                            }
                            dtClosestRounded = key;
                        }
                        
                    }

                    _selectionTimeEndClosestKey = dtClosestRounded;



                }
            }
            
        }
        /// <summary>
        /// Until a selection is made, start is MaxValue and end is MinValue, so start lies after
        /// end.
        /// </summary>
        DateTime _selectionTimeEnd = DateTime.MinValue;
        DateTime _selectionTimeEndClosestKey = DateTime.MinValue;
        DateTime _selectionTimeStart = DateTime.MaxValue;
        DateTime _selectionTimeStartClosestKey = DateTime.MaxValue;
        /// <summary>
        /// Collection of the video blocks that show up on the display bar.  
        /// </summary>
        public ObservableCollection<RecordedVideoBlock> VideoBlocks
        {
            get 
            { 
                return _videoBlocks; 
            }
        }

        /// <summary>
        /// VideoBlocks exposes no setter, so the constructor's CollectionChanged subscription stays
        /// attached to this one collection.
        /// </summary>
        ObservableCollection<RecordedVideoBlock> _videoBlocks = new ObservableCollection<RecordedVideoBlock>();

       
        /// <summary>
        /// -1 means no anchor; a click sets it and DeselectAll clears it.
        /// </summary>
        int _firstSelectedIndex = -1;
       
        /// <summary>
        /// Largest TotalImageCount among the slots and the denominator of every bar's percentages;
        /// 0 means no data and all-white bars.
        /// </summary>
        int _largestSampleCount = 0;

    }
}
