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
        double AspectRatio { get; }
        IAudioChannel AssociatedAudioChannel { get; }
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
            LimitReached = limitReached;
            MaxRemoteStreams = maxRemoteStreams;
        }

        public bool LimitReached { get; }
        public int MaxRemoteStreams { get; }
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
