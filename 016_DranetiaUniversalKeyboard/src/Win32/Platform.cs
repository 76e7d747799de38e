#region using
using System;
using System.Runtime.InteropServices;
#endregion

namespace Dranetia.UniversalKeyboard.Win32
{
    /// <summary>
    /// Windows device notification: asks Windows to send a window WM_DEVICECHANGE for the arrival
    /// and removal of devices of a class.
    /// </summary>
    internal static class Platform
    {
        private const int DEVICE_NOTIFY_WINDOW_HANDLE = 0;
        private const int DBT_DEVTYP_DEVICEINTERFACE = 5;

        /// <summary>
        /// The device interface class of HID devices.
        /// </summary>
        public static readonly Guid HIDGuid = new Guid("4D1E55B2-F16F-11CF-88CB-001111000030");

        [StructLayout(LayoutKind.Sequential)]
        private struct DEV_BROADCAST_DEVICEINTERFACE
        {
            public int dbcc_size;
            public int dbcc_devicetype;
            public int dbcc_reserved;
            public Guid dbcc_classguid;
            public short dbcc_name;
        }

        [DllImport("user32.dll", SetLastError = true)]
        private static extern IntPtr RegisterDeviceNotification(IntPtr hRecipient, ref DEV_BROADCAST_DEVICEINTERFACE notificationFilter, int flags);

        /// <summary>
        /// Registers the window for the class's device events; IntPtr.Zero when that fails. Where
        /// Windows' user32 is not there (Mono), no events come.
        /// </summary>
        public static IntPtr RegisterForUsbEvents(IntPtr hWnd, Guid classGuid)
        {
            var filter = new DEV_BROADCAST_DEVICEINTERFACE();
            filter.dbcc_size = Marshal.SizeOf(filter);
            filter.dbcc_devicetype = DBT_DEVTYP_DEVICEINTERFACE;
            filter.dbcc_classguid = classGuid;
            try
            {
                return RegisterDeviceNotification(hWnd, ref filter, DEVICE_NOTIFY_WINDOW_HANDLE);
            }
            catch (DllNotFoundException)
            {
                return IntPtr.Zero;
            }
            catch (EntryPointNotFoundException)
            {
                return IntPtr.Zero;
            }
        }
    }
}
