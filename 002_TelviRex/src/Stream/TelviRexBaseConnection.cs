/*
 * Connects to a networked video device over SOAP/WCF and exposes its camera configuration. Each
 * constructor works out a host, port and channel number. The values come from a device registry
 * table, a stream session URI, explicit arguments, or a probe of candidate ports through FindPort
 * and FindValue. InitConnection stores those values, and InitServices then creates the
 * configuration clients on them. Constructors do not throw: a failure is traced and leaves
 * Connected false. The public configuration methods check that state before calling the camera
 * client. Credentials are held in a private property and pushed into the clients whenever either
 * side changes. The WCF helpers build endpoint addresses and SOAP 1.1/1.2 bindings for derived
 * classes.
 */
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;
using TelviRex.Services.CameraConfiguration;
using TelviRex.Services.DeviceRegistry;
using TelviRex.Services.DranetiaConfiguration;
using System.ServiceModel.Description;
using TelviRex.Services.VideoAnalytics;
using System.Collections.Generic;
using System.Threading;

namespace TelviRex.Stream
{
    /// <summary>
    /// This class is the base class for all TelviRex connection module. It provides services to 
    /// exchange SOAP messages with a given Renvetec device.
    /// </summary>
    /// 
    [System.CLSCompliant(true)]
    public class TelviRexBaseConnection
    {
        /// <summary>
        /// Key in a device-info hashtable whose value is the device description URL; its host and
        /// port become the connection's IPAddress and Port.
        /// </summary>
        private const string deviceDescriptionAttr = "SYS_UpnpDevDescUrl";
        private const string channelNumberElement = "channelNumber";
        /// <summary>
        /// Together with maxPort this gives the inclusive probe range 49152–49156, five ports, that
        /// FindPort tries after port 80.
        /// </summary>
        private const int minPort = 49152;
        private const int maxPort = 49156;

        /// <summary>
        /// Chooses the binding GetBinding builds; Unknown matches no case, so GetBinding returns
        /// null for it.
        /// </summary>
        public enum eBindingType
        {
            basicSOAP11,
            basicSOAP12,
            wsSOAP12,
            Custom,
            Unknown
        }

        protected DranetiaConfiguration DranetiaConfiguration;
        protected CameraConfiguration CameraConfiguration;
        protected VideoAnalyticsPortTypeClient VideoAnalytics;
        
        public String UDN { 
            get{ return m_UDN; } 
            private set { m_UDN = value; } 
        }
        
        public int Port 
        { 
            get { return m_Port; } 
            private set { m_Port = value; } 
        }
        
        public bool Connected 
        { 
            get { return m_Connected; }
            private set { m_Connected = value; }
        }

        public String ModelNumber
        {
            get { return m_ModelNumber; }
            private set { m_ModelNumber = value; }
        }

        public String IPAddress
        {
            get { return m_IPAddress; }
            private set { m_IPAddress = value; }
        }

        public uint ChannelNumber
        {
            get { return m_ChannelNumber; }
            private set { m_ChannelNumber = value; }
        }

        /// <summary>
        /// Once the clients exist, the getter reads the credentials from the DranetiaConfiguration
        /// client. Before that it returns the stored value. The setter stores the value and
        /// forwards it to any clients through UpdateCredentials.
        /// </summary>
        public System.Net.ICredentials Credentials
        {
            get
            {
                if (DranetiaConfiguration != null)
                    return DranetiaConfiguration.Credentials;
                //Else, we return the stored credentials
                return this.CredentialsInternal;
            }
            set
            {
                this.CredentialsInternal = value;
                this.UpdateCredentials(value);
            }
        }

        /// <summary>
        /// Holds the credentials until InitServices creates the clients, which then receive them
        /// through the Credentials setter.
        /// </summary>
        private System.Net.ICredentials CredentialsInternal
        { get; set; }

        #region Private Member Variables
        private String m_UDN;
        private int m_Port;
        private Boolean m_Connected;
        private String m_ModelNumber;
        private string m_IPAddress;
        private uint m_ChannelNumber;

