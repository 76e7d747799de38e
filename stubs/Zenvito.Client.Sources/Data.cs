// Stand-in for the client SDK's data transactions (events and notifications sent by recorders and
// servers) and recorded-video summaries. The collections and field access do their real work; no
// server sends any here.
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Zenvito.Client.Sources
{
    /// <summary>One transaction: named text fields.</summary>
    public class DataTransactionItem
    {
        private readonly Dictionary<string, string> _fields = new Dictionary<string, string>();

        public IDictionary<string, string> Fields { get { return _fields; } }
    }

    public class DataTransactionItemCollection : List<DataTransactionItem>
    {
    }

    /// <summary>The fields of a transaction, read and written by name.</summary>
    public class DataTransactionItemWrapper
    {
        private readonly DataTransactionItem _item;

        public DataTransactionItemWrapper(DataTransactionItem item)
        {
            _item = item;
        }

        public ICollection<string> FieldNames { get { return _item.Fields.Keys; } }

        public string this[string field]
        {
            get
            {
                string value;
                return _item.Fields.TryGetValue(field, out value) ? value : null;
            }
            set { _item.Fields[field] = value; }
        }
    }

    public interface IDataTransactionItemHandler
    {
        void HandleClientAction(DataTransactionItem action);
        void OnCurrentIndexChanged(DataTransactionItemCollection list, int currentIndex);
        void OnListChanged(DataTransactionItemCollection list, ListChangedEventArgs e);
    }

    public enum RecorderEventType
    {
        Unknown,
        Motion,
        HardAlarm,
        SoftAlarm,
        Trigger,
        VideoLoss,
        Manual,
        Serial,
    }

    /// <summary>The images recorded in a span of time, by kind.</summary>
    public class RecordedVideoBlock
    {
        public DateTime TimeStart { get; set; }
        public DateTime TimeEnd { get; set; }
        public int TotalImageCount { get; set; }
        public int AlarmImageCount { get; set; }
        public int EventImageCount { get; set; }
        public int MotionImageCount { get; set; }

        /// <summary>A block over the same span with the counts of both blocks added.</summary>
        public RecordedVideoBlock Add(RecordedVideoBlock other)
        {
            return Combine(other, 1);
        }

        /// <summary>A block over the same span with the other block's counts taken away.</summary>
        public RecordedVideoBlock Subtract(RecordedVideoBlock other)
        {
            return Combine(other, -1);
        }

        private RecordedVideoBlock Combine(RecordedVideoBlock other, int sign)
        {
            return new RecordedVideoBlock
            {
                TimeStart = TimeStart,
                TimeEnd = TimeEnd,
                TotalImageCount = TotalImageCount + sign * other.TotalImageCount,
                AlarmImageCount = AlarmImageCount + sign * other.AlarmImageCount,
                EventImageCount = EventImageCount + sign * other.EventImageCount,
                MotionImageCount = MotionImageCount + sign * other.MotionImageCount,
            };
        }
    }

    /// <summary>
    /// One bar of a recorded-video bar chart: the heights (percent) of its coloured parts and the
    /// object it stands for.
    /// </summary>
    public class DisplayBarItem : System.Windows.Controls.ContentControl
    {
        public object UnderlyingObject { get; set; }
        public int RedHeight { get; set; }
        public int BlueHeight { get; set; }
        public int YellowHeight { get; set; }
        public int GreenHeight { get; set; }
        public int WhiteHeight { get; set; }
        public bool IsSelected { get; set; }
    }
}
