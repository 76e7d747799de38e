using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using HidSharp;

namespace Dranetia.UniversalKeyboard.Kbd5000
{
    /// <summary>
    /// One unit of the control keyboard (keypad, joystick or shuttle), opened as a HID device. A
    /// background reader compares each input report with the one before it: a byte that turns
    /// non-zero is a key push and one that turns zero a key release, and any change on the joystick
    /// unit is a joystick move; each is raised with a KbdEventArgs. A failed read means the unit was
    /// unplugged. A unit is opened once: finding it again while it is open gives the same object.
    /// </summary>
    internal class KbdBase
    {
        private const int JOYSTICK_PRODUCT_ID = 528;

        /// <summary>The units that are open, by vendor and product ID.</summary>
        private static readonly Dictionary<Tuple<int, int>, KbdBase> OpenUnits = new Dictionary<Tuple<int, int>, KbdBase>();

        private readonly HidDevice _device;
        private readonly HidStream _stream;
        private readonly Thread _reader;

        public event EventHandler KeyPush;
        public event EventHandler KeyRelease;
        public event EventHandler JoystickMove;
        public event EventHandler KeyboardRemoved;

        /// <summary>
        /// Shared by every unit: set once a unit is reported removed, cleared when one is found again.
        /// </summary>
        public static bool IsKeyboardRemoved { get; set; }

        private KbdBase(HidDevice device, HidStream stream)
        {
            _device = device;
            _stream = stream;
            _reader = new Thread(ReadReports) { IsBackground = true, Name = "Kbd5000 " + device.ProductID };
            _reader.Start();
        }

        /// <summary>
        /// The attached unit with the given vendor and product ID, opened; null when none is attached
        /// or it can't be opened.
        /// </summary>
        public static KbdBase FindSpecifiedDevice(int vendorId, int productId)
        {
            var key = Tuple.Create(vendorId, productId);
            lock (OpenUnits)
            {
                KbdBase unit;
                if (OpenUnits.TryGetValue(key, out unit))
                    return unit;
                foreach (var device in DeviceList.Local.GetHidDevices(vendorId, productId))
                {
                    HidStream stream;
                    if (device.TryOpen(out stream))
                        return OpenUnits[key] = new KbdBase(device, stream);
                }
            }
            return null;
        }

        /// <summary>
        /// Writes an output report, padded with zeros or cut to the unit's report length.
        /// </summary>
        public void SendBuffer(byte[] buffer)
        {
            var report = new byte[_device.GetMaxOutputReportLength()];
            Array.Copy(buffer, report, Math.Min(buffer.Length, report.Length));
            _stream.Write(report);
        }

        private void ReadReports()
        {
            var previous = new byte[_device.GetMaxInputReportLength()];
            var report = new byte[previous.Length];
            _stream.ReadTimeout = Timeout.Infinite;
            try
            {
                while (true)
                {
                    int count = _stream.Read(report, 0, report.Length);
                    if (_device.ProductID == JOYSTICK_PRODUCT_ID)
                    {
                        if (!report.Take(count).SequenceEqual(previous.Take(count)))
                            Raise(JoystickMove, new KbdEventArgs(_device.ProductID, 0, 0, report.Skip(1).Take(count - 1).ToArray()));
                    }
                    else
                    {
                        // Byte 0 is the report ID.
                        for (int i = 1; i < count; i++)
                        {
                            if (previous[i] == 0 && report[i] != 0)
                                Raise(KeyPush, new KbdEventArgs(_device.ProductID, i, report[i], null));
                            else if (previous[i] != 0 && report[i] == 0)
                                Raise(KeyRelease, new KbdEventArgs(_device.ProductID, i, previous[i], null));
                        }
                    }
                    Array.Copy(report, previous, count);
                }
            }
            catch (IOException)
            {
                _stream.Dispose();
                Removed();
            }
            catch (ObjectDisposedException)
            {
                Removed();
            }
        }

        private void Removed()
        {
            lock (OpenUnits)
                OpenUnits.Remove(Tuple.Create(_device.VendorID, _device.ProductID));
            Raise(KeyboardRemoved, EventArgs.Empty);
        }

        private void Raise(EventHandler handler, EventArgs args)
        {
            if (handler != null)
                handler(this, args);
        }
    }
}
