// Stand-in for the VideoXpert SDK (CPPCli, a native VMS client library that is not available
// here). It holds the members that 006's VideoXpertControl calls. There is no VMS server: a
// VXSystem keeps its data sources in memory, and its licence check always refuses, so Login
// answers NotLicensed whatever key and credentials it is given. MediaControl renders nothing.
using System;
using System.Collections.Generic;

namespace CPPCli
{
    public static class Results
    {
        public enum Value
        {
            Success,
            SuccessLicenseInGrace,
            LicenseNotInstalled,
            NotLicensed,
            LicenseFeatureMissing,
            LicenseExpired,
            LicenseQuantityExceeded,
            LicenseInvalidated,
            LicenseFeatureWrongMasterSystem,
            ConnectingFailure,
            NoSystem
        }
    }

    public static class LogLevel
    {
        public enum Value { Trace, Debug, Info, Warn, Error, Fatal, Off }
    }

    public static class VxGlobal
    {
        private static LogLevel.Value _logLevel = LogLevel.Value.Info;

        public static void SetLogLevel(LogLevel.Value level)
        {
            _logLevel = level;
        }
    }

    public class User
    {
        public string Name { get; set; }
    }

    public class InternalEvent
    {
        public enum EventType { Unknown, GraceLicenseCountExpired }

        public EventType Type { get; set; }
    }

    public delegate void InternalEventDelegate(InternalEvent internalEvent);

    public class VXSystem : IDisposable
    {
        private readonly List<DataSource> _dataSources = new List<DataSource>();

        public VXSystem(string ipAddress, int port, bool useSsl, string licenseKey)
        {
        }

        public User Currentuser { get; private set; }
        public DateTime GraceLicenseExpirationTime { get; private set; }

        public event InternalEventDelegate InternalEvent;

        /// <summary>The stand-in has no licence server to ask, so every login is refused as unlicensed.</summary>
        public Results.Value Login(string userName, string password)
        {
            return Results.Value.NotLicensed;
        }

        public List<DataSource> GetDataSources()
        {
            return new List<DataSource>(_dataSources);
        }

        public Export CreateExport(NewExport newExport)
        {
            return null;
        }

        public void Dispose()
        {
            InternalEvent = null;
        }
    }

    public class DataInterface
    {
        public enum StreamProtocols { Unknown, Http, RtspSdp }

        public StreamProtocols Protocol { get; set; }
        public string DataEncodingId { get; set; } = string.Empty;
        public int XResolution { get; set; }
        public int YResolution { get; set; }
        public bool SupportsMulticast { get; set; }
    }

    public class DataSource : IDisposable
    {
        public enum States { Unknown, Running }
        public enum Types { Unknown, Live }

        public string Id { get; set; }
        public string Name { get; set; }
        public bool IsPTZ { get; set; }
        public States State { get; set; }
        public Types Type { get; set; }
        public string SnapshotUri { get; set; }
        public List<DataInterface> DataInterfaces { get; set; } = new List<DataInterface>();
        public List<Clip> Clips { get; set; } = new List<Clip>();
        public PtzController PTZController { get; set; }

        public void Dispose()
        {
        }
    }

    public class PtzController
    {
        public enum ZoomDirections { Unknown, ZoomIn, ZoomOut, None }

        public bool ContinuousMove(int panSpeed, int tiltSpeed, ZoomDirections zoom)
        {
            return true;
        }

        public bool Stop()
        {
            return true;
        }
    }

    public class SnapshotFilter
    {
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        public int Offset { get; set; }
    }

    public class Clip
    {
        public string DataUri { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }

        public string GetSnapshotEndpoint(SnapshotFilter filter)
        {
            return DataUri + "/snapshots?start=" + filter.StartTime.ToString("s") + "&end=" + filter.EndTime.ToString("s") + "&offset=" + filter.Offset;
        }
    }

    public class NewExportClip
    {
        public string DataSourceId { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
    }

    public class NewExport
    {
        public List<NewExportClip> Clips { get; } = new List<NewExportClip>();
        public Export.Formats Format { get; set; }
        public string Name { get; set; }
    }

    public class Export
    {
        public enum Formats { Unknown, NativeSDK }
        public enum States { Unknown, Pending, Exporting, Successful }

        public States Status { get; set; }
        public int Percentage { get; set; }
        public string DataUri { get; set; }

        public void Refresh()
        {
        }
    }

    public class MediaEvent
    {
        public DateTime Timestamp { get; set; }
    }

    public class StreamingEvent
    {
        public enum EventTypes { Unknown, Stopped }

        public EventTypes EventType { get; set; }
    }

    public delegate void StreamEventDelegate(StreamingEvent streamEvent);
    public delegate void TimestampEventDelegate(MediaEvent timeEvent);

    public class MediaControl : IDisposable
    {
        public enum Modes { Stopped, Live, Recorded }

        public MediaControl(DataSource dataSource, DataInterface dataInterface, object audioSource, object audioInterface)
        {
            SetDataSource(dataSource, dataInterface, audioSource, audioInterface);
        }

        public event StreamEventDelegate StreamEvent;
        public event TimestampEventDelegate TimestampEvent;

        public DataSource CurrentDataSource { get; private set; }
        public Modes Mode { get; private set; }
        public bool IsPipelineActive { get; private set; }

        public void SetDataSource(DataSource dataSource, DataInterface dataInterface, object audioSource, object audioInterface)
        {
            CurrentDataSource = dataSource;
        }

        /// <summary>Nothing is rendered, so the window handle is not kept.</summary>
        public void SetVideoWindow(IntPtr handle)
        {
        }

        public bool Play(float speed)
        {
            if (Mode == Modes.Stopped)
                Mode = Modes.Live;
            IsPipelineActive = true;
            return true;
        }

        public bool Seek(DateTime time, float speed)
        {
            Mode = Modes.Recorded;
            IsPipelineActive = true;
            TimestampEvent?.Invoke(new MediaEvent { Timestamp = time });
            return true;
        }

        public void GoToLive()
        {
            Mode = Modes.Live;
        }

        public void Pause()
        {
        }

        public void Stop()
        {
            IsPipelineActive = false;
            Mode = Modes.Stopped;
            StreamEvent?.Invoke(new StreamingEvent { EventType = StreamingEvent.EventTypes.Stopped });
        }

        public void Dispose()
        {
            StreamEvent = null;
            TimestampEvent = null;
        }
    }
}