        #endregion

        #region Constructors

        /// <summary>
        /// Establish a connection to a given Renvetec device with given UDN 
        /// </summary>
        /// <param name="udn"></param>
        /// <param name="sm"></param>
        public TelviRexBaseConnection(String udn, DeviceRegistry sm)
		{
            // Looks the device up by UDN in the registry's table, reads its description URL and
            // channel number, and initialises the connection from them. Any exception, including a
            // UDN with no table entry, ends in the catch below with Connected false.
            try
            {
                if (string.IsNullOrEmpty(udn))
                    throw new ArgumentException("udn");
                if (sm == null)
                    throw new ArgumentNullException("deviceApi");
                if (sm.udnTable == null)
                    throw new ArgumentNullException("deviceApi.udnTable");

                Credentials = sm.Credentials;

                System.Collections.Hashtable udnTable = sm.udnTable;
                System.Collections.Hashtable deviceInfo = udnTable[udn] as System.Collections.Hashtable;
                String deviceDescriptionUrl = deviceInfo[deviceDescriptionAttr] as String;
                // If the table has no channel number for this device, the registry is asked to
                // resolve the control URL before the channel entry is read below.
                if (!deviceInfo.Contains(channelNumberElement))
                {
                    sm.getControlURL(deviceDescriptionUrl);
                }

                //parse the IP address and port number
                Uri uri = new Uri(deviceDescriptionUrl);
                UInt32 ch_no = 0;
                string ch_no_str = deviceInfo[channelNumberElement] as String;
                // TryParse also fails on a null string, so a channel entry that is still missing
                // raises the ArgumentException and the connection stays disconnected.
                if (!UInt32.TryParse(ch_no_str, out ch_no))
                    throw new ArgumentException(string.Format("The {0} is not a valid channel number.", ch_no_str),"channel_no");

                this.InitConnection(uri.Host, uri.Port, ch_no, udn);
                this.InitServices(IPAddress, Port, ChannelNumber, String.Empty, String.Empty);
                this.Connected = true;
            }
            catch (Exception e)
            {
                this.Connected = false;
                System.Diagnostics.Trace.WriteLine(e.Message);
            }
        }

        /// <summary>
        /// Establish a connection to a given Renvetec device with given channel_no 
        /// </summary>
        /// <param name="param"></param>
        /// <param name="sm"></param>
        public TelviRexBaseConnection(TelviRex.Services.VideoOutput.StreamParameters param, DeviceRegistry sm)
		{
            try
            {
                if (param == null)
                    throw new ArgumentNullException("param");
                if (sm == null)
                    throw new ArgumentNullException("sm");
                if (param.streamSession == null)
                    throw new ArgumentNullException("param.streamSession");

                Credentials = this.CredentialsInternal;

                //try to look for host first
                String host_addr = param.streamSession.outputURI.Split('/')[0];

                System.Collections.Hashtable udnTable = sm.udnTable;
                System.Collections.Hashtable deviceInfo = udnTable[host_addr] as System.Collections.Hashtable;
                String deviceDescriptionUrl = deviceInfo[deviceDescriptionAttr] as String;
                if (!deviceInfo.Contains(channelNumberElement))
                {
                    sm.getControlURL(deviceDescriptionUrl);
                }
                                
                //parse the IP address and port number
                Uri uri = new Uri(deviceDescriptionUrl);
                UInt32 ch_no = 0;
                string ch_no_str = deviceInfo[channelNumberElement] as String;
                if (!UInt32.TryParse(ch_no_str, out ch_no))
                    throw new ArgumentException(string.Format("The {0} is not a valid channel number.", ch_no_str), "channel_no");

                this.InitConnection(uri.Host, uri.Port, ch_no, host_addr);
                this.InitServices(IPAddress, Port, ChannelNumber, String.Empty, String.Empty);
                this.Connected = true;
            }
            catch (Exception e)
            {
                this.Connected = false;
                System.Diagnostics.Trace.WriteLine(e.Message);
            }
        }
        
