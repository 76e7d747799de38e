using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Reflection;

namespace Zenvito.Client.UI.Windows
{
    /// <summary>
    /// Installs a global low-level mouse hook when constructed and removes it in Dispose. Events
    /// come on the thread that installed the hook, which must pump messages.
    /// </summary>
    public class MouseHook : IDisposable
    {
        // Constants from winuser.h
        private const int WH_MOUSE_LL = 14;
        private const int WM_NCMOUSEMOVE = 0xA0;

        private const int WM_NCLBUTTONDOWN = 0xA1;
        private const int WM_NCLBUTTONUP = 0xA2;
        private const int WM_NCLBUTTONDBLCLK = 0xA3;
        private const int WM_NCRBUTTONDOWN = 0xA4;
        private const int WM_NCRBUTTONUP = 0xA5;
        private const int WM_NCRBUTTONDBLCLK = 0xA6;
        private const int WM_NCMBUTTONDOWN = 0xA7;
        private const int WM_NCMBUTTONUP = 0xA8;
        private const int WM_NCMBUTTONDBLCLK = 0xA9;

        private const int WM_NCXBUTTONDOWN = 0xAB;
        private const int WM_NCXBUTTONUP = 0xAC;
        private const int WM_NCXBUTTONDBLCLK = 0xAD;

        private const int WM_MOUSEMOVE = 0x200;
        private const int WM_LBUTTONDOWN = 0x201;
        private const int WM_LBUTTONUP = 0x202;
        private const int WM_LBUTTONDBLCLK = 0x203;
        private const int WM_RBUTTONDOWN = 0x204;
        private const int WM_RBUTTONUP = 0x205;
        private const int WM_RBUTTONDBLCLK = 0x206;
        private const int WM_MBUTTONDOWN = 0x207;
        private const int WM_MBUTTONUP = 0x208;
        private const int WM_MBUTTONDBLCLK = 0x209;
        private const int WM_MOUSEWHEEL = 0x020A;
        private const int WM_XBUTTONDOWN = 0x20B;
        private const int WM_XBUTTONUP = 0x20C;
        private const int WM_XBUTTONDBLCLK = 0x20D;

        // The hook's ID
        private int _mouseHookId;

        // A delegate, which is called each time a message is received
        private Win32HookHandler _mouseHookHandler;

        // Used to determine whether the last hook didn't do anything
        private MouseEventArgs _lastArgs;

        #region Constructor

        // Create the hooks
        public MouseHook()
        {
            // Kept in a field so the delegate stays alive while native code holds a pointer to it.
            // A collected delegate would crash the hook callback.
            _mouseHookHandler = new Win32HookHandler(MouseHookHandler);
            // An all-zero starting point, so the first event differs unless it is a plain move to
            // (0,0).
            _lastArgs = new MouseEventArgs(MouseButtons.None, 0, 0, 0, 0);
            // Start listening on the hooks
            InstallMouseHook();
        }

        #endregion

        #region IDisposable

        public void Dispose()
        {
            UnistallMouseHook();
        }

        #endregion

        // An event raised each time the mouse moves, clicks or scrolls
        public event MouseEventHandler MouseEvent;

        // The delegate for hooks
        private delegate int Win32HookHandler(int nCode, int wParam, IntPtr lParam);

        // User32 methods
        [DllImport("user32.dll")]
        private static extern int CallNextHookEx(int idHook, int nCode, int wParam, IntPtr lParam);
        [DllImport("user32.dll")]
        private static extern int SetWindowsHookEx(int idHook, Win32HookHandler lpfn, IntPtr hInstance, int threadId);
        [DllImport("user32.dll")]
        private static extern bool UnhookWindowsHookEx(int idHook);

        // The data passed to a low-level mouse hook.
        // Unmanaged code uses lowercase so we follow the convention here
        [StructLayout(LayoutKind.Sequential)]
        private struct MSLLHOOKSTRUCT
        {
            public POINT pt;
            public int mouseData;
            public int flags;
            public int time;
            public IntPtr dwExtraInfo;
        }

