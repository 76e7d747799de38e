// Stand-in for the client SDK's streams: cameras, audio and data channels of recorders and servers
// that are not here. The collections and parameters do their real work; rendering a stream has no
// renderer behind it, so it records what it was given (StreamRenderInfo) and draws nothing.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace Zenvito.Client.Sources
{
    public enum StreamType
    {
        Unknown,
        Video,
        Audio,
        CameraAudio,
        Data,
    }

    public interface IStream
    {
        string Name { get; }
        object Source { get; }
        StreamType Type { get; }
        IStreamRenderInfo Render(object destination);
    }

    public interface IAudioChannel : IStream
    {
    }

    public interface ICamera : IStream
    {
        int Number { get; }
        double AspectRatio { get; }
        IAudioChannel AssociatedAudioChannel { get; }
        IPTZControl PTZControl { get; }
    }

    /// <summary>A camera of a stand-in recorder; it renders nothing.</summary>
    public class RecorderCamera : ICamera
    {
        public RecorderCamera(int number, string name, IPTZControl ptzControl = null)
        {
            Number = number;
            Name = name;
            PTZControl = ptzControl;
        }

        public int Number { get; }
        public string Name { get; }
        public object Source { get; set; }
        public StreamType Type { get { return StreamType.Video; } }
        public double AspectRatio { get { return 4.0 / 3.0; } }
        public IAudioChannel AssociatedAudioChannel { get { return null; } }
        public IPTZControl PTZControl { get; }

        public IStreamRenderInfo Render(object destination)
        {
            return new StreamRenderInfo(this, destination);
        }
    }

    /// <summary>Pan, tilt and zoom of a camera; each call answers 0 when the command is taken.</summary>
    public interface IPTZControl
    {
        int MoveStop();
        int MoveUp(int speed);
        int MoveDown(int speed);
        int MoveLeft(int speed);
        int MoveRight(int speed);
        int MoveUpLeft(int panSpeed, int tiltSpeed);
        int MoveUpRight(int panSpeed, int tiltSpeed);
        int MoveDownLeft(int panSpeed, int tiltSpeed);
        int MoveDownRight(int panSpeed, int tiltSpeed);
        int ZoomIn();
        int ZoomOut();
        int ZoomInStop();
        int ZoomOutStop();
    }

    /// <summary>
    /// A PTZ head with no device behind it: it keeps the motion it was last told, pan and tilt as
    /// signed speeds (right and up positive) and zoom as 1 in, -1 out, 0 still.
    /// </summary>
    public class PTZControl : IPTZControl
    {
        public int Pan { get; private set; }
        public int Tilt { get; private set; }
        public int Zoom { get; private set; }

        private int Move(int pan, int tilt)
        {
            Pan = pan;
            Tilt = tilt;
            return 0;
        }

        private int SetZoom(int zoom)
        {
            Zoom = zoom;
            return 0;
        }

        public int MoveStop() { return Move(0, 0); }
        public int MoveUp(int speed) { return Move(0, speed); }
        public int MoveDown(int speed) { return Move(0, -speed); }
        public int MoveLeft(int speed) { return Move(-speed, 0); }
        public int MoveRight(int speed) { return Move(speed, 0); }
        public int MoveUpLeft(int panSpeed, int tiltSpeed) { return Move(-panSpeed, tiltSpeed); }
        public int MoveUpRight(int panSpeed, int tiltSpeed) { return Move(panSpeed, tiltSpeed); }
        public int MoveDownLeft(int panSpeed, int tiltSpeed) { return Move(-panSpeed, -tiltSpeed); }
        public int MoveDownRight(int panSpeed, int tiltSpeed) { return Move(panSpeed, -tiltSpeed); }
        public int ZoomIn() { return SetZoom(1); }
        public int ZoomOut() { return SetZoom(-1); }
        public int ZoomInStop() { return Zoom == 1 ? SetZoom(0) : -1; }
        public int ZoomOutStop() { return Zoom == -1 ? SetZoom(0) : -1; }
    }

    public interface ISeekableCamera : ICamera
    {
        Size SmartSearchResolution { get; }
    }

    public interface IDataFilter
    {
    }

    public enum DataFilterUsageTypes
    {
        DataCount,
    }

    public class DataFilterCollection : List<IDataFilter>
    {
        private readonly Dictionary<IDataFilter, DataFilterUsageTypes> _usages = new Dictionary<IDataFilter, DataFilterUsageTypes>();

        public void Add(IDataFilter filter, DataFilterUsageTypes usage)
        {
            Add(filter);
            _usages[filter] = usage;
        }

        public DataFilterCollection FindAllByUsageType(DataFilterUsageTypes usage)
        {
            var result = new DataFilterCollection();
            foreach (var filter in this)
            {
                DataFilterUsageTypes filterUsage;
                if (_usages.TryGetValue(filter, out filterUsage) && filterUsage == usage)
                    result.Add(filter, usage);
            }
            return result;
        }
    }

    public class DataChannelType
    {
        public DataChannelType(string name)
        {
            Name = name;
            Filters = new DataFilterCollection();
        }

        public string Name { get; }
        public DataFilterCollection Filters { get; }
    }

    public interface IDataChannel : IStream
    {
        DataChannelType ChannelType { get; }
    }

    public delegate void RenderProgressEventHandler(object sender, RenderProgressEventArgs e);

    public delegate void RenderCompleteEventHandler(object sender, EventArgs e);

    public class RenderProgressEventArgs : EventArgs
    {
        public RenderProgressEventArgs(int progressPercentage)
        {
            ProgressPercentage = progressPercentage;
        }

        public int ProgressPercentage { get; }
    }

    /// <summary>The streams over the limit a remote source allows.</summary>
    public class RemoteStreamArgs : EventArgs
    {
        public RemoteStreamArgs(bool limitReached, int maxRemoteStreams)
        {
        }
    }

    /// <summary>A stream that failed to render to a destination.</summary>
    public class RenderException : Exception
    {
        public RenderException(IStream stream, object renderDestination, Exception inner)
            : base("Rendering " + (stream == null ? "a stream" : stream.Name) + " failed.", inner)
        {
            Stream = stream;
            RenderDestination = renderDestination;
        }

        public IStream Stream { get; }
        public object RenderDestination { get; }
    }

    public class RenderRangeException : Exception
    {
        public RenderRangeException(IList<RenderException> failures)
            : base("Some streams failed to render.")
        {
            Failures = failures;
        }

        public IList<RenderException> Failures { get; }
    }

    /// <summary>
    /// A list of streams, with its cameras, audio and data channels; rendering renders each stream
    /// to the destination at the same position.
    /// </summary>
    public class StreamCollection : List<IStream>
    {
        public StreamCollection()
        {
        }

        public StreamCollection(params IStream[] streams)
        {
            AddRange(streams.Where(s => s != null));
        }

        public StreamCollection(IEnumerable<IStream> streams)
            : base(streams)
        {
        }

        public event RenderProgressEventHandler RenderProgress;
        public event RenderCompleteEventHandler RenderComplete;

        public List<ICamera> Cameras { get { return this.OfType<ICamera>().ToList(); } }

        public ICamera FindByNumber(int number)
        {
            return Cameras.FirstOrDefault(camera => camera.Number == number);
        }
        public List<IAudioChannel> AudioChannels { get { return this.OfType<IAudioChannel>().ToList(); } }
        public List<IDataChannel> DataChannels { get { return this.OfType<IDataChannel>().ToList(); } }

        /// <summary>Renders stream i to destination i (an object, or a RenderParameter that names it).</summary>
        public void RenderRange<T>(IList<T> destinations)
        {
            var failures = new List<RenderException>();
            for (int i = 0; i < Count && i < destinations.Count; i++)
            {
                try
                {
                    this[i].Render(destinations[i]);
                }
                catch (Exception ex)
                {
                    var parameter = destinations[i] as RenderParameter;
                    failures.Add(new RenderException(this[i], parameter != null ? parameter.Destination : (object)destinations[i], ex));
                }
                var progress = RenderProgress;
                if (progress != null)
                    progress(this, new RenderProgressEventArgs((i + 1) * 100 / Count));
            }
            var complete = RenderComplete;
            if (complete != null)
                complete(this, EventArgs.Empty);
            if (failures.Count > 0)
                throw new RenderRangeException(failures);
        }
    }

    /// <summary>
    /// The parameters of one render: its destination and named values.
    /// </summary>
    public class RenderParameter
    {
        private readonly List<KeyValuePair<string, object>> _parameters = new List<KeyValuePair<string, object>>();

        public RenderParameter(object destination, params KeyValuePair<string, object>[] parameters)
        {
            Destination = destination;
            _parameters.AddRange(parameters);
        }

        public object Destination { get; }

        public IEnumerable<KeyValuePair<string, object>> Parameters { get { return _parameters; } }

        /// <summary>Adds the value, replacing an earlier one of the same key.</summary>
        public void AddParameter(string key, object value)
        {
            _parameters.RemoveAll(p => p.Key == key);
            _parameters.Add(new KeyValuePair<string, object>(key, value));
        }

        /// <summary>The value of the key when it is there and of type T.</summary>
        public static bool TryGetValue<T>(string key, out T value, IEnumerable<KeyValuePair<string, object>> parameters)
        {
            if (parameters != null)
                foreach (var parameter in parameters)
                    if (parameter.Key == key && parameter.Value is T)
                    {
                        value = (T)parameter.Value;
                        return true;
                    }
            value = default(T);
            return false;
        }
    }
}

namespace Zenvito.Client.Sources.Persistence
{
    /// <summary>
    /// A stream saved with a layout whose source is not connected: it keeps the place of the
    /// stream and renders nothing.
    /// </summary>
    public class StreamPlaceHolder : IStream
    {
        public StreamPlaceHolder(string name)
        {
            Name = name;
        }

        public string Name { get; }

        /// <summary>The stream once its source is connected; null until then.</summary>
        public IStream Stream { get; set; }
        public object Source { get { return null; } }
        public StreamType Type { get { return StreamType.Unknown; } }

        public IStreamRenderInfo Render(object destination)
        {
            return new StreamRenderInfo(this, destination);
        }

        public override string ToString()
        {
            return Name;
        }
    }
}