        /// <summary>
        /// Uses the port as given without probing; -1 is rejected and leaves the connection
        /// disconnected.
        /// </summary>
        public TelviRexBaseConnection(String hostname, UInt32 channel_no, int port, String user, String pass)
		{
            try 
            {
                if (string.IsNullOrEmpty(hostname))
                    throw new ArgumentException("The hostname is invalid.", "hostname");

                // At this point no client exists, so the setter only stores the credential;
                // InitServices applies it once the clients are created.
                if (!String.IsNullOrEmpty(user))
                    this.Credentials = new System.Net.NetworkCredential(user, pass);

                if (port == -1)
                    throw new Exception(String.Format("Could not establish connection to {0}:{1}", hostname, channel_no));

                InitConnection(hostname, port, channel_no, null);
                InitServices(IPAddress, Port, ChannelNumber, user, pass);
                Connected = true;
            }
            catch (Exception e) 
            {
                Connected = false;
                System.Diagnostics.Trace.WriteLine(e.Message);
            }
        }

        public TelviRexBaseConnection(String hostname, UInt32 channel_no, String user, String pass)
        {
            try
            {
                if (string.IsNullOrEmpty(hostname))
                    throw new ArgumentException("The hostname is invalid.", "hostname");

                if (!String.IsNullOrEmpty(user))
                    this.Credentials = new System.Net.NetworkCredential(user, pass);

                // Blocks while the candidate ports are probed; see FindPort for the timing.
                int port = FindPort(hostname);

                if (port == -1)
                    throw new Exception(String.Format("Could not determine port for host: {0} at channel: {1}", hostname, channel_no));

                InitConnection(hostname, port, channel_no, null);
                InitServices(IPAddress, Port, ChannelNumber, user, pass);
                Connected = true;
            }
            catch (Exception e)
            {
                Connected = false;
                System.Diagnostics.Trace.WriteLine(e.Message);
            }
        }

        /// <summary>
        /// Only stores the values; the service clients are created separately by InitServices,
        /// which the constructors call next.
        /// </summary>
        protected void InitConnection(String hostname, int port, uint channel_no, String udn)
        {
            this.IPAddress = hostname;
            this.Port = port;
            this.ChannelNumber = channel_no;
            this.UDN = udn;
        }

        protected virtual void InitServices(String hostname, int port, uint channel_no, String pUserName, String pPassword)
        {
            // The Dranetia service always uses channel 1, while the camera service uses the
            // requested channel.
            DranetiaConfiguration = new DranetiaConfiguration(hostname, port, 1);
            CameraConfiguration = new CameraConfiguration(hostname, port, channel_no);

            // Assigning through the setter pushes the stored credentials into the two clients that
            // were just created.
            this.Credentials = this.CredentialsInternal;
        }

        /// <summary>
        /// Reached from the Credentials setter, so before InitServices runs it does nothing beyond
        /// what the setter stored.
        /// </summary>
        public virtual void UpdateCredentials(System.Net.ICredentials credentials)
        {

            // Only the Dranetia client is checked, since InitServices creates both clients
            // together.
            if (DranetiaConfiguration != null)
            {
                DranetiaConfiguration.Credentials = credentials;
                CameraConfiguration.Credentials = credentials;
            }
        }
        /// <summary>
        /// This function to find port askes the Dranetia Configuration service for its modelnumber.
        /// If it gets any model number in the range, it returns the port number.
        /// This is quite hacky and has to change once we have a universal way of finding ports in Renvetec.
        /// </summary>
        /// <param name="hostname"></param>
        /// <returns></returns>
        protected virtual int FindPort(String hostname)
        {
            // Cleared first and then written by each probe that gets a non-empty model number
            // back.
            ModelNumber = String.Empty;

            List<int> ports = new List<int>();
            
            //first 80
            ports.AddRange(new int[] { 80 });

            for (int comPort = minPort; comPort <= maxPort; comPort++)
                ports.Add(comPort);

            //Parallel search over the candidate ports.
            int result = -1;
            // Each probe builds a throwaway client for channel 1 on port p with a 10-second
            // timeout. A non-empty model number counts as success; any exception counts as
            // failure.
            Boolean found = FindValue(out result, ports, (int p) => 
            {
                try
                {
                    DranetiaConfiguration testPort = new DranetiaConfiguration(hostname, p, 1);

                    testPort.Credentials = this.Credentials;
                    testPort.Timeout = 10000; //10 seconds for timeout
                    
                    System.Diagnostics.Debug.WriteLine("Finding port for DranetiaConfiguration service");
                    Boolean foundQ = false;
                    string qry = testPort.GetModelNumber();
                    if (!string.IsNullOrEmpty(qry))
                    {
                        ModelNumber = qry;
                        foundQ = true;
                    }
                    
                    return foundQ;
                }
                catch (Exception)
                {
                }

                return false;
            });

            if (found)
                return result;

      return -1;
    }

