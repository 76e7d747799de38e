// Stand-in for the client SDK's systems: the recorders (DVR) and transactional-data servers that
// the client connects to. Those are servers that are not here: SystemFactory finds only the
// systems that FindOrCreateSystem made, and such a DVR system is one recorder kept in memory,
// whose cameras are added to its list and render nothing.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Zenvito.Client.Sources
{
    public enum SystemType
    {
        Unknown,
        DS,
    }

    public enum ConnectionState
    {
        Disconnected,
        Connecting,
        Authenticating,
        Connected,
        Passworded,
        Unreachable,
    }

    public enum ExportVideoFormat
    {
        MP4,
    }

    public interface IZenvitoSystem
    {
        SystemType SystemType { get; }
        bool IsConnected { get; }
    }

    public interface ITransactionalDataSource
    {
        /// <summary>The server's offset from UTC at the given time.</summary>
        System.TimeSpan GetHostBiasForTime(System.DateTime utcTime);
    }

    public interface IDVRSystem
    {
        bool IsConnected { get; }
        string Password { get; }
        object DataSource { get; }
        UserRights UserRights { get; }
        ConnectionState ConnectionStatus { get; }
        RecorderCollection Recorders { get; }
        void Open();
        void Close();
    }

    public class RecorderCollection : List<IRecorder>
    {
        public IRecorder FindByIPAddress(string ipAddress)
        {
            return this.FirstOrDefault(recorder => recorder.IPAddress == ipAddress);
        }
    }

    /// <summary>A DVR system of one in-memory recorder; opening it connects to that recorder.</summary>
    public class DVRSystem : IDVRSystem, IZenvitoSystem
    {
        private readonly DVRRecorder _recorder;

        public DVRSystem(string ipAddress, int port, string userName, string password)
        {
            _recorder = new DVRRecorder(ipAddress, port, userName);
            Password = password;
        }

        public SystemType SystemType { get { return SystemType.DS; } }
        public bool IsConnected { get { return ConnectionStatus == ConnectionState.Connected; } }
        public string Password { get; }
        public object DataSource { get { return null; } }
        public UserRights UserRights { get; } = new UserRights();
        public ConnectionState ConnectionStatus { get; private set; }
        public RecorderCollection Recorders { get; } = new RecorderCollection();
        internal DVRRecorder Recorder { get { return _recorder; } }

        public void Open()
        {
            _recorder.IsConnected = true;
            if (!Recorders.Contains(_recorder))
                Recorders.Add(_recorder);
            ConnectionStatus = ConnectionState.Connected;
        }

        public void Close()
        {
            _recorder.IsConnected = false;
            Recorders.Clear();
            ConnectionStatus = ConnectionState.Disconnected;
        }
    }

    public static class SystemFactory
    {
        private static readonly List<DVRSystem> _systems = new List<DVRSystem>();

        /// <summary>The system at that address made before for that user, or a new one.</summary>
        public static T FindOrCreateSystem<T>(string ipAddress, int port, string userName, string password) where T : class
        {
            lock (_systems)
            {
                var system = FindSystem<DVRSystem>(ipAddress, port, userName);
                if (system == null)
                {
                    system = new DVRSystem(ipAddress, port, userName, password);
                    _systems.Add(system);
                }
                return system as T;
            }
        }

        public static T FindSystem<T>(string ipAddress, int port) where T : class
        {
            return FindSystem<T>(ipAddress, port, null);
        }

        // No recorder or server is reachable from this stand-in, so only systems it made are found.
        public static T FindSystem<T>(string ipAddress, int port, string userName) where T : class
        {
            lock (_systems)
            {
                return _systems.FirstOrDefault(system => system.Recorder.IPAddress == ipAddress && system.Recorder.Port == port
                    && (userName == null || system.Recorder.Username == userName)) as T;
            }
        }
    }
}
