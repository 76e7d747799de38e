/*
 * Wraps a device connection with lens, positioning and script services for pan, tilt, zoom, iris,
 * focus, presets and patterns. InitServices builds the three service clients on the base class's
 * host, port and channel, passes the current credentials into them and sends the device's script
 * names to a database helper. Most public commands first run a shared guard that requires the
 * connection to be up and all three services to exist, then forward one call to a service. Pan and
 * tilt speeds given as fractions are scaled by velocity limits cached under a lock for fifteen
 * minutes. Optional logging to the Windows event log and console is switched on by an environment
 * variable.
 */
namespace TelviRex.Stream
{
    using TelviRex.Services.DeviceRegistry;
    using TelviRex.Services.FileSystemQuery;
    using TelviRex.Services.LensControl;
    using TelviRex.Services.PositioningControl;
    using TelviRex.Services.RTSPEndpoint;
    using TelviRex.Services.ScriptControl;
    using TelviRex.Services.VideoOutput;

    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.ServiceModel;
    using System.ServiceModel.Channels;


    /// <summary>
    /// Subclass of <see cref="TelviRexBaseConnection"/> and provides PTZ operations.
    /// </summary>
    public class TelviRexPTZConnection : TelviRexBaseConnection
    {
        #region Fields:  PTZ Services

        /// <summary>
        /// Guards SavedVelocityLimits and LastVelocityLimitCheck so concurrent callers see a
        /// matching pair and only one device query per expiry runs at a time.
        /// </summary>
        protected readonly object VelocityLimitLock = new object();
        /// <summary>
        /// These three clients are assigned together in InitServices and stay null until then,
        /// which ThrowExceptionIfNecessary reports.
        /// </summary>
        protected LensControl LensControl;
        protected PositioningControl PositioningControl;
        protected ScriptControl ScriptControl;

        #endregion

        #region Public Methods: Service Handling

        /// <summary>
        /// Log name and source name: the source is registered under this log the first time logging
        /// starts.
        /// </summary>
        public static string eventLogPEPTZConn = "TelviRexPTZConnection Event Log";
        public static string eventLogSource = "class_TelviRexPTZConnection_Source";

        /// <summary>
        /// Setup event logging - if enabled by environment variable
        /// </summary>
        private static void InitializeLogging()
        {
            if (false == LoggingEnabled)
                return;

            // Creating an event source needs administrative rights on Windows, so it is only
            // attempted when the source is not yet registered.
            if (!EventLog.SourceExists(eventLogSource))
            {
                EventLog.CreateEventSource(
                    eventLogSource, eventLogPEPTZConn
                    );
            }

            LogMessage("++ starting TelviRexPTZConnection ++");
        }

        /// <summary>
        /// Null means the environment variable has not been read yet, so it is read once per
        /// process and later changes to it are ignored.
        /// </summary>
        private static bool? _loggingEnabled = null;
        public static bool LoggingEnabled
        {
            get
            {
                // Any non-empty value enables logging; for example "0" still turns it on, since
                // only emptiness is tested.
                if (null == _loggingEnabled)
                {
                    // not found, check enviroment variable
                    _loggingEnabled = !string.IsNullOrEmpty(Environment.GetEnvironmentVariable("DS_PTZ_LOGGING"));
                }
                return _loggingEnabled.Value;
            }
        }

        /// <summary>
        /// Writes to both the event log and standard output, and returns at once when logging is
        /// off, so callers may build messages unconditionally.
        /// </summary>
        private static void LogMessage(string message)
        {
            if (LoggingEnabled == false)
                return;

            EventLog.WriteEntry(eventLogSource,
                message);

            Console.WriteLine(message);
        }

        #endregion

        #region Public Constructors

        /// <summary>
        /// Every constructor defers to the base class and then sets up logging; InitializeLogging
        /// is static, so each new connection repeats the source check and the start message.
        /// </summary>
        public TelviRexPTZConnection(string udn, TelviRex.Services.DeviceRegistry.DeviceRegistry sm)
            : base(udn, sm)
        {
            InitializeLogging();
        }

        public TelviRexPTZConnection(string hostname, uint channel_no, string user, string pass)
            : base(hostname, channel_no, user, pass)
        {
            InitializeLogging();
        }

        public TelviRexPTZConnection(string hostname, uint channel_no, int port, string user, string pass)
            : base(hostname, channel_no, port, user, pass)
        {
            InitializeLogging();
        }

        public TelviRexPTZConnection(StreamParameters param, TelviRex.Services.DeviceRegistry.DeviceRegistry sm)
            : base(param, sm)
        {
            InitializeLogging();
        }
        #endregion

