// Stand-in for the client SDK's systems: the recorders (DVR) and transactional-data servers that
// the client connects to. Those are servers that are not here, so SystemFactory finds none.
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
    }

    public static class SystemFactory
    {
        public static T FindSystem<T>(string ipAddress, int port) where T : class
        {
            return FindSystem<T>(ipAddress, port, null);
        }

        // No recorder or server is reachable from this stand-in, so no system is ever found.
        public static T FindSystem<T>(string ipAddress, int port, string userName) where T : class
        {
            return null;
        }
    }
}
