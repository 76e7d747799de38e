namespace Dranetia.Keep.VideoIntegration.Common
{
    /// <summary>
    /// The login of one video server (a Digital Sentry recorder or a VideoXpert system), as the host
    /// keeps it between sessions.
    /// </summary>
    public class Server
    {
        public string ServerName { get; set; }
        public string IPAddress { get; set; }
        public int Port { get; set; }
        public string Username { get; set; }
        public string Password { get; set; }
        public bool IsDigitalSentry { get; set; }

        /// <summary>"user|address", the key a camera's metadata names its server by.</summary>
        public string UniqueKey
        {
            get { return Username + "|" + IPAddress; }
        }
    }
}