        #endregion

        #region Extensions

        /// <summary>
        /// Runs test on each value in a thread-pool work item and returns the first value for which
        /// it reported success. The caller holds searchLock while it queues, so workers that finish
        /// early block on the lock until Monitor.Wait releases it. A success records the value if
        /// none is recorded yet, then pulses. A failure decrements count and pulses when count
        /// reaches zero.
        /// </summary>
        protected Boolean FindValue<T>(out T value, IEnumerable<T> values, TestFunc<T> test)
        {
            object searchLock = new object();
            Boolean found = false;
            T outValue = default(T);
            lock (searchLock)
            {
                int count = 0;

                // Items are queued one second apart, so with FindPort's six ports about six
                // seconds pass before the caller starts waiting.
                foreach (T temp in values)
                {
                    count++;

                    ThreadPool.QueueUserWorkItem((data) =>
                    {
                        if (test(temp))
                        {
                            lock (searchLock)
                            {
                                if (!found)
                                {
                                    found = true;
                                    outValue = temp;
                                }

                                Monitor.Pulse(searchLock);
                            }
                        }
                        else
                        {
                            lock (searchLock)
                            {
                                count--;
                                if (count == 0)
                                    Monitor.Pulse(searchLock);
                            }
                        }
                    }, null);

                    //Arbitrary
                    Thread.Sleep(1000);
                }

                // Wait releases searchLock so the workers can enter, and it returns on the first
                // pulse, whether that comes from a success or from the last failure.
                Monitor.Wait(searchLock);

                value = outValue;
                return found;
            }
        }

        #endregion

        #region Custom Functions
        /// <summary>
        /// Predicate used by FindValue; true marks a value as found.
        /// </summary>
        public delegate Boolean TestFunc<T>(T value);

        /// <summary>
        /// Changes video quality for an Renvetec encoder.
        /// The name is stored as the video quality of the camera configuration, together with the
        /// local quality flag and, when given, the video pair. Returns null if the change fails.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public CameraConfig ChangeVideoPair(String name, Boolean localQ, VideoPair pair)
        {

            // Any failure, including a disconnected device or a rejected SetConfiguration, is
            // traced and turned into a null return.
            CameraConfig cfg = null;
            try
            {
                if (String.IsNullOrEmpty(name)) { throw new ArgumentNullException("name"); }

                ThrowExceptionIfNecessary();
                //Get the config
                cfg = CameraConfiguration.GetConfiguration();
                // The video quality object is replaced rather than edited, so only the given name
                // is kept in it.
                cfg.videoQuality = new CameraConfigVideoQuality();
                cfg.videoQuality.Value = name;
                cfg.localQuality = localQ ? 1 : 0;

                // A null pair leaves the video pair that the device already returned unchanged.
                if (pair != null)
                {
                    cfg.videopair = pair;
                }

                CameraConfiguration.SetConfiguration(cfg);
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(e.Message);
                cfg = null;
            }

            return cfg;
        }

