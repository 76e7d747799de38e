// Stand-in for the client SDK's systems: the recorders (DVR) and transactional-data servers that
// the client connects to. Those are servers that are not here: SystemFactory finds only the
// systems that FindOrCreateSystem made, and a DVR system connects only to a recorder kept in
// memory that SetUpRecorder set up (by whoever plays it), with its login; that recorder's cameras
// are added to its list and render nothing.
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

    /// <summary>
    /// A DVR system: opening it connects to the recorder set up at its address and port when the
    /// login is that recorder's; otherwise its state says Unreachable or Passworded.
    /// </summary>
    public class DVRSystem : IDVRSystem, IZenvitoSystem
    {
        public DVRSystem(string ipAddress, int port, string userName, string password)
        {
            IPAddress = ipAddress;
            Port = port;
            UserName = userName;
            Password = password;
        }

        internal string IPAddress { get; }
        internal int Port { get; }
        internal string UserName { get; }
        public SystemType SystemType { get { return SystemType.DS; } }
        public bool IsConnected { get { return ConnectionStatus == ConnectionState.Connected; } }
        public string Password { get; }
        public object DataSource { get { return null; } }
        public UserRights UserRights { get; } = new UserRights();
        public ConnectionState ConnectionStatus { get; private set; }
        public RecorderCollection Recorders { get; } = new RecorderCollection();

        public void Open()
        {
            string password;
            var recorder = SystemFactory.FindRecorder(IPAddress, Port, out password);
            if (recorder == null)
            {
                ConnectionStatus = ConnectionState.Unreachable;
                return;
            }
            if (recorder.Username != UserName || password != Password)
            {
                ConnectionStatus = ConnectionState.Passworded;
                return;
            }
            recorder.IsConnected = true;
            if (!Recorders.Contains(recorder))
                Recorders.Add(recorder);
            ConnectionStatus = ConnectionState.Connected;
        }

        public void Close()
        {
            foreach (var recorder in Recorders)
                recorder.Close();
            Recorders.Clear();
            ConnectionStatus = ConnectionState.Disconnected;
        }
    }

    public static class SystemFactory
    {
        private static readonly List<DVRSystem> _systems = new List<DVRSystem>();
        private static readonly Dictionary<DVRRecorder, string> _recorders = new Dictionary<DVRRecorder, string>();

        /// <summary>
        /// Stand-in only, for whoever plays the recorder (the tests, the example): the recorder
        /// that answers at that address and port (in place of any set up there before), with the
        /// login it takes; it starts with no cameras.
        /// </summary>
        public static DVRRecorder SetUpRecorder(string ipAddress, int port, string userName, string password)
        {
            lock (_recorders)
            {
                string kept;
                var earlier = FindRecorder(ipAddress, port, out kept);
                if (earlier != null)
                    _recorders.Remove(earlier);
                var recorder = new DVRRecorder(ipAddress, port, userName);
                _recorders[recorder] = password;
                return recorder;
            }
        }

        internal static DVRRecorder FindRecorder(string ipAddress, int port, out string password)
        {
            lock (_recorders)
            {
                var recorder = _recorders.Keys.FirstOrDefault(r => r.IPAddress == ipAddress && r.Port == port);
                password = recorder == null ? null : _recorders[recorder];
                return recorder;
            }
        }

        /// <summary>The system at that address made before for that login, or a new one.</summary>
        public static T FindOrCreateSystem<T>(string ipAddress, int port, string userName, string password) where T : class
        {
            lock (_systems)
            {
                var system = _systems.FirstOrDefault(s => s.IPAddress == ipAddress && s.Port == port && s.UserName == userName && s.Password == password);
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
                return _systems.FirstOrDefault(system => system.IPAddress == ipAddress && system.Port == port
                    && (userName == null || system.UserName == userName)) as T;
            }
        }
    }
}
