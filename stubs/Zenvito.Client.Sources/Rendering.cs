// Stand-in for the client SDK's rendering of streams into a video wall: render results, groups of
// streams laid out in a layout, and the playback sources behind them. Layout arithmetic and the
// collections do their real work; playback, recorders and remote sources are servers that are not
// here, so nothing in this stand-in plays or connects.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace Zenvito.Client.Sources
{
    public interface IStreamRenderInfo
    {
        IStream Stream { get; }
        object RenderDestination { get; }
        IEnumerable<KeyValuePair<string, object>> RenderParameters { get; }
        IVideoOverlay VideoOverlay { get; }
        IPTZControl PTZControl { get; }
        event EventHandler VideoSizeChanged;
        void Unrender();
    }

    /// <summary>
    /// The render of one stream to one destination. Cameras get an overlay that keeps what it is
    /// given; the render is listed in StreamRenderInfoCollection.Instance until it is unrendered.
    /// </summary>
    public class StreamRenderInfo : IStreamRenderInfo
    {
        public StreamRenderInfo(IStream stream, object destination)
        {
            Stream = stream;
            var parameter = destination as RenderParameter;
            RenderDestination = parameter != null ? parameter.Destination : destination;
            RenderParameters = parameter != null ? parameter.Parameters.ToList() : new List<KeyValuePair<string, object>>();
            if (stream is ICamera)
                VideoOverlay = new VideoOverlay();
            IsRendered = true;
            StreamRenderInfoCollection.Instance.Add(this);
        }

        public IStream Stream { get; }
        public object RenderDestination { get; }
        public IEnumerable<KeyValuePair<string, object>> RenderParameters { get; }
        public IVideoOverlay VideoOverlay { get; }
        public IPTZControl PTZControl { get { return (Stream as ICamera)?.PTZControl; } }
        public bool IsRendered { get; private set; }

        public event EventHandler VideoSizeChanged { add { } remove { } }

        public void Unrender()
        {
            IsRendered = false;
            StreamRenderInfoCollection.Instance.Remove(this);
        }
    }

    public class StreamRenderInfoCollection : List<IStreamRenderInfo>
    {
        /// <summary>Every render that has not been unrendered.</summary>
        public static readonly StreamRenderInfoCollection Instance = new StreamRenderInfoCollection();

        public StreamRenderInfoCollection FindAllByRenderDestination(object destination)
        {
            var result = new StreamRenderInfoCollection();
            lock (this)
                result.AddRange(this.Where(info => ReferenceEquals(info.RenderDestination, destination)));
            return result;
        }

        public IStreamRenderInfo FindByType(StreamType type)
        {
            return this.FirstOrDefault(info => info.Stream != null && info.Stream.Type == type);
        }

        public bool ExistsStream(IStream stream)
        {
            return this.Any(info => ReferenceEquals(info.Stream, stream));
        }

        /// <summary>Unrenders every render in the collection; the items are not used.</summary>
        public void UnrenderRange(object items)
        {
            foreach (var info in ToArray())
                info.Unrender();
        }
    }

    public enum LayoutFormat
    {
        Unknown,
        NotSet,
        SingleView,
        Layout_1x1,
        QuadView,
    }

    /// <summary>The cells of each layout, as percentages of the whole and as bounds.</summary>
    public static class LayoutHelper
    {
        public static RectangleF[] GetLayoutFormatPercentages(LayoutFormat format)
        {
            switch (format)
            {
                case LayoutFormat.SingleView:
                case LayoutFormat.Layout_1x1:
                    return Grid(1);
                case LayoutFormat.QuadView:
                    return Grid(2);
                default:
                    return new RectangleF[0];
            }
        }

        public static RectangleF[] GetLayoutFormatBounds(LayoutFormat format, RectangleF bounds)
        {
            return GetLayoutFormatPercentages(format).Select(p => new RectangleF(
                bounds.X + bounds.Width * p.X / 100, bounds.Y + bounds.Height * p.Y / 100,
                bounds.Width * p.Width / 100, bounds.Height * p.Height / 100)).ToArray();
        }

        private static RectangleF[] Grid(int size)
        {
            var cells = new RectangleF[size * size];
            float step = 100f / size;
            for (int i = 0; i < cells.Length; i++)
                cells[i] = new RectangleF(i % size * step, i / size * step, step, step);
            return cells;
        }
    }

    public interface IPtzSavedCoordinates
    {
    }

    /// <summary>The streams of one cell of a render group, with the PTZ position saved for it.</summary>
    public class RenderGroupItem
    {
        private static int _lastUniqueId;

        public RenderGroupItem()
            : this(new StreamCollection())
        {
        }

        public RenderGroupItem(IStream stream)
            : this(new StreamCollection(stream))
        {
        }

        public RenderGroupItem(StreamCollection streams)
            : this(streams, null)
        {
        }

        public RenderGroupItem(StreamCollection streams, string renderDestinationType)
        {
            Streams = new StreamCollection(streams ?? new StreamCollection());
            RenderDestinationType = renderDestinationType;
        }

        public RenderGroupItem(RenderGroupItem item)
            : this(item.Streams, item.RenderDestinationType)
        {
            Pan = item.Pan;
            Tilt = item.Tilt;
            Zoom = item.Zoom;
            ValidPtz = item.ValidPtz;
            UniqueId = item.UniqueId;
        }

        public StreamCollection Streams { get; }
        public string RenderDestinationType { get; set; }
        public int Pan { get; set; }
        public int Tilt { get; set; }
        public int Zoom { get; set; }
        public int ValidPtz { get; set; }
        public int UniqueId { get; set; }

        /// <summary>Gives the item an id no other item of this process has.</summary>
        public void AssignUniqueIdentifier()
        {
            UniqueId = System.Threading.Interlocked.Increment(ref _lastUniqueId);
        }
    }

    /// <summary>A layout and the streams of its cells, by cell index.</summary>
    public class RenderGroup
    {
        public RenderGroup()
            : this(LayoutFormat.NotSet)
        {
        }

        public RenderGroup(LayoutFormat layout)
        {
            Layout = layout;
            Items = new Dictionary<int, RenderGroupItem>();
        }

        public RenderGroup(RenderGroup group)
            : this(group.Layout)
        {
            foreach (var item in group.Items)
                Items.Add(item.Key, new RenderGroupItem(item.Value));
        }

        public LayoutFormat Layout { get; set; }
        public Dictionary<int, RenderGroupItem> Items { get; }

        /// <summary>Whether one of the streams comes from a seekable (recorded) source.</summary>
        public bool IsSeekable
        {
            get { return GetSeekableSource() != null; }
        }

        public ISeekableSource GetSeekableSource()
        {
            return Items.Values.SelectMany(item => item.Streams).Select(stream => stream.Source).OfType<ISeekableSource>().FirstOrDefault();
        }
    }

    public enum TransportReturnCodes
    {
        Success,
        Failure,
    }

    public interface ITransport
    {
        double Rate { get; }
        TimeSpan CurrentPosition { get; set; }
        TimeSpan Duration { get; }
        TransportReturnCodes Play();
        TransportReturnCodes Play(double rate);
        TransportReturnCodes Pause();
        TransportReturnCodes PlayFastForward();
        TransportReturnCodes PlayFastReverse();
        TransportReturnCodes FrameForward();
        TransportReturnCodes FrameReverse();
    }

    public delegate void PlaybackCompleteEventHandler(object sender, EventArgs e);

    public interface ISeekableSource
    {
        ITransport Transport { get; }
        double Rate { get; }
        bool IsRunning { get; }
        TimeSpan CurrentPosition { get; }
        event PlaybackCompleteEventHandler PlaybackComplete;
        void Play(double rate);
        void PlayBOF();
        void PlayEOF();
        void SetCurrentPositionFinal(TimeSpan position);
    }

    /// <summary>
    /// A search of recorded video over a time range, and the transport that plays what it found.
    /// The stand-in recorders record without gaps, so every input stream is found for a range that
    /// is not empty. There is no renderer: playing moves no position, and an export makes no file.
    /// </summary>
    public class Search : ITransport, IDisposable
    {
        private const double MaxRate = 64;

        public DateTime TimeStart { get; set; }
        public DateTime TimeEnd { get; set; }
        public StreamCollection InputStreams { get; } = new StreamCollection();
        public StreamCollection OutputStreams { get; } = new StreamCollection();
        public ExportVideoFormat ExportFileVideoFormat { get; set; }
        public int ExportQuality { get; set; }
        public Size ExportResolution { get; set; }
        public string ExportFileName { get; set; }
        public double Rate { get; private set; } = 1;
        public TimeSpan CurrentPosition { get; set; }
        public TimeSpan Duration { get { return TimeEnd > TimeStart ? TimeEnd - TimeStart : TimeSpan.Zero; } }
        public bool IsRunning { get; private set; }
        public bool IsExporting { get { return false; } }

        public event System.ComponentModel.AsyncCompletedEventHandler SearchCompleted;

        public void PerformSearch()
        {
            OutputStreams.Clear();
            if (TimeEnd > TimeStart)
                OutputStreams.AddRange(InputStreams.Where(stream => stream != null));
        }

        /// <summary>Searches on another thread; SearchCompleted is raised on the caller's context.</summary>
        public void PerformSearchAsync()
        {
            var operation = System.ComponentModel.AsyncOperationManager.CreateOperation(null);
            System.Threading.Tasks.Task.Run(() =>
            {
                Exception error = null;
                try
                {
                    PerformSearch();
                }
                catch (Exception ex)
                {
                    error = ex;
                }
                operation.PostOperationCompleted(state => SearchCompleted?.Invoke(this, new System.ComponentModel.AsyncCompletedEventArgs(error, false, null)), null);
            });
        }

        public TransportReturnCodes Export(IStream stream)
        {
            return OutputStreams.Contains(stream) && !string.IsNullOrEmpty(ExportFileName) ? TransportReturnCodes.Success : TransportReturnCodes.Failure;
        }

        public TransportReturnCodes Play()
        {
            return Play(1);
        }

        public TransportReturnCodes Play(double rate)
        {
            if (OutputStreams.Count == 0)
                return TransportReturnCodes.Failure;
            Rate = rate;
            IsRunning = true;
            return TransportReturnCodes.Success;
        }

        public TransportReturnCodes Pause()
        {
            if (OutputStreams.Count == 0)
                return TransportReturnCodes.Failure;
            IsRunning = false;
            return TransportReturnCodes.Success;
        }

        public void Resume()
        {
            Play(Rate);
        }

        /// <summary>Doubles a forward rate, up to 64 times; from pause or reverse it starts at 2.</summary>
        public TransportReturnCodes PlayFastForward()
        {
            return Play(IsRunning && Rate > 0 ? Math.Min(Rate * 2, MaxRate) : 2);
        }

        public TransportReturnCodes PlayFastReverse()
        {
            return Play(IsRunning && Rate < 0 ? Math.Max(Rate * 2, -MaxRate) : -2);
        }

        /// <summary>There are no frames to step through here: a frame step pauses.</summary>
        public TransportReturnCodes FrameForward()
        {
            return Pause();
        }

        public TransportReturnCodes FrameReverse()
        {
            return Pause();
        }

        public void Dispose()
        {
            IsRunning = false;
        }
    }

    /// <summary>Pauses a running search and resumes it when disposed.</summary>
    public sealed class SearchResumer : IDisposable
    {
        private readonly Search _search;
        private readonly bool _wasRunning;

        public SearchResumer(Search search)
        {
            _search = search;
            _wasRunning = search != null && search.IsRunning;
            if (_wasRunning)
                search.Pause();
        }

        public void Dispose()
        {
            if (_wasRunning)
                _search.Resume();
        }
    }

    public interface IRemoteSource
    {
        bool IsRemoteSource { get; }
        int MaxCameraStreams { get; }
        bool AllowRemoteStream(IStream stream);
        void DecrementRemoteStream();
    }

    public interface INetworkEndpoint
    {
        string IPAddress { get; }
        int Port { get; }
        string Username { get; }
    }

    public interface IRecorder
    {
        bool IsConnected { get; }
        string IPAddress { get; }
        int Port { get; }
        string Username { get; }
        TimeSpan RecorderLocalTimeBias { get; }
        List<ICamera> Cameras { get; }
        void Close();
    }

    /// <summary>A recorder kept in memory: its cameras are the ones added to its list.</summary>
    public class DVRRecorder : IRecorder
    {
        public DVRRecorder(string ipAddress, int port, string userName)
        {
            IPAddress = ipAddress;
            Port = port;
            Username = userName;
        }

        public bool IsConnected { get; internal set; }
        public string IPAddress { get; }
        public int Port { get; }
        public string Username { get; }
        public TimeSpan RecorderLocalTimeBias { get; set; }
        public List<ICamera> Cameras { get; } = new List<ICamera>();

        public void Close()
        {
            IsConnected = false;
        }
    }

    /// <summary>The sources (recorders, servers) the client is connected to; none are here.</summary>
    public sealed class SourceFactory
    {
        public static readonly SourceFactory Instance = new SourceFactory();

        private SourceFactory()
        {
        }

        public T FindSource<T>(string ipAddress, int port) where T : class
        {
            return null;
        }
    }

    public enum UserRightList
    {
        AudioEx,
    }

    /// <summary>The rights of the logged-in user on a system, as the system reports them.</summary>
    public class UserRights
    {
        private readonly HashSet<UserRightList> _rights = new HashSet<UserRightList>();

        public UserRights(params UserRightList[] rights)
        {
            _rights.UnionWith(rights);
        }

        public bool HasRight(IDVRSystem system, UserRightList right)
        {
            return _rights.Contains(right);
        }
    }

    public interface IDataCountHandler
    {
        void Add(IStreamRenderInfo info);
        void Remove(IStreamRenderInfo info);
        void Update(IStreamRenderInfo info, int count);
    }
}

namespace Zenvito.Client.Sources.Util
{
    using System.Diagnostics;

    /// <summary>Traces how long the enclosed work took.</summary>
    public sealed class ActionTimer : IDisposable
    {
        private readonly string _description;
        private readonly bool _enabled;
        private readonly Stopwatch _watch = Stopwatch.StartNew();

        public ActionTimer(string description)
            : this(description, true)
        {
        }

        public ActionTimer(string description, bool enabled)
        {
            _description = description;
            _enabled = enabled;
        }

        public void Dispose()
        {
            if (_enabled)
                Trace.WriteLine(string.Format("{0}: {1} ms", _description, _watch.ElapsedMilliseconds));
        }
    }
}
