// Stand-in for a camera and the system manager, devices and a server that are not here: a small
// SOAP 1.1 responder on 127.0.0.1 that answers, from the state it keeps, the operations of 002's
// public clients. It keeps a model number, the users with their passwords and PINs, the device
// state lines, and for each channel (the <n> of /control/<Service>-<n>) the camera configuration
// (as last written) and a PTZ head: velocity limits and position (given at start, then as last
// written), velocity and position limits as last written, the lens values and limits, and the
// scripts (presets and patterns) recorded, run and deleted; and the video sessions it has opened,
// with their parameters, speed, pause, frame position and seek time; and the settings of its
// streams, whose options it works out from what it can encode (JPEG or H264; sizes and frame
// rates; quality or bitrate). Once it has users, every request but those of UserAndRole (which
// carry their own password or PIN) must log in with HTTP Basic authentication as one of them. As
// the system manager it keeps a registry of devices, lists them by type two to a page, and serves
// each device's description (its UDN and a control URL that names its channel). Any other
// operation, a failed login, and a script or session that is not there are answered with a SOAP
// fault; a failed HTTP login with 401.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace TelviRexCamera
{
    public sealed class Camera : IDisposable
    {
        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private const string ServiceUrn = "urn:schemas-dranetia-com:service:";

        private readonly HttpListener _listener = new HttpListener();
        private readonly Dictionary<string, Func<XElement, object[]>> _operations = new Dictionary<string, Func<XElement, object[]>>();
        private readonly Dictionary<string, string[]> _users = new Dictionary<string, string[]>();
        private readonly Dictionary<string, List<XElement>> _streams = new Dictionary<string, List<XElement>>();
        private readonly Dictionary<int, Head> _heads = new Dictionary<int, Head>();
        private readonly Dictionary<int, XElement> _cameraConfigs = new Dictionary<int, XElement>();
        private readonly List<Device> _devices = new List<Device>();
        private readonly Dictionary<int, List<Device>> _queries = new Dictionary<int, List<Device>>();
        private const int PageSize = 2;
        private int _logins;
        private int _asyncIds;
        private int _sessionIds;
        private int _channel = 1;

        /// <summary>Answers on http://127.0.0.1:port/control/ until disposed.</summary>
        public Camera(int port, string modelNumber)
        {
            Port = port;
            ModelNumber = modelNumber;
            DeviceState = new List<string>();
            _operations["DranetiaConfiguration#GetModelNumber"] = request => new object[] { new XElement("modelNumber", ModelNumber) };
            _operations["CameraConfiguration#GetConfiguration"] = request => new object[] { new XElement(CameraConfig(_channel)) };
            _operations["CameraConfiguration#SetConfiguration"] = request =>
            {
                _cameraConfigs[_channel] = new XElement(Child(request, "cameraConfig"));
                return new object[0];
            };
            _operations["UserAndRole#UserLogin"] = UserLogin;
            _operations["UserAndRole#UserPswdSet"] = UserPswdSet;
            _operations["UserAndRole#UserCreate"] = request =>
            {
                string name = (string)Child(Child(request, "user"), "name");
                if (name == null || _users.ContainsKey(name))
                    throw new InvalidOperationException("The user " + name + " exists.");
                AddUser(name, Decode(Child(request, "pswd")), null);
                return new object[] { new XElement("userDbId", _users.Count) };
            };
            _operations["DiagnosticReporting#GetPdDiagnostics"] = request => new object[]
            {
                new XElement("pdDiagnostics", DeviceState.Select(line => new XElement("pdDiag", line)))
            };
            Keep("PositioningControl", "VelocityLimits", "velocityLimits");
            Keep("PositioningControl", "Velocity", "velocity");
            Keep("PositioningControl", "Position", "position");
            Keep("PositioningControl", "PositionLimits", "positionLimits");
            _operations["PositioningControl#ViewObject"] = request =>
            {
                HeadOf(_channel).Written["position"] = new XElement("position", Child(request, "position").Elements().Select(e => new XElement(e)));
                return new object[0];
            };
            foreach (var value in new[] { "Zoom", "Focus", "Iris", "AutoIris", "AutoFocus", "SetMag", "SetMaxMag" })
            {
                string name = value;
                _operations["LensControl#" + name] = request => { HeadOf(_channel).LensValues[name] = ToNumber(request.Elements().First().Value); return new object[0]; };
            }
            _operations["LensControl#GetMag"] = request => new object[] { new XElement("magnification", HeadOf(_channel).Lens("SetMag")) };
            _operations["LensControl#GetMaxMag"] = request => new object[] { new XElement("magnification", HeadOf(_channel).Lens("SetMaxMag")) };
            _operations["LensControl#GetMaxOpticalMag"] = request => new object[] { new XElement("magnification", HeadOf(_channel).MaxOpticalMag) };
            _operations["LensControl#GetMaxDigitalMag"] = request => new object[] { new XElement("magnification", HeadOf(_channel).MaxDigitalMag) };
            _operations["LensControl#GetMaxAOV"] = request => new object[] { new XElement("angleOfView", HeadOf(_channel).MaxAOV) };
            _operations["ScriptControl#QueryScripts"] = request => new object[]
            {
                new XElement("scriptList", HeadOf(_channel).Scripts.Select(name => new XElement("script", new XElement("name", name))))
            };
            _operations["ScriptControl#BeginScript"] = request => new object[0];
            _operations["ScriptControl#EndScript"] = request =>
            {
                string name = Text(request, "scriptName");
                if (!HeadOf(_channel).Scripts.Contains(name))
                    HeadOf(_channel).Scripts.Add(name);
                return new object[0];
            };
            _operations["ScriptControl#ExecuteScript"] = request =>
            {
                Head head = HeadOf(_channel);
                head.Running = Script(request);
                return new object[] { new XElement("pid", head.Scripts.IndexOf(head.Running) + 1) };
            };
            _operations["ScriptControl#HaltScript"] = request => { Script(request); HeadOf(_channel).Running = null; return new object[0]; };
            _operations["ScriptControl#DeleteScript"] = request => { HeadOf(_channel).Scripts.Remove(Script(request)); return new object[0]; };
            Sessions = new Dictionary<string, Session>();
            _operations["VideoOutput#Connect"] = request =>
            {
                var parameters = new XElement(Child(request, "streamParameters"));
                var session = Child(parameters, "streamSession");
                if (session == null)
                    parameters.Add(session = new XElement("streamSession"));
                string id = "session" + Interlocked.Increment(ref _sessionIds);
                session.SetElementValue("sessionId", id);
                Sessions[id] = new Session { Parameters = parameters };
                return new object[] { parameters, AsyncId() };
            };
            _operations["VideoOutput#Disconnect"] = request => { Sessions.Remove(SessionId(request)); return new object[] { AsyncId() }; };
            _operations["VideoOutput#GetActiveSessionIds"] = request => new object[]
            {
                new XElement("sessionIds", Sessions.Keys.Select(id => new XElement("session", id)))
            };
            _operations["VideoOutput#GetSessionParameters"] = request => new object[] { new XElement(Sessions[SessionId(request)].Parameters) };
            _operations["StreamControl#Play"] = request => Move(request, 1);
            _operations["StreamControl#Reverse"] = request => Move(request, -1);
            _operations["StreamControl#FrameAdvance"] = request => Step(request, 1);
            _operations["StreamControl#FrameReverse"] = request => Step(request, -1);
            _operations["StreamControl#Pause"] = request => { Sessions[SessionId(request)].Speed = 0; return new object[0]; };
            _operations["StreamControl#Seek"] = request =>
            {
                Session session = Sessions[SessionId(request)];
                session.Position = Text(request, "startTime");
                return new object[] { new XElement("seekTime", session.Position) };
            };
            _streams["video/1"] = new List<XElement>
            {
                SettingElement("encoding", "stringValue", "H264"),
                new XElement("setting", new XElement("name", "resolution"), new XElement("resolutionValue", new XElement("width", 1280), new XElement("height", 720))),
                SettingElement("framerate", "decimalValue", "30"),
            };
            _operations["StreamConfiguration#GetStreamCount"] = request => new object[] { new XElement("streamCount", _streams.Count) };
            _operations["StreamConfiguration#GetAllSettings"] = request => new object[]
            {
                new XElement("streamSettingsList", _streams.Where(stream => stream.Key.StartsWith(Text(request, "streamType") + "/")).Select(stream => StreamSettings(stream.Key, stream.Value)))
            };
            _operations["StreamConfiguration#SaveAllSettings"] = request =>
            {
                foreach (XElement stream in Child(request, "streamSettingsList").Elements())
                    _streams[Key(Child(stream, "stream"))] = Child(stream, "settings").Elements().Select(e => new XElement(e)).ToList();
                return new object[0];
            };
            _operations["StreamConfiguration#GetCurrentConfiguration"] = request => new object[]
            {
                new XElement("result", _streams[Key(Child(request, "stream"))].Select(e => new XElement(e)))
            };
            _operations["StreamConfiguration#QueryOptions"] = request => new object[]
            {
                new XElement("result", Options(Child(request, "filter") == null ? new XElement[0] : Child(request, "filter").Elements()))
            };
            _operations["StreamConfiguration#QueryAllOptions"] = request => new object[]
            {
                new XElement("result", Child(request, "streamSettingsList").Elements().Select(stream => new XElement("streamInfo",
                    new XElement(Child(stream, "stream")), new XElement("result", Options(Child(stream, "settings").Elements())))))
            };
            _operations["DeviceRegistry#GetDevices"] = request =>
            {
                string type = (string)Child(Child(Child(request, "upnpDvcQuery"), "dvcTypeQueryStrs"), "item");
                var found = _devices.Where(d => type == null || d.Attributes["SYS_UpnpDeviceType"] == type).ToList();
                return new object[] { new XElement("stateDeltaSeqNum", _devices.Count), PageOf(found, 0) };
            };
            _operations["DeviceRegistry#GetPage"] = request =>
            {
                XElement pageRequest = Child(request, "pageReq");
                List<Device> found;
                if (!_queries.TryGetValue(int.Parse(Text(pageRequest, "queryId")), out found))
                    throw new InvalidOperationException("No query " + Text(pageRequest, "queryId") + ".");
                return new object[] { PageOf(found, int.Parse(Text(pageRequest, "next"))) };
            };
            _listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/control/", port));
            _listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/description/", port));
            _listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        public int Port { get; private set; }
        public string ModelNumber { get; set; }

        /// <summary>The lines the device reports as its state.</summary>
        public List<string> DeviceState { get; private set; }

        /// <summary>The camera configuration of a channel as last written, without its element name.</summary>
        public string CameraConfiguration(int channel)
        {
            return string.Concat(CameraConfig(channel).Nodes());
        }

        private XElement CameraConfig(int channel)
        {
            XElement config;
            return _cameraConfigs.TryGetValue(channel, out config) ? config : new XElement("cameraConfig");
        }

        /// <summary>
        /// A video session: its parameters, speed (negative in reverse, 0 when paused), frame
        /// position and the time sought.
        /// </summary>
        public sealed class Session
        {
            public XElement Parameters { get; set; }
            public int Speed { get; set; }
            public int Frame { get; set; }
            public string Position { get; set; }
        }

        /// <summary>
        /// The PTZ head of a channel. It starts at rest at position 0, with velocity limits of 0 to
        /// 14000 (pan) and 0 to 4400 (tilt), a 20 times optical and 12 times digital zoom and a widest
        /// angle of view of 55 degrees (in hundredths), and no scripts.
        /// </summary>
        public sealed class Head
        {
            internal readonly Dictionary<string, XElement> Written = new Dictionary<string, XElement>
            {
                { "velocityLimits", XElement.Parse("<velocityLimits><rotation><xMin>0</xMin><xMax>14000</xMax><yMin>0</yMin><yMax>4400</yMax></rotation></velocityLimits>") },
                { "position", XElement.Parse("<position><rotation><x>0</x><y>0</y><z>0</z></rotation></position>") },
            };
            internal readonly Dictionary<string, uint> LensValues = new Dictionary<string, uint>();

            public Head()
            {
                Scripts = new List<string>();
                MaxOpticalMag = 20;
                MaxDigitalMag = 12;
                MaxAOV = 5500;
            }

            /// <summary>The scripts the head holds: presets ("PRESETn") and patterns ("PATTERNn").</summary>
            public List<string> Scripts { get; private set; }

            /// <summary>The script running; null when none.</summary>
            public string Running { get; internal set; }

            public uint MaxOpticalMag { get; set; }
            public uint MaxDigitalMag { get; set; }
            public uint MaxAOV { get; set; }

            /// <summary>An element (velocity, velocityLimits, position …) as the head has it; null when never written.</summary>
            public XElement Kept(string element)
            {
                XElement kept;
                return Written.TryGetValue(element, out kept) ? kept : null;
            }

            /// <summary>The last value given to a lens operation (Zoom, Focus, Iris, SetMag …); 1 and 0 for on and off.</summary>
            public uint Lens(string operation)
            {
                uint value;
                return LensValues.TryGetValue(operation, out value) ? value : 0;
            }
        }

        /// <summary>The PTZ head of a channel.</summary>
        public Head HeadOf(int channel)
        {
            lock (_heads)
            {
                Head head;
                if (!_heads.TryGetValue(channel, out head))
                    _heads[channel] = head = new Head();
                return head;
            }
        }

        /// <summary>The value of a stream's setting ("video", 1, "encoding"), as text; null when not set.</summary>
        public string StreamSetting(string type, int id, string name)
        {
            XElement setting = _streams[type + "/" + id].FirstOrDefault(e => (string)Child(e, "name") == name);
            return setting == null ? null : string.Concat(setting.Elements().Skip(1).Select(e => e.HasElements ? string.Join("x", e.Elements().Select(v => v.Value)) : e.Value));
        }

        /// <summary>A device the system manager knows: its UDN, state, channel and attributes.</summary>
        public sealed class Device
        {
            public string Udn { get; set; }
            public string State { get; set; }
            public int Channel { get; set; }
            public Dictionary<string, string> Attributes { get; set; }
        }

        /// <summary>
        /// Registers a device of a type ("Camera", "Encoder" …) on a channel of this camera; its
        /// description is served here and named in its SYS_UpnpDevDescUrl attribute.
        /// </summary>
        public Device AddDevice(string udn, string type, int channel, IDictionary<string, string> attributes)
        {
            var device = new Device { Udn = udn, State = "1", Channel = channel, Attributes = new Dictionary<string, string>(attributes) };
            device.Attributes["SYS_UpnpDeviceType"] = "urn:schemas-dranetia-com:device:" + type + ":1";
            device.Attributes["SYS_UpnpDevDescUrl"] = string.Format("http://127.0.0.1:{0}/description/{1}.xml", Port, _devices.Count + 1);
            lock (_operations)
                _devices.Add(device);
            return device;
        }

        /// <summary>The open video sessions by id.</summary>
        public Dictionary<string, Session> Sessions { get; private set; }

        public void AddUser(string name, string password, string pin)
        {
            lock (_operations)
                _users[name] = new[] { password, pin };
        }

        /// <summary>The PIN a user logs in with now.</summary>
        public string GetPin(string name)
        {
            return _users[name][1];
        }

        // A password is of type 1, a PIN of type 2; both travel in base 64.
        private object[] UserLogin(XElement request)
        {
            CheckPassword(request, "pswd");
            return new object[] { new XElement("loginId", Interlocked.Increment(ref _logins)) };
        }

        private object[] UserPswdSet(XElement request)
        {
            string[] user = CheckPassword(request, "pswd");
            XElement newPassword = Child(request, "pswdNew");
            user[(string)Child(newPassword, "type") == "2" ? 1 : 0] = Decode(newPassword);
            return new object[] { new XElement("response", "OK") };
        }

        private string[] CheckPassword(XElement request, string element)
        {
            string name = (string)Child(Child(request, "user"), "name");
            XElement password = Child(request, element);
            string[] user;
            int index = (string)Child(password, "type") == "2" ? 1 : 0;
            if (name == null || !_users.TryGetValue(name, out user) || user[index] != Decode(password))
                throw new InvalidOperationException("Login failed.");
            return user;
        }

        // Get<Name> answers the head's element that Set<Name> (or InitializePosition) wrote last.
        private void Keep(string service, string name, string element)
        {
            _operations[service + "#Get" + name] = request => new object[] { HeadOf(_channel).Kept(element) };
            Func<XElement, object[]> set = request => { HeadOf(_channel).Written[element] = new XElement(Child(request, element)); return new object[0]; };
            _operations[service + "#Set" + name] = set;
            if (name == "Position")
                _operations[service + "#InitializePosition"] = set;
        }

        // A page of the devices found from index first on; when more follow, pageResp names the
        // query and where the next page starts.
        private XElement PageOf(List<Device> found, int first)
        {
            var page = new XElement("page");
            if (first + PageSize < found.Count)
            {
                int query = _queries.Count + 1;
                _queries[query] = found;
                page.Add(new XElement("pageResp", new XElement("queryId", query), new XElement("next", first + PageSize)));
            }
            foreach (Device device in found.Skip(first).Take(PageSize))
                page.Add(new XElement("item", new XElement("udn", device.Udn), new XElement("state", device.State),
                    new XElement("attrs", device.Attributes.Select(a => new XElement("item", new XElement("name", a.Key), new XElement("value", a.Value))))));
            return page;
        }

        private XElement Description(int index)
        {
            Device device = _devices[index - 1];
            return new XElement("root", new XElement("device", new XElement("UDN", device.Udn),
                new XElement("controlURL", string.Format("http://127.0.0.1:{0}/control/CameraConfiguration-{1}", Port, device.Channel))));
        }

        private static string Key(XElement stream)
        {
            return Text(stream, "type") + "/" + Text(stream, "id");
        }

        private static XElement SettingElement(string name, string kind, object value)
        {
            return new XElement("setting", new XElement("name", name), new XElement(kind, value));
        }

        private static XElement StreamSettings(string key, List<XElement> settings)
        {
            string[] parts = key.Split('/');
            return new XElement("streamIDSettings",
                new XElement("stream", new XElement("type", parts[0]), new XElement("id", parts[1])),
                new XElement("settings", settings.Select(e => new XElement(e))));
        }

        // What the camera can encode: JPEG up to 1280x720, H264 up to 1920x1080; 1920x1080 at no
        // more than 15 fps; JPEG by quality (1-100), H264 by bitrate.
        private static IEnumerable<XElement> Options(IEnumerable<XElement> filter)
        {
            Func<string, XElement> value = name => filter.Where(e => (string)Child(e, "name") == name).Select(e => e.Elements().Skip(1).FirstOrDefault()).FirstOrDefault();
            string encoding = (string)value("encoding");
            XElement resolution = value("resolution");
            var sizes = new List<int[]> { new[] { 640, 480 }, new[] { 1280, 720 } };
            if (encoding != "JPEG")
                sizes.Add(new[] { 1920, 1080 });
            var rates = resolution != null && (int)Child(resolution, "width") >= 1920 ? new[] { "7.5", "15" } : new[] { "7.5", "15", "30" };
            yield return new XElement("settingOptions", new XElement("name", "encoding"),
                new XElement("stringEnumeration", new XElement("value", "JPEG"), new XElement("value", "H264")));
            yield return new XElement("settingOptions", new XElement("name", "resolution"),
                new XElement("resolutionEnumeration", sizes.Select(size => new XElement("value", new XElement("width", size[0]), new XElement("height", size[1])))));
            yield return new XElement("settingOptions", new XElement("name", "framerate"),
                new XElement("decimalEnumeration", rates.Select(rate => new XElement("value", rate))));
            yield return encoding == "JPEG"
                ? new XElement("settingOptions", new XElement("name", "quality"), new XElement("intRange", new XElement("minValue", 1), new XElement("maxValue", 100)))
                : new XElement("settingOptions", new XElement("name", "bitrate"), new XElement("intRange", new XElement("minValue", 64000), new XElement("maxValue", 8000000)));
        }

        private string SessionId(XElement request)
        {
            string id = Text(request, "sessionId");
            if (id == null || !Sessions.ContainsKey(id))
                throw new InvalidOperationException("No session " + id + ".");
            return id;
        }

        private XElement AsyncId()
        {
            return new XElement("asyncId", Interlocked.Increment(ref _asyncIds));
        }

        private object[] Move(XElement request, int direction)
        {
            Session session = Sessions[SessionId(request)];
            session.Speed = direction * int.Parse(Text(request, "speed"));
            return new object[] { AsyncId(), new XElement("streamPos", session.Frame) };
        }

        // A frame step pauses the session and moves it one frame on or back (not before the first).
        private object[] Step(XElement request, int direction)
        {
            Session session = Sessions[SessionId(request)];
            session.Speed = 0;
            session.Frame = Math.Max(0, session.Frame + direction);
            return new object[] { new XElement("streamPos", session.Frame) };
        }

        private string Script(XElement request)
        {
            string name = Text(request, "scriptName");
            if (!HeadOf(_channel).Scripts.Contains(name))
                throw new InvalidOperationException("No script " + name + ".");
            return name;
        }

        private static string Text(XElement request, string name)
        {
            return (string)Child(request, name);
        }

        private static uint ToNumber(string value)
        {
            return value == "true" ? 1 : value == "false" ? 0 : uint.Parse(value);
        }

        private static string Decode(XElement password)
        {
            return Encoding.ASCII.GetString(Convert.FromBase64String((string)Child(password, "data")));
        }

        private static XElement Child(XElement parent, string name)
        {
            return parent == null ? null : parent.Elements().FirstOrDefault(e => e.Name.LocalName == name);
        }

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = _listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                Answer(context);
            }
        }

        private void Answer(HttpListenerContext context)
        {
            if (context.Request.HttpMethod == "GET")
            {
                string file = context.Request.Url.Segments.Last();
                int index;
                XElement description = null;
                lock (_operations)
                    if (int.TryParse(Path.GetFileNameWithoutExtension(file), out index) && index >= 1 && index <= _devices.Count)
                        description = Description(index);
                Send(context, description == null ? 404 : 200, description == null ? new byte[0] : new UTF8Encoding(false).GetBytes(description.ToString()));
                return;
            }
            XElement reply;
            int status = 200;
            string action = (context.Request.Headers["SOAPAction"] ?? string.Empty).Trim('"');
            string key = action.StartsWith(ServiceUrn) ? action.Substring(ServiceUrn.Length) : action;
            string service = key.Split(':')[0];
            if (service != "UserAndRole" && !LoggedIn(context.Request.Headers["Authorization"]))
            {
                context.Response.AddHeader("WWW-Authenticate", "Basic realm=\"camera\"");
                Send(context, 401, new byte[0]);
                return;
            }
            try
            {
                XElement request = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First();
                string operation = key.Substring(key.IndexOf('#') + 1);
                Func<XElement, object[]> answer;
                if (!_operations.TryGetValue(service + "#" + operation, out answer))
                    throw new NotSupportedException("The device does not offer " + action + ".");
                object[] content;
                lock (_operations)
                {
                    // The path names the service's channel: /control/<Service>-<n>.
                    string path = context.Request.Url.Segments.Last();
                    int channel;
                    _channel = int.TryParse(path.Substring(path.LastIndexOf('-') + 1), out channel) ? channel : 1;
                    content = answer(request);
                }
                reply = new XElement(request.Name.Namespace + (operation + "Response"), new XAttribute(XNamespace.Xmlns + "u", request.Name.NamespaceName), content);
            }
            catch (Exception e)
            {
                status = 500;
                reply = new XElement(Soap + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", e.Message), new XElement("detail"));
            }
            var envelope = new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap.NamespaceName), new XElement(Soap + "Body", reply));
            Send(context, status, new UTF8Encoding(false).GetBytes(envelope.ToString(SaveOptions.DisableFormatting)));
        }

        // With no users every request is let in; else it must log in as one of them (Basic).
        private bool LoggedIn(string authorization)
        {
            lock (_operations)
            {
                if (_users.Count == 0)
                    return true;
                if (authorization == null || !authorization.StartsWith("Basic "))
                    return false;
                string[] login = Encoding.UTF8.GetString(Convert.FromBase64String(authorization.Substring(6))).Split(new[] { ':' }, 2);
                string[] user;
                return login.Length == 2 && _users.TryGetValue(login[0], out user) && user[0] == login[1];
            }
        }

        private static void Send(HttpListenerContext context, int status, byte[] body)
        {
            context.Response.StatusCode = status;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = body.Length;
            using (Stream output = context.Response.OutputStream)
                output.Write(body, 0, body.Length);
        }

        public void Dispose()
        {
            _listener.Close();
        }
    }
}