        #region Protected Methods: Service Handling
        /// <summary>
        /// The base services are set up first, then the three PTZ clients, all aimed at the same
        /// host, port and channel.
        /// </summary>
        protected override void InitServices(string hostname, int port, uint channel_no, string pUserName, string pPassword)
        {
            base.InitServices(hostname, port, channel_no, pUserName, pPassword);

            LensControl = new LensControl(hostname, port, channel_no);
            PositioningControl = new PositioningControl(hostname, port, channel_no);
            ScriptControl = new ScriptControl(hostname, port, channel_no);

            // automatically update the service credentials if any
            UpdateCredentials(this.Credentials);
            //Get ScriptList from PEL.
            ScriptQuery query = new ScriptQuery();
            // Credentials are handed on just above, before this first request, so the script query
            // goes out with them; a device with no scripts yields an empty name array.
            ScriptList scriptList = ScriptControl.QueryScripts(query);
            Script[] scripts = scriptList.scripts;
            int iTotalScripts=scriptList.scripts.Length;
            string[] scriptNames = new string[iTotalScripts];
            for (int i = 0; i < iTotalScripts; i++)
            {
                scriptNames[i] = scripts[i].name;
            }

            // The script names go to the shared DatabaseHelper instance together with host and
            // channel, so stored presets follow what the device reports; the uint channel is cast
            // to int for it.
            DatabaseHelper dbHelper = DatabaseHelper.Instance;
            dbHelper.SynPresets(hostname, (int) channel_no,scriptNames);
        }

        #endregion

        #region Public Methods
        /// <summary>
        /// Checking LensControl alone is enough, because InitServices assigns all three clients
        /// together; calls made before that only reach the base class.
        /// </summary>
        public override void UpdateCredentials(ICredentials credentials)
        {
            base.UpdateCredentials(credentials);

            if (LensControl != null)
            {
                LensControl.Credentials = credentials;
                PositioningControl.Credentials = credentials;
                ScriptControl.Credentials = credentials;
            }
        }

        // helper
        private void ThrowExceptionIfNecessary()
        {
            // Checks run in a fixed order, so a disconnected device is reported first even when
            // services are missing too; each failure is a plain Exception with only a message.
            if (!Connected)
            {
                throw new Exception("Device connection is not in connected state.");
            }

            if (null == PositioningControl)
                throw new Exception("PositioningControl service is not initialized.");

            if (null == LensControl)
                throw new Exception("LensControl service is not initialized.");

            if (null == ScriptControl)
                throw new Exception("ScriptControl service is not initialized.");
        }
        #endregion

        #region Velocity Limits

        /// <summary>
        /// Both cache properties are read and written only under VelocityLimitLock in this class; a
        /// null SavedVelocityLimits forces a device read regardless of the timestamp.
        /// </summary>
        protected DateTime LastVelocityLimitCheck { get; set; }
        protected VelocityLimits SavedVelocityLimits { get; set; }

        /// <summary>
        /// Returns the limits, read from the device at most once per fifteen minutes: after a read
        /// at 10:00, a call at 10:14 gets the cached object and one at 10:16 queries again. The
        /// cached instance itself is returned, so a caller that changes it changes what later
        /// callers get.
        /// </summary>
        public VelocityLimits GetSavedVelocityLimits()
        {
            VelocityLimits limits = null;

            lock (VelocityLimitLock)
            {
                //Check if we have saved a velocity limit and if the saved limit is older than 15 minutes
                //If none is saved or it is older, ask the device for the limits again, otherwise, return the saved velocity limits
                if (SavedVelocityLimits == null || DateTime.Now.Subtract(LastVelocityLimitCheck) > TimeSpan.FromMinutes(15))
                {
                    // The device call runs inside the lock, so other callers wait for its result
                    // instead of sending their own query.
                    limits = PositioningControl.GetVelocityLimits();

                    if (limits.rotation != null)
                    {
                        // Missing or non-positive maxima are replaced by fixed fallbacks in the
                        // object that gets cached, so the percent scaling in SetVelocity gets a
                        // positive maximum; a null rotation is cached as it came.
                        if (limits.rotation.xMaxSpecified == false || limits.rotation.xMax <= 0)
                            limits.rotation.xMax = 14000;

                        if (limits.rotation.yMaxSpecified == false || limits.rotation.yMax <= 0)
                            limits.rotation.yMax = 4400;
                    }

                    SavedVelocityLimits = limits;
                    LastVelocityLimitCheck = DateTime.Now;
                }
                else
                {
                    limits = SavedVelocityLimits;
                }
            }

            return limits;
        }


