using System;
using System.IO;
using System.Text;
using System.Xml;
using TelviRex;
using System.Collections.Generic;
using TelviRex.Services.DeviceRegistry;
using TelviRex.Services.DiagnosticReporting;
using TelviRex.Services.PositioningControl;
using TelviRex.Services.StreamConfiguration;
using TelviRex.Services.StreamControl;
using TelviRex.Services.UserAndRole;
using TelviRex.Services.VideoOutput;
using TelviRex.Stream;
using Xunit;

namespace Suite.Tests
{
    public class TelviRexTests
    {
        private static int FreePort()
        {
            var listener = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            listener.Start();
            int port = ((System.Net.IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        [Fact]
        public void DeviceRegistry_DiscoversDevicesPageByPageAndSavesAndLoadsItsTable()
        {
            // DeviceRegistry asks the system manager at its fixed port, 60001, of the address given.
            using (var manager = new TelviRexCamera.Camera(60001, "SM"))
            {
                manager.AddDevice("uuid:cam-1", "Camera", 1, new Dictionary<string, string> { { "SYS_UpnpFriendlyName", "Lobby" }, { "CameraNumber", "1" } });
                var yard = manager.AddDevice("uuid:cam-2", "Camera", 2, new Dictionary<string, string> { { "friendlyName", "Yard" }, { "SYS_UpnpFriendlyName", "cam2" }, { "CameraNumber", "2" } });
                manager.AddDevice("uuid:cam-3", "Camera", 3, new Dictionary<string, string> { { "SYS_UpnpFriendlyName", "Lobby" }, { "CameraNumber", "3" } });
                manager.AddDevice("uuid:enc-1", "Encoder", 1, new Dictionary<string, string> { { "SYS_UpnpFriendlyName", "Encoder" } });

                var registry = new DeviceRegistry("127.0.0.1");
                registry.InitDevices();
                Assert.True(registry.IsConnected);
                Assert.Equal("uuid:cam-2", registry.GetFriendlyUDN("Yard"));
                Assert.Equal("uuid:cam-3", registry.GetFriendlyUDN("Lobby:uuid:cam-3"));
                Assert.Equal("uuid:cam-3", registry.GetCamNumberUDN("3"));
                Assert.Equal("Encoder", registry.GetDeviceAttrs("uuid:enc-1")["type"]);
                Assert.Equal("2", registry.GetChannelNumber("uuid:cam-2"));
                var connection = new TelviRexBaseConnection("uuid:cam-3", registry);
                Assert.True(connection.Connected);
                Assert.Equal(3u, connection.ChannelNumber);

                string file = Path.GetTempFileName();
                registry.Serialize(file);
                var loaded = new DeviceRegistry("127.0.0.1");
                Assert.True(loaded.DeSerialize(file));
                // The loaded file is no longer held open.
                new FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose();
                File.Delete(file);
                Assert.Equal("uuid:cam-3", loaded.GetCamNumberUDN("3"));
                Assert.Equal("uuid:cam-2", loaded.GetFriendlyUDN("Yard"));
                Assert.Equal("2", loaded.GetDeviceAttrs("uuid:cam-2")["channelNumber"]);

                // A refresh updates the devices already known.
                yard.State = "2";
                registry.RefreshDevices();
                Assert.Equal("2", registry.GetDeviceAttrs("uuid:cam-2")["state"]);
                // A caller's own query is asked once for each type.
                registry.InitDevices(new UpnpDvcQuery { dvcTypeQueryStrs = new DvcTypeQueryStrs { item = new DvcTypeItem() } });
                Assert.Equal("Encoder", registry.GetDeviceAttrs("uuid:enc-1")["type"]);
            }
        }

        [Fact]
        public void BaseConnection_ReadsAndWritesTheCameraConfiguration()
        {
            using (var camera = new TelviRexCamera.Camera(FreePort(), "IXE20C"))
            {
                camera.AddUser("admin", "secret", "1234");
                var connection = new TelviRexBaseConnection("127.0.0.1", 1, camera.Port, "admin", "secret");
                Assert.True(connection.Connected);
                Assert.Equal("HIGH", connection.ChangeVideoPair("HIGH", true, null).videoQuality.Value);
                Assert.Contains("<videoQuality>HIGH</videoQuality><localQuality>1</localQuality>", camera.CameraConfiguration(1));
                Assert.Equal(1, connection.GetCameraConfiguration().localQuality);
                Assert.Null(connection.ChangeVideoPair(null, false, null));
                Assert.False(new TelviRexBaseConnection("", 1, camera.Port, "admin", "secret").Connected);
                // A wrong password is refused: the configuration can't be read.
                Assert.Null(new TelviRexBaseConnection("127.0.0.1", 1, camera.Port, "admin", "wrong").GetCameraConfiguration());
            }
        }

        [Fact]
        public void PTZConnection_ScalesVelocityAndRunsPresetsAndPatternsAsScripts()
        {
            using (var camera = new TelviRexCamera.Camera(FreePort(), "IXE20C"))
            {
                // A fresh head: no scripts, and nothing written to it.
                var ptz = new TelviRexPTZConnection("127.0.0.1", 1, camera.Port, "admin", "secret");
                Assert.True(ptz.Connected);
                var head = camera.HeadOf(1);

                ptz.SetVelocity(0.5, -2.0);
                var rotation = head.Kept("velocity").Element("rotation");
                // The head's own limits (0 to 14000 and 4400); the tilt is clamped to -100 %.
                Assert.Equal(new[] { "7000", "-4400" }, new[] { (string)rotation.Element("x"), (string)rotation.Element("y") });
                // New limits count from the next command on.
                ptz.SetVelocityLimits(new VelocityLimits { rotation = new AxisLimits { xMin = 0, xMax = 8000, xMaxSpecified = true, yMin = 0, yMax = 2000, yMaxSpecified = true } });
                ptz.SetVelocity(0.5, 1.0);
                rotation = head.Kept("velocity").Element("rotation");
                Assert.Equal(new[] { "4000", "2000" }, new[] { (string)rotation.Element("x"), (string)rotation.Element("y") });
                // Limits either side of 0: 0 % stops, and -50 % is half the speed the other way.
                ptz.SetVelocityLimits(new VelocityLimits { rotation = new AxisLimits { xMin = -8000, xMax = 8000, xMaxSpecified = true, yMin = -2000, yMax = 2000, yMaxSpecified = true } });
                ptz.SetVelocity(0, -0.5);
                rotation = head.Kept("velocity").Element("rotation");
                Assert.Equal(new[] { "0", "-1000" }, new[] { (string)rotation.Element("x"), (string)rotation.Element("y") });

                Assert.Equal(0, ptz.GetPosition().rotation.y);
                ptz.SetPosition(new Velocity { rotation = new Xyz { x = 10, xSpecified = true, y = 20, ySpecified = true } });
                Assert.Equal(20, ptz.GetPosition().rotation.y);
                ptz.Zoom(Zoom.In);
                ptz.SetMag(3);
                Assert.Equal(new uint[] { 2, 3 }, new[] { head.Lens("Zoom"), ptz.GetMag() });

                ptz.SetPreset(1);
                ptz.SetPreset(3);
                ptz.CallPreset(3);
                Assert.Equal("PRESET3", head.Running);
                head.Scripts.Add("PATTERN2");
                ptz.CallPattern(2, false);
                Assert.Null(head.Running);
                ptz.DeletePreset(1);
                Assert.Equal(new[] { "PRESET3", "PATTERN2" }, head.Scripts);
                Assert.Throws<System.Web.Services.Protocols.SoapException>(() => ptz.CallPreset(1));
                // Another channel's head has scripts of its own.
                Assert.Empty(new TelviRex.Services.ScriptControl.ScriptControl("127.0.0.1", camera.Port, 3).QueryScripts(new TelviRex.Services.ScriptControl.ScriptQuery()).scripts);
            }
        }

        [Fact]
        public void StreamConfiguration_QueriesOptionsAndSavesSettings()
        {
            using (var camera = new TelviRexCamera.Camera(FreePort(), "IXE20C"))
            {
                var config = new StreamConfiguration("127.0.0.1", camera.Port, 1);
                Assert.Equal(new[] { "JPEG", "H264" }, config.GetAllVideoEncodings(1));
                Assert.Equal(new[] { "640x480", "1280x720" }, Array.ConvertAll(config.GetAllResolutions(1, "JPEG"), r => r.ToString()));
                Assert.Equal(new[] { 7.5m, 15m }, config.GetAllFrameRates(1, "H264", new Resolution(1920, 1080)));
                var quality = config.GetQualityRange(1, "JPEG", new Resolution(640, 480), 15m);
                Assert.Equal(new[] { 1, 100 }, new[] { quality.minValue, quality.maxValue });
                Assert.Equal(8000000, config.GetQualityRange(1, "H264", new Resolution(640, 480)).maxValue);

                config.ConfigureJPEG(1, 640, 480, 15m, false, 80);
                Assert.Equal(new[] { "JPEG", "640x480", "80" }, new[] { camera.StreamSetting("video", 1, "encoding"), camera.StreamSetting("video", 1, "resolution"), camera.StreamSetting("video", 1, "bitrate") });
                Assert.Equal("JPEG; 640x480; 15 fps; quality = 80", config.GetCurrentConfiguration(1).ToString());
            }
        }

        [Fact]
        public void VideoOutput_OpensASessionThatStreamControlPlaysPausesAndSeeks()
        {
            using (var camera = new TelviRexCamera.Camera(FreePort(), "IXE20C"))
            {
                var parameters = new StreamParameters { displayName = "Lobby" };
                parameters.InitStreamSession("127.0.0.1", 5004, false);
                new VideoOutput("127.0.0.1", camera.Port, 1).Connect(ref parameters);
                string id = parameters.SessionID;
                Assert.Equal("rtp://127.0.0.1:5004", parameters.streamSession.transportURL);

                var control = new StreamControl("127.0.0.1", camera.Port, 1);
                control.Play(id, 4);
                Assert.Equal(4, camera.Sessions[id].Speed);
                control.Reverse(id);
                Assert.Equal(-1, camera.Sessions[id].Speed);
                control.Pause(id);
                Assert.Equal(0, camera.Sessions[id].Speed);
                long time = new TelviRexTime("2026-12-15T10:05:00.000").ToFileTimeUtc();
                Assert.Equal(time, control.Seek(id, time));
                Assert.Equal("2026-12-15T10:05:00.000", camera.Sessions[id].Position);

                new VideoOutput("127.0.0.1", camera.Port, 1).Disconnect(id);
                Assert.Throws<System.Web.Services.Protocols.SoapException>(() => control.Play(id));
            }
        }

        [Fact]
        public void UserAndRole_LogsInWithPasswordOrPinAndReportsTheDeviceState()
        {
            using (var camera = new TelviRexCamera.Camera(FreePort(), "IXE20C"))
            {
                camera.AddUser("admin", "secret", "1234");
                var users = new UserAndRole("127.0.0.1", camera.Port, 1);
                Assert.True(users.user_login("admin", "secret") > 0);
                Assert.Throws<System.Web.Services.Protocols.SoapException>(() => users.user_login("admin", "wrong"));

                Assert.Equal("2227", users.convert_to_pin("abc-7"));
                users.user_pswd_to_pin("admin", "secret");
                Assert.Equal("732738", camera.GetPin("admin"));
                Assert.True(users.user_login_pin("admin", "732738") > 0);

                camera.DeviceState.AddRange(new[] { "fan=ok", "temperature=41" });
                var diagnostics = new DiagnosticReporting("127.0.0.1", camera.Port, 1) { Credentials = new System.Net.NetworkCredential("admin", "secret") };
                diagnostics.GetDeviceState();
                Assert.Equal(new[] { "fan=ok", "temperature=41" }, diagnostics.Result);
            }
        }

        [Fact]
        public void TelviRexTime_ParsesFormatsAndOrdersDeviceTimes()
        {
            var start = new TelviRexTime("2026-12-15T10:00:00.250");
            var end = new TelviRexTime(new DateTime(2026, 12, 15, 10, 5, 0, DateTimeKind.Utc));
            Assert.Equal("2026-12-15T10:00:00.250", start.ToString());
            Assert.True(start < end && end >= start && start != end);
            Assert.Equal(TimeSpan.FromSeconds(299.75), end - start);
            Assert.Equal(end, new TelviRexTime(end.Time.ToFileTimeUtc()));
            Assert.Throws<FormatException>(() => new TelviRexTime("2026-12-15 10:00"));
        }

        [Fact]
        public void StreamParameters_KeepTheSessionTimesAndTellWhatTheyContain()
        {
            var parameters = new StreamParameters { streamSession = new StreamSession { startTime = "2026-12-15T10:00:00.000", endTime = "2026-12-15T10:10:00.000", displayName = "Lobby" } };
            var recorded = TelviRexStreamParameters.Convert(new[] { parameters })[0];
            Assert.Equal(TimeSpan.FromMinutes(10), recorded.Duration);
            Assert.True(recorded.Contains(new TelviRexTime("2026-12-15T10:10:00.000")));
            Assert.False(recorded.Contains(new TelviRexTime(new DateTime(2026, 12, 15, 10, 10, 1)).ToFileTimeUtc()));

            recorded.UpdateTimes("2026-12-15T11:00:00.000", "2026-12-15T11:01:00.000");
            Assert.Equal("2026-12-15T11:00:00.000", parameters.StartTime);
            Assert.Equal(TimeSpan.FromMinutes(1), recorded.Duration);
            Assert.Null(TelviRexStreamParameters.Convert(null));

            parameters.InitStreamSession("127.0.0.1", 5004, true);
            Assert.Equal("rtp://127.0.0.1:5004", parameters.streamSession.transportURL);
            Assert.Equal("Lobby", parameters.StreamName);
        }

        [Fact]
        public void QueryResult_FindsSettingsAndOptionsByName()
        {
            var result = new QueryResult
            {
                setting = new[] { new Setting("encoding", "H264"), new Setting("framerate", 15m), new Setting("resolution", new Resolution(640, 480)), new Setting("bitrate", 2000000), new Setting("gop", 30), new Setting("dscp", 0) },
                settingOptions = new[] { new SettingOptions { name = "encoding", Item = new StringEnumeration { value = new[] { "JPEG", "H264" } } } },
            };
            Assert.Equal(15m, result.FindSetting("framerate"));
            Assert.Null(result.FindSetting("quality"));
            Assert.Equal(new[] { "JPEG", "H264" }, ((StringEnumeration)result.FindSettingOption("encoding")).value);
            Assert.Null(result.FindSettingOption("resolution"));
            Assert.StartsWith("H264; ", result.ToString());
            Assert.EndsWith("15 fps; 2000000 bps; gop = 30; dscp = 0", result.ToString());
            // A stream that leaves out gop and dscp still reads.
            result.setting = new[] { new Setting("encoding", "H264"), new Setting("framerate", 15m), new Setting("bitrate", 2000000) };
            Assert.EndsWith("15 fps; 2000000 bps; gop = ; dscp = ", result.ToString());
        }

        [Theory]
        [InlineData(typeof(RenvetecSoapXmlWriter))]
        [InlineData(typeof(XmlWriterNoDefaultNs))]
        public void SoapWriters_PrefixServiceElementsAndStripHeaderNamespaces(Type writerType)
        {
            var stream = new MemoryStream();
            using (var writer = (XmlWriter)Activator.CreateInstance(writerType, new StreamWriter(stream, new UTF8Encoding(false))))
            {
                writer.WriteStartElement("s", "Envelope", "http://schemas.xmlsoap.org/soap/envelope/");
                writer.WriteStartElement("x", "GetPage", "urn:schemas-dranetia-com:service:DeviceRegistry:1");
                writer.WriteElementString("evHeader", "urn:schemas-dranetia-com:service:DeviceRegistry:1", "h");
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            string xml = Encoding.UTF8.GetString(stream.ToArray());
            Assert.Contains("<u:GetPage xmlns:u=\"urn:schemas-dranetia-com:service:DeviceRegistry:1\">", xml);
            Assert.Contains("<evHeader>h</evHeader>", xml);
            Assert.StartsWith("<s:Envelope", xml);
        }
    }
}
