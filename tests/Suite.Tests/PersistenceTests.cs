using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using Xunit;
using Zenvito.Client.Sources;
using Zenvito.Common.Persistence;

namespace Suite.Tests
{
    public class PersistenceTests
    {
        private static readonly string Home = Path.Combine(Path.GetTempPath(), "persistence-" + Guid.NewGuid().ToString("N"));

        static PersistenceTests()
        {
            // The shared-cache settings live under the application-data folder; keep them in a
            // folder of the test's own.
            Directory.CreateDirectory(Path.Combine(Home, "Dranetia"));
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Home);
            Environment.SetEnvironmentVariable("APPDATA", Home);
        }

        private static T RoundTrip<T>(T value)
        {
            var serializer = new DataContractSerializer(typeof(T));
            using (var stream = new MemoryStream())
            {
                serializer.WriteObject(stream, value);
                stream.Position = 0;
                return (T)serializer.ReadObject(stream);
            }
        }

        [Fact]
        public void ZenvitoSystem_RoundTripsItsSettings()
        {
            var system = new ZenvitoSystem("Lobby", "10.0.0.5") { Username = "admin", Password = "s3cret" };
            system.IsDvrSystem = true;
            system.AlarmPopup = true;
            system.IsTdSystem = true;
            Assert.Equal(18772, system.DvrPort);
            Assert.Equal(18776, system.TdPort);
            Assert.NotEqual("s3cret", system.EncryptedPassword);

            var copy = RoundTrip(system);
            Assert.Equal("10.0.0.5", copy.IpAddress);
            Assert.Equal("s3cret", copy.Password);
            Assert.True(copy.AlarmPopup);
            Assert.Equal(ConnectionState.Disconnected, copy.ConnectionState);

            copy.IsDvrSystem = false;
            Assert.False(copy.AlarmPopup);
            copy.AlarmPopup = true;
            Assert.False(copy.AlarmPopup);

            var missingAddress = Encoding.UTF8.GetBytes(
                "<System xmlns=\"http://schemas.dallania.com/2007/07/Persistence\"><Name>x</Name></System>");
            Assert.ThrowsAny<SerializationException>(() =>
                new DataContractSerializer(typeof(ZenvitoSystem)).ReadObject(new MemoryStream(missingAddress)));
        }

        [Fact]
        public void ZenvitoSystem_RaisesOnlyTheConnectionFlagsThatFlip()
        {
            var system = new ZenvitoSystem("Lobby", "10.0.0.5");
            var changes = new List<string>();
            ((INotifyPropertyChanged)system).PropertyChanged += (s, e) => changes.Add(e.PropertyName);

            system.ConnectionState = ConnectionState.Connecting;
            system.ConnectionState = ConnectionState.Connected;
            system.IsUnreachable = true;
            Assert.Equal(new[] { "ConnectionState", "IsConnecting", "ConnectionState", "IsConnected", "IsConnecting" }, changes);
            Assert.Equal(ConnectionState.Connected, system.ConnectionState);

            system.ConnectionState = ConnectionState.Disconnected;
            system.IsUnreachable = true;
            Assert.True(system.IsUnreachable);
            Assert.Null(system.DataSource);
        }

        [Fact]
        public void ExportInfo_ExpandsEnvironmentVariablesInPaths()
        {
            Environment.SetEnvironmentVariable("EXPORT_ROOT", "/exports");
            var info = RoundTrip(new ExportInfo { ExportPath = "%EXPORT_ROOT%/video", AlarmExportPath = null });

            Assert.Equal("/exports/video", info.ExportPath);
            Assert.Equal(string.Empty, info.AlarmExportPath);
            Assert.Equal(ExportVideoFormat.MP4, info.ExportType);
        }

        [Fact]
        public void DSOnly_KeepsDigitalSentrySystems()
        {
            var ds = new ZenvitoSystem("a", "1") { SystemType = SystemType.DS };
            var connected = new ZenvitoSystem("b", "2") { SystemType = SystemType.DS, ConnectionState = ConnectionState.Passworded };
            var other = new ZenvitoSystem("c", "3") { ConnectionState = ConnectionState.Connected };
            var systems = new IZenvitoSystem[] { ds, connected, other };

            Assert.Equal(new IZenvitoSystem[] { ds, connected }, systems.DSOnly().ToArray());
            Assert.Equal(new IZenvitoSystem[] { connected }, systems.DSOnly(true).ToArray());
        }

        private static string Encrypt(string text, string password)
        {
            var salt = new byte[16];
            new Random(1).NextBytes(salt);
            using (var aes = Aes.Create())
            using (var keys = new Rfc2898DeriveBytes(password, salt, 1000))
            {
                aes.Key = keys.GetBytes(32);
                aes.GenerateIV();
                var plain = Encoding.UTF8.GetBytes(text);
                var cipher = aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length);
                return Convert.ToBase64String(salt.Concat(aes.IV).Concat(cipher).ToArray());
            }
        }

        private static string LoadCache(string fileName)
        {
            LocalCache.FileName = fileName;
            var document = new XmlDocument();
            using (var reader = LocalCache.Load())
                document.Load(reader);
            return document.DocumentElement.OuterXml;
        }

        [Fact]
        public void SharedCache_SavesSettingsAndLoadsTheSharedCopy()
        {
            var shared = LocalCache.SharedCache;
            Assert.False(shared.IsEnabled);
            Assert.False(shared.HasUnsavedChanges);

            var sharedFile = Path.Combine(Home, "shared.enc");
            Assert.True(shared.Create(sharedFile, true));
            Assert.True(shared.HasUnsavedChanges);
            shared.Cancel();
            Assert.False(shared.HasUnsavedChanges);

            shared.Create(sharedFile, true);
            shared.Save();
            Assert.True(shared.IsEnabled);
            Assert.Equal(sharedFile, shared.SharedCachePath);
            Assert.False(shared.HasUnsavedChanges);

            File.WriteAllText(sharedFile, Encrypt("<Cache><Version>1.2.0.0</Version><Name>shared</Name></Cache>", "CACHE_PASSWORD_PLACEHOLDER"));
            var local = Path.Combine(Home, "local.xml");
            File.WriteAllText(local, "<Cache><Version>1.2.0.0</Version><Name>local</Name></Cache>");
            Assert.Contains("<Name>shared</Name>", LoadCache(local));
            Assert.Contains("<Name>shared</Name>", File.ReadAllText(local));

            shared.Create(sharedFile, false);
            shared.Save();
            Assert.False(shared.IsEnabled);
        }

        [Fact]
        public void LocalCache_UpgradesOlderVersions()
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            try
            {
                File.WriteAllText(file, "<Cache><Version>1.0.0.0</Version><Type>Dranetia4600</Type></Cache>");
                Assert.Equal("<Cache><Version>1.2.0.0</Version><Type>Dranetia4x00</Type></Cache>", LoadCache(file));

                File.WriteAllText(file, "<Cache><Version>1.1.0.0</Version></Cache>");
                Assert.Equal("<Cache><Version>1.2.0.0</Version></Cache>", LoadCache(file));

                File.WriteAllText(file, "<Cache><Name>no version</Name></Cache>");
                Assert.Throws<ArgumentNullException>(() => LoadCache(file));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