        /// <summary>
        /// SetVelocityLimits - set velocity limits for the device
        /// </summary>
        /// <param name="limits"></param>
        public void SetVelocityLimits(VelocityLimits limits)
        {
            ThrowExceptionIfNecessary();
            PositioningControl.SetVelocityLimits(limits);
            // Resets the cache right after the write, so the new limits are read back from the
            // device at once.
            lock (VelocityLimitLock) SavedVelocityLimits = null;
            // The re-read also restarts the fifteen-minute window.
            GetSavedVelocityLimits();
        }

        #endregion

        #region SetVelocity Methods
        /// <summary>
        /// Set velocity using percent in [-1.0, 1.0]
        /// </summary>
        /// <param name="panPercent"></param>
        /// <param name="tiltPercent"></param>
        public void SetVelocity(double panPercent, double tiltPercent)
        {
            VelocityLimits limits = GetSavedVelocityLimits();

            // The clamp keeps the scaled speed inside the device's limits: 0 stops, and -100 % and
            // 100 % give the full speed either way.
            if (panPercent > 1.0) panPercent = 1.0;
            else if (panPercent < -1.0) panPercent = -1.0;

            if (tiltPercent > 1.0) tiltPercent = 1.0;
            else if (tiltPercent < -1.0) tiltPercent = -1.0;

            // Each axis is its maximum times the fraction, truncated toward zero by the int cast:
            // with xMax 14000 and pan -0.33333 the x speed is -4666. Only rotation is filled, with
            // z marked unspecified and translation left null.
            Velocity velocity = new Velocity()
            {
                rotation = new Xyz()
                {
                    x = (int)(limits.rotation.xMax * panPercent).Value,
                    y = (int)(limits.rotation.yMax * tiltPercent).Value,
                    xSpecified = true,
                    ySpecified = true,
                    zSpecified = false
                }
            };

            SetVelocity(velocity);
        }

        /// <summary>
        /// SetVelocity - Set the pan, tilt, and zoom velocity for the device.
        /// </summary>
        /// <param name="velocity"></param>
        public void SetVelocity(Velocity velocity)
        {
            // The command is sent before anything is logged, so a failing call throws without a
            // log entry.
            ThrowExceptionIfNecessary();
            PositioningControl.SetVelocity(velocity);


            // logging - cannot format x,y,z but check for null
            Xyz rot = new Xyz();
            Xyz trans = new Xyz();
            // check for null
            if (null != velocity.rotation)
            {
                rot = velocity.rotation;
            }

            if (null != velocity.translation)
            {
                trans = velocity.translation;
            }

            string msg = "TelviRexPTZConnection SetVelocity() " +
                        "rot=[" + rot.x.ToString() + "," + rot.y.ToString() + "," + rot.z.ToString() + "]" + "  trans=[" + trans.x.ToString() + "," + trans.y.ToString() + "," + trans.z.ToString() + "]" + "  ";
            LogMessage(msg);
        }
        #endregion

        #region Public PTZ Methods
        public void AutoIris(bool onOff)
        {
            ThrowExceptionIfNecessary();
            LensControl.AutoIris(onOff);
        }

        public void Iris(Iris iris)
        {
            ThrowExceptionIfNecessary();
            // Iris, Zoom and Focus send the enum's underlying number to the lens service.
            LensControl.Iris((uint)iris);
        }

        public void Zoom(Zoom zoom)
        {
            ThrowExceptionIfNecessary();
            LensControl.Zoom((uint)zoom);

            string msg = "TelviRexPTZConnection Zoom() " +
                        "[" + zoom.ToString() + "]" + "   note 0=stop 1=out 2=in";
            LogMessage(msg);
        }

        public void AutoFocus(bool onOff)
        {
            ThrowExceptionIfNecessary();
            LensControl.AutoFocus(onOff);
        }

        public void Focus(Focus focus)
        {
            ThrowExceptionIfNecessary();
            LensControl.Focus((uint)focus);
        }

        #region Preset / Pattern
        /// <summary>
        /// Presets and patterns are device scripts named by prefix and number, so preset 3 is
        /// "PRESET3"; SetPreset ends that script while CallPreset executes it.
        /// </summary>
        public void SetPreset(int presetNumber)
        {
            ThrowExceptionIfNecessary();
            ScriptControl.EndScript(string.Format("PRESET{0}", presetNumber));
        }

        public void CallPreset(int presetNumber)
        {
            ThrowExceptionIfNecessary();
            ScriptControl.ExecuteScript(string.Format("PRESET{0}", presetNumber));
        }

