/*
 * Exception type for HID device failures, with helpers that build the message with or without the
 * last Win32 error code.
 */
#region using
using System;
using System.Runtime.InteropServices;
#endregion

namespace Dranetia.UniversalKeyboard.Win32
{
    /// <summary>
    /// Exception for the HIDDevice class.
    /// </summary>
    internal class HIDDeviceException : ApplicationException
    {
        public HIDDeviceException(string strMessage)
            : base(strMessage)
        {
        }

        static public HIDDeviceException GenerateWithWinError(string strMessage)
        {
            // The error is read when this runs, so call it straight after the failing call; error
            // 5 prints as WinEr:00000005.
            return (new HIDDeviceException(String.Format("Msg:{0} WinEr:{1:X8}", strMessage, Marshal.GetLastWin32Error())));
        }

        static public HIDDeviceException GenerateError(string strMessage)
        {
            return (new HIDDeviceException(String.Format("Msg:{0}", strMessage)));
        }
    }
}
