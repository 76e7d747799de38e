using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Dranetia.UniversalKeyboard.Kbd5000;
using HidSharp;
using Xunit;

namespace Suite.Tests
{
    public class UniversalKeyboardTests
    {
        // A keypad on the USB bus that is not here: its input reports are handed in by the test.
        private sealed class Keypad : HidDevice
        {
            public readonly BlockingCollection<byte[]> Reports = new BlockingCollection<byte[]>();
            public readonly List<byte[]> Written = new List<byte[]>();
            public int Opened;

            public override int ProductID { get { return 527; } }
            public override int VendorID { get { return 4970; } }
            public override int ReleaseNumberBcd { get { return 0; } }
            public override string DevicePath { get { return "keypad"; } }
            public override int GetMaxInputReportLength() { return 4; }
            public override int GetMaxOutputReportLength() { return 8; }
            public override int GetMaxFeatureReportLength() { return 0; }
            public override string GetFileSystemName() { return DevicePath; }
            public override bool HasImplementationDetail(Guid detail) { return false; }

            protected override DeviceStream OpenDeviceDirectly(OpenConfiguration configuration)
            {
                Opened++;
                return new Stream(this);
            }

            private sealed class Stream : HidStream
            {
                private readonly Keypad _keypad;
                public Stream(Keypad keypad) : base(keypad) { _keypad = keypad; }
                public override int ReadTimeout { get; set; }
                public override int WriteTimeout { get; set; }
                public override void GetFeature(byte[] buffer, int offset, int count) { }
                public override void SetFeature(byte[] buffer, int offset, int count) { }

                public override int Read(byte[] buffer, int offset, int count)
                {
                    var report = _keypad.Reports.Take();
                    if (report.Length == 0)
                        throw new IOException("unplugged");
                    Array.Copy(report, 0, buffer, offset, report.Length);
                    return report.Length;
                }

                public override void Write(byte[] buffer, int offset, int count)
                {
                    _keypad.Written.Add(buffer);
                }
            }
        }

        private sealed class Bus : DeviceList
        {
            private readonly Device[] _devices;
            public Bus(params Device[] devices) { _devices = devices; }
            public override IEnumerable<Device> GetAllDevices() { return _devices; }
            public override bool AreDriversBeingInstalled { get { return false; } }
        }

        [Fact]
        public void Manager_HandsOnWhichKeyAUnitReports()
        {
            Assert.Null(KbdBase.FindSpecifiedDevice(4970, 527));

            var keypad = new Keypad();
            var local = typeof(DeviceList).GetField("<Local>k__BackingField", BindingFlags.NonPublic | BindingFlags.Static);
            var machine = local.GetValue(null);
            local.SetValue(null, new Bus(keypad));
            try
            {
                var manager = new Kbd5000Mgr();
                var events = new BlockingCollection<Tuple<string, EventArgs>>();
                manager.KeyPush += (s, e) => events.Add(Tuple.Create("push", e));
                manager.KeyRelease += (s, e) => events.Add(Tuple.Create("release", e));
                manager.KeyboardRemoved += (s, e) => events.Add(Tuple.Create("removed", e));

                // The unit is open once, however often it is looked for.
                Assert.Same(KbdBase.FindSpecifiedDevice(4970, 527), KbdBase.FindSpecifiedDevice(4970, 527));
                Assert.Equal(1, keypad.Opened);

                keypad.Reports.Add(new byte[] { 1, 0, 0, 0 });
                keypad.Reports.Add(new byte[] { 1, 0, 9, 0 });
                keypad.Reports.Add(new byte[] { 1, 0, 0, 0 });
                foreach (var expected in new[] { "push", "release" })
                {
                    Tuple<string, EventArgs> raised;
                    Assert.True(events.TryTake(out raised, 5000));
                    Assert.Equal(expected, raised.Item1);
                    var key = Assert.IsType<KbdEventArgs>(raised.Item2);
                    Assert.Equal(527, key.ProductId);
                    Assert.Equal(2, key.KeyIndex);
                    Assert.Equal(9, key.KeyValue);
                }

                manager.StopKeyboardLights();
                Assert.Equal(8, keypad.Written[keypad.Written.Count - 1].Length);

                keypad.Reports.Add(new byte[0]);
                Tuple<string, EventArgs> removed;
                Assert.True(events.TryTake(out removed, 5000));
                Assert.Equal("removed", removed.Item1);
            }
            finally
            {
                local.SetValue(null, machine);
            }
        }
    }
}