        [StructLayout(LayoutKind.Sequential)]
        private struct POINT
        {
            public int X;
            public int Y;
        }

        // Translate the mouse message and raise the event if anything changed,
        // then call the next hook
        private int MouseHookHandler(int nCode, int wParam, IntPtr lParam)
        {

            // A negative code must be passed straight to the next hook without being processed.
            if (nCode >= 0)
            {
                MouseButtons b = MouseButtons.None;

                // Only left and right buttons are mapped. Middle and X buttons report None.
                switch (wParam)
                {
                    case WM_LBUTTONDOWN:
                    case WM_LBUTTONUP:
                    case WM_LBUTTONDBLCLK:
                        b = MouseButtons.Left;
                        break;
                    case WM_RBUTTONDOWN:
                    case WM_RBUTTONUP:
                    case WM_RBUTTONDBLCLK:
                        b = MouseButtons.Right;
                        break;
                }

                // Determine the clicks
                int c = 0;
                if (b != MouseButtons.None)
                {
                    // A double-click counts 2 and a release counts 1. A press stays at 0, so a
                    // click is reported when the button is released.
                    if (wParam == WM_LBUTTONDBLCLK || wParam == WM_RBUTTONDBLCLK)
                    {
                        c = 2;
                    }
                    else if (wParam == WM_LBUTTONUP || wParam == WM_RBUTTONUP)
                    {
                        c = 1;
                    }
                }

                MSLLHOOKSTRUCT mouseHookStruct = (MSLLHOOKSTRUCT)Marshal.PtrToStructure(lParam, typeof(MSLLHOOKSTRUCT));
                int delta = 0;
                if (wParam == WM_MOUSEWHEEL)
                {
                    // Only the sign of the wheel data is kept. Each event reports exactly one
                    // notch whatever the real amount.
                    delta = mouseHookStruct.mouseData > 0 ? System.Windows.Forms.SystemInformation.MouseWheelScrollDelta : -System.Windows.Forms.SystemInformation.MouseWheelScrollDelta;
                };
                // Low-level hook coordinates are screen coordinates.
                MouseEventArgs e = new MouseEventArgs(b, c, mouseHookStruct.pt.X, mouseHookStruct.pt.Y, delta);

                // Only raise the event if something different happened
                if (e.X != _lastArgs.X | e.Y != _lastArgs.Y || e.Button != _lastArgs.Button || e.Clicks != _lastArgs.Clicks || e.Delta != _lastArgs.Delta)
                {
                    // Repeated identical messages are dropped. Two identical wheel notches in a
                    // row with no movement raise only one event.
                    _lastArgs = e;
                    OnMouseEvent(e);
                };
            }


            // The call is always passed on, so the hook never swallows input from other
            // applications.
            return CallNextHookEx(_mouseHookId, nCode, wParam, lParam);
        }

        private void OnMouseEvent(MouseEventArgs e)
        {

            // Raise the event if needed
            if (MouseEvent != null)
                MouseEvent(null, e);
        }

        // Install the mouse move hook
        private void InstallMouseHook()
        {
            // The hook's already installed
            if (_mouseHookId != 0)
                return;

            // Thread id 0 with WH_MOUSE_LL makes the hook system-wide.
            _mouseHookId = SetWindowsHookEx(WH_MOUSE_LL, _mouseHookHandler, Marshal.GetHINSTANCE(Assembly.GetExecutingAssembly().GetModules()[0]), 0);
            // If setting the hook fails, throw
            if (_mouseHookId == 0)
                throw new Exception("SetWindowsHookEx failed.");
        }

        private void UnistallMouseHook()
        {

            // Nothing to do here, the hook's not installed
            if (_mouseHookId == 0)
                return;

            // A zero id means no hook is installed, which makes repeated Dispose calls harmless.
            UnhookWindowsHookEx(_mouseHookId);
            _mouseHookId = 0;
        }
    }
}