        /// <summary>
        /// Returns null when the device is disconnected or the call fails; the cause goes only to
        /// the trace.
        /// </summary>
        public CameraConfig GetCameraConfiguration()
        {
            CameraConfig cfg = null;

            try
            {
                ThrowExceptionIfNecessary();
                cfg = CameraConfiguration.GetConfiguration();
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(e.Message);
                cfg = null;
            }

            return cfg;
        }

        /// <summary>
        /// Unlike the other configuration methods, this one lets exceptions reach the caller.
        /// </summary>
        public void SetCameraConfiguration(CameraConfig cfg)
        {
            ThrowExceptionIfNecessary();
            CameraConfiguration.SetConfiguration(cfg);
        }

        private void ThrowExceptionIfNecessary()
        {
            // Connected is set only after InitServices succeeds, so the second check matters only
            // if a derived class changes that order.
            if (!Connected) { throw new Exception("Device connection is not in connected state."); }
            if (CameraConfiguration == null) { throw new Exception("CameraConfiguration service is not initialized."); }
        }
        #endregion

        #region WCF Helpers

        /// <summary>
        /// Configure the proxy by setting the username and password
        /// </summary>
        /// <typeparam name="T">contract of WCF service</typeparam>
        /// <param name="pProxy">the proxy</param>
        /// <param name="pUsername">authentication username</param>
        /// <param name="pPassword">authentication password</param>
		protected void ConfigureProxy<T>(ClientBase<T> pProxy, String pUsername, String pPassword) where T : class
        {
            // Expect100Continue is a process-wide ServicePointManager setting, so this affects
            // every later HTTP request in the application.
            pProxy.ClientCredentials.UserName.UserName = pUsername;
            pProxy.ClientCredentials.UserName.Password = pPassword;
            System.Net.ServicePointManager.Expect100Continue = false;
		}

		/// <summary>
		/// Combine the input parameters to create an endpoint for a service.
		/// </summary>
		/// <param name="pServiceUri">service URI</param>
		/// <param name="pIPAddress">IP address</param>
		/// <param name="pPort">Port</param>
		/// <returns>a new endpoint</returns>
		protected EndpointAddress GetEndPointAddress(String pServiceUri, String pIPAddress, int pPort)
        {
            String endpointuri = GetEndPointUri(pServiceUri, pIPAddress, pPort);
            EndpointAddress endpoint = new EndpointAddress(endpointuri);
            return endpoint;
        }

        protected virtual String GetEndPointUri(String pServiceUri, String pIPAddress, int pPort)
        {
            String endpointuri = null;
            String serviceUri = pServiceUri;

            if (!String.IsNullOrEmpty(serviceUri)
                && !String.IsNullOrEmpty(pIPAddress)
                && pPort > 0)
            {
                String protocol = (pPort == 443 ? "https:" : "http:");
                String s = serviceUri.ToLower().StartsWith("http") ?
                           serviceUri : String.Format("http://{0}:{1}{2}", pIPAddress, pPort, serviceUri);
                endpointuri = s.Replace("http:", protocol);
            }
            return endpointuri;
        }

        /// <summary>
        /// Gets the Binding from a service
        /// </summary>
        /// <param name="pBindingType"></param>
        /// <param name="pUseSSL"></param>
        /// <param name="pUseWSAddressing"></param>
        /// <param name="pUserName"></param>
        /// <param name="pPassword"></param>
        /// <returns></returns>
        protected Binding GetBinding(eBindingType pBindingType, Boolean pUseSSL, Boolean pUseWSAddressing, String pUserName, String pPassword)
        {
            Binding binding = null;

            // HTTP authentication is turned on only when both the user name and the password are
            // non-empty.
            Boolean useAuth = !String.IsNullOrEmpty(pUserName) && !String.IsNullOrEmpty(pPassword);

            switch (pBindingType)
            {
                case eBindingType.basicSOAP11:
                case eBindingType.basicSOAP12:
                    binding = CreateBasicHttpSOAPBinding(pBindingType, useAuth, pUseSSL, pUseWSAddressing);
                    break;
                case eBindingType.wsSOAP12:
                    // This case ignores the SSL, addressing and credential arguments. It always
                    // uses message security with user-name credentials and no security context
                    // session.
                    binding = new WSHttpBinding();
                    ((WSHttpBinding)binding).Security.Mode = SecurityMode.Message;
                    ((WSHttpBinding)binding).Security.Message.ClientCredentialType = MessageCredentialType.UserName;
                    ((WSHttpBinding)binding).Security.Message.AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default;
                    ((WSHttpBinding)binding).Security.Message.NegotiateServiceCredential = true;
                    ((WSHttpBinding)binding).Security.Message.EstablishSecurityContext = false;
                    break;
                case eBindingType.Custom:
                    binding = CreateCustomBinding();
                    break;
            }

            return binding;
        }