        /// <summary>
        /// Aux outputs use the same naming: AuxOn(2) runs "AUXON2" and AuxOff(2) runs "AUXOFF2".
        /// </summary>
        public void AuxOn(int auxNumber)
        {
            ThrowExceptionIfNecessary();
            ScriptControl.ExecuteScript(string.Format("AUXON{0}", auxNumber));
        }

        public void AuxOff(int auxNumber)
        {
            ThrowExceptionIfNecessary();
            ScriptControl.ExecuteScript(string.Format("AUXOFF{0}", auxNumber));
        }
        /// <summary>
        /// start true executes the script "PATTERNn"; false halts that same script through
        /// HaltScript.
        /// </summary>
        public void CallPattern(int patternNumber, bool start)
        {
            if (start)
            {
                ScriptControl.ExecuteScript(string.Format("PATTERN{0}", patternNumber));
            }
            else
            {
                ScriptControl.HaltScript(string.Format("PATTERN{0}", patternNumber), 0, true);
            }
        }

        /// <summary>
        /// start true calls BeginScript and false calls EndScript on "PATTERNn", so the two calls
        /// are used as a pair.
        /// </summary>
        public void SetPattern(int patternNumber, bool start)
        {
            if (start)
            {
                ScriptControl.BeginScript(string.Format("PATTERN{0}", patternNumber));
            }
            else
            {
                ScriptControl.EndScript(string.Format("PATTERN{0}", patternNumber));
            }
        }

        /// <summary>
        /// Deletion uses the same names, so DeletePattern(4) removes "PATTERN4" and DeletePreset(3)
        /// removes "PRESET3".
        /// </summary>
        public void DeletePattern(int patternNumber)
        {
            ScriptControl.DeleteScript(string.Format("PATTERN{0}", patternNumber));
        }

        public void DeletePreset(int presetNumber)
        {
            ScriptControl.DeleteScript(string.Format("PRESET{0}", presetNumber));
        }

        #endregion

        #region Camera Position
        /// <summary>
        /// Positions are carried in the Velocity type, the same shape SetPosition and ViewObject
        /// take.
        /// </summary>
        public Velocity GetPosition()
        {
            ThrowExceptionIfNecessary();
            Velocity position = PositioningControl.GetPosition();
            return position;
        }

        public AxisLimits GetPositionLimits()
        {
            ThrowExceptionIfNecessary();
            AxisLimits limits = PositioningControl.GetPositionLimits();
            return limits;
        }
        public Velocity GetVelocity()
        {
            ThrowExceptionIfNecessary();
            Velocity velocity = PositioningControl.GetVelocity();
            return velocity;
        }

        /// <summary>
        /// Reads straight from the device every time, without the fallback maxima
        /// GetSavedVelocityLimits applies, and leaves that cache untouched.
        /// </summary>
        public VelocityLimits GetVelocityLimits()
        {
            ThrowExceptionIfNecessary();
            VelocityLimits limits = PositioningControl.GetVelocityLimits();
            return limits;
        }

        public void InitializePosition(Velocity position)
        {
            ThrowExceptionIfNecessary();
            PositioningControl.InitializePosition(position);
        }

        public void SetPosition(Velocity position)
        {
            ThrowExceptionIfNecessary();
            PositioningControl.SetPosition(position);
        }

        public void SetPositionLimits(AxisLimits limits)
        {
            ThrowExceptionIfNecessary();
            PositioningControl.SetPositionLimits(limits);
        }

        public void ViewObject(Velocity position, uint radius)
        {
            ThrowExceptionIfNecessary();
            PositioningControl.ViewObject(position, radius);
        }

        /// <summary>
        /// The magnification getters and setters forward to the lens service with values passed
        /// through unchanged.
        /// </summary>
        public uint GetMag()
        {
            ThrowExceptionIfNecessary();
            return LensControl.GetMag();
        }

        public uint GetMaxMag()
        {
            ThrowExceptionIfNecessary();
            return LensControl.GetMaxMag();
        }

        public uint GetMaxAOV()
        {
            ThrowExceptionIfNecessary();
            return LensControl.GetMaxAOV();
        }

        public uint GetMaxDigitalMag()
        {
            ThrowExceptionIfNecessary();
            return LensControl.GetMaxDigitalMag();
        }

        public uint GetMaxOpticalMag()
        {
            ThrowExceptionIfNecessary();
            return LensControl.GetMaxOpticalMag();
        }

        public void SetMag(uint magnification)
        {
            ThrowExceptionIfNecessary();
            LensControl.SetMag(magnification);
        }

        public void SetMaxMag(uint magnification)
        {
            ThrowExceptionIfNecessary();
            LensControl.SetMaxMag(magnification);
        }
        #endregion

        #endregion
    }
}