        protected static Binding CreateBasicHttpSOAPBinding(eBindingType pBindingType,
                                                            Boolean pEnabledHttpAuth,
                                                            Boolean pEnableSSL,
                                                            Boolean pEnableWSAddressing)
        {
            MessageVersion msgVersion;
            TextMessageEncodingBindingElement txtMsgElement;
            Binding binding = new CustomBinding();
            HttpTransportBindingElement b = pEnableSSL ? new HttpsTransportBindingElement() : new HttpTransportBindingElement();

            if (pBindingType == eBindingType.basicSOAP11)
            {
                msgVersion = pEnableWSAddressing ? MessageVersion.Soap11 : MessageVersion.Soap11WSAddressingAugust2004;
                txtMsgElement = new TextMessageEncodingBindingElement(msgVersion, System.Text.Encoding.UTF8);
                // The version set here replaces the constructor argument, so the encoder uses SOAP
                // 1.1 without WS-Addressing whatever pEnableWSAddressing is; the SOAP 1.2 branch
                // below does the same.
                txtMsgElement.MessageVersion = MessageVersion.CreateVersion(EnvelopeVersion.Soap11, AddressingVersion.None);
            }
            else
            {
                msgVersion = pEnableWSAddressing ? MessageVersion.Soap12 : MessageVersion.Soap12WSAddressingAugust2004;
                txtMsgElement = new TextMessageEncodingBindingElement(msgVersion, System.Text.Encoding.UTF8);
                txtMsgElement.MessageVersion = MessageVersion.CreateVersion(EnvelopeVersion.Soap12, AddressingVersion.None);
            }

            ((CustomBinding)binding).Elements.Add(txtMsgElement);
            ((CustomBinding)binding).Elements.Add(b);

            // WCF expects security first, then encoding, then transport last. That is why the
            // security element is inserted at index 0 ahead of the encoder and transport added
            // above.
            if (pEnableSSL)
            {
                TransportSecurityBindingElement sec = SecurityBindingElement.CreateUserNameOverTransportBindingElement();
                sec.DefaultAlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default;
                ((CustomBinding)binding).Elements.Insert(0, sec);
            }
            else
            {
                // Basic HTTP authentication applies only without SSL; with SSL the user name
                // travels through the transport security element.
                if (pEnabledHttpAuth)
                {
                    b.AuthenticationScheme = System.Net.AuthenticationSchemes.Basic;
                }
            }

            return binding;
        }

        /// <summary>
        /// Create a custom binding
        /// </summary>
        /// <returns>the binding created.</returns>
        public static Binding CreateCustomBinding()
        {
            // Gives the same element stack as CreateBasicHttpSOAPBinding for basicSOAP12 without
            // SSL or authentication: a SOAP 1.2 text encoder with no addressing, over plain HTTP.
            CustomBinding binding = new CustomBinding();

            HttpTransportBindingElement b = new HttpTransportBindingElement();
            TextMessageEncodingBindingElement t = new TextMessageEncodingBindingElement(MessageVersion.Soap12, System.Text.Encoding.UTF8);
            t.MessageVersion = MessageVersion.CreateVersion(EnvelopeVersion.Soap12, AddressingVersion.None);

            binding.Elements.Add(t);
            binding.Elements.Add(b);

            return binding;
        }
      #endregion

    }
}
