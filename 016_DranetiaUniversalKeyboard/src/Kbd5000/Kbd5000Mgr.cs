/*
 * Tracks the keypad, shuttle and joystick pods by product ID, forwards their input events as its
 * own and drives their lights. Construction hooks the UsbSpy insertion event and, when UsbSpy has
 * a window handle, scans for the three pods and lights them; each later insertion repeats that
 * scan after a five-second wait. A rescan replaces the stored device object for a product and
 * moves the event hooks onto it. The static KbdBase.IsKeyboardRemoved flag, shared by all pods,
 * makes KeyboardRemoved and KeyboardInserted alternate.
 */
using System;
using System.Collections.Generic;
using Dranetia.UniversalKeyboard.Win32;

using System.Threading;

namespace Dranetia.UniversalKeyboard.Kbd5000
{
    internal class Kbd5000Mgr
    {
        #region Variables
        /// <summary>
        /// Applied with Thread.Sleep on the thread that delivers UsbSpy's window messages, so that
        /// thread is blocked for the whole wait.
        /// </summary>
        private static readonly TimeSpan KEYBOARD_DELAY = TimeSpan.FromSeconds(5);

        private const int VENDOR_ID = 4970;
        private const int KEYPAD_PRODUCT_ID = 527;
        private const int JOYSTICK_PRODUCT_ID = 528;
        private const int SHUTTLE_PRODUCT_ID = 529;
        #endregion

        #region Properties
        /// <summary>
        /// One device per product ID; entries are added or replaced by CheckDevice and never
        /// removed, so a pod not found on a rescan keeps its earlier entry.
        /// </summary>
        private Dictionary<int, KbdBase> KbdPods { get; set; }

        private IntPtr Hwnd { get; set; }
        #endregion

        #region Event Handling
        public event EventHandler KeyPush;
        public event EventHandler KeyRelease;
        public event EventHandler JoystickMove;
        public event EventHandler KeyboardRemoved;
        public event EventHandler KeyboardInserted;
        #endregion

        #region Constructor        
        public Kbd5000Mgr()
        {
            KbdPods = new Dictionary<int, KbdBase>();
            // Hooked before StartUp so insertions after construction also trigger a rescan; the
            // first read of UsbSpy.Instance also creates its hidden window.
            UsbSpy.Instance.UsbEvent += UsbSpy_UsbEvent;

            StartUp();
        }
        #endregion

        #region Initialization
        private void StartUp()
        {
            Hwnd = UsbSpy.Instance.Handle;

            // A zero handle skips the initial scan; pods are then picked up only by the insertion
            // handler.
            if (Hwnd != IntPtr.Zero)
            {
                Init();
            }
        }

        private void UsbSpy_UsbEvent(object sender, UsbSpy.UsbStatus usbStatus)
        {
            switch (usbStatus)
            {
                case UsbSpy.UsbStatus.Inserted:
                    Thread.Sleep(KEYBOARD_DELAY);
                    Init();
                    break;
                // Removal is not handled here; each device reports it through its own
                // KeyboardRemoved event, which Device_KeyboardRemoved turns into one manager
                // event.
                case UsbSpy.UsbStatus.Removed:
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// The scan must come first, because the light presets go only to pods present in KbdPods.
        /// </summary>
        private void Init()
        {
            CheckAllDevices();
            InitKeyboardLights();
        }
        #endregion

        #region Device Checking
        private void CheckAllDevices()
        {
            CheckDevice(VENDOR_ID, KEYPAD_PRODUCT_ID);
            CheckDevice(VENDOR_ID, SHUTTLE_PRODUCT_ID);
            CheckDevice(VENDOR_ID, JOYSTICK_PRODUCT_ID);
        }

        private void CheckDevice(int vendorId, int productId)
        {
            // Any exception is discarded, so a failure with one product does not stop
            // CheckAllDevices from trying the next.
            try
            {
                KbdBase device = KbdBase.FindSpecifiedDevice(vendorId, productId);

                if (device != null)
                {
                    // Remove events because they will be added back in
                    if (KbdPods.ContainsKey(productId))
                    {
                        // Unhooking the replaced object stops it forwarding events once the new
                        // one is stored.
                        KbdPods[productId].KeyPush -= Device_KeyPush;
                        KbdPods[productId].KeyRelease -= Device_KeyRelease;
                        KbdPods[productId].JoystickMove -= Device_JoystickMove;
                        KbdPods[productId].KeyboardRemoved -= Device_KeyboardRemoved;

                        KbdPods[productId] = device;
                    }
                    else
                    {
                        KbdPods.Add(productId, device);
                    }

                    KbdPods[productId].KeyPush += Device_KeyPush;
                    KbdPods[productId].KeyRelease += Device_KeyRelease;
                    KbdPods[productId].JoystickMove += Device_JoystickMove;
                    KbdPods[productId].KeyboardRemoved += Device_KeyboardRemoved;

                    // The flag is static and shared by all pods: after a removal, the first pod
                    // found on the next scan clears it and raises KeyboardInserted once with null
                    // event data; the other pods raise nothing.
                    if (KbdBase.IsKeyboardRemoved == true)
                    {
                        KbdBase.IsKeyboardRemoved = false; 
                        Raise(KeyboardInserted, null);
                    }
                }
            }
            catch (Exception)
            { }
        }

        private void Device_KeyboardRemoved(object sender, EventArgs e)
        {
            // Example: keypad and shuttle both report removal; the keypad sets the flag and raises
            // KeyboardRemoved, and the shuttle finds it set and raises nothing.
            if (KbdBase.IsKeyboardRemoved == false)
            {
                KbdBase.IsKeyboardRemoved = true;
                Raise(KeyboardRemoved, e);
            }
        }
        #endregion

        #region Event Methods
        private void Device_JoystickMove(object sender, EventArgs e)
        {
            Raise(JoystickMove, e);
        }

        private void Device_KeyRelease(object sender, EventArgs e)
        {
            Raise(KeyRelease, e);
        }

        private void Device_KeyPush(object sender, EventArgs e)
        {
            Raise(KeyPush, e);
        }
        #endregion

        #region Control Methods
        private void InitKeyboardLights()
        {
            // Note - this can be a long operation if we do multiple keyboard updates
            // if the device has been unplugged.
            byte[] buffer = null;

            // Light the joystick
            buffer = KbdControls.CreateOutputReport(KbdControls.Preset.JoyStickLightsOn);
            SendPreset(buffer, JOYSTICK_PRODUCT_ID);

            // Light the keypad
            buffer = KbdControls.CreateOutputReport(KbdControls.Preset.KeyPadLightsOn);
            SendPreset(buffer, KEYPAD_PRODUCT_ID);

            // Light the shuttle
            buffer = KbdControls.CreateOutputReport(KbdControls.Preset.ShuttleLightsOn);
            SendPreset(buffer, SHUTTLE_PRODUCT_ID);

            // Because of a defect where the shuttle lights are just dark yellow and not blinking, we turn off the
            // joystick iris and focus, which sets the shuttle which should blink.
            buffer = KbdControls.CreateOutputReport(KbdControls.Preset.JoyIrisFocusLightsOff);
            SendPreset(buffer, JOYSTICK_PRODUCT_ID);
        }

        /// <summary>
        /// Public counterpart to InitKeyboardLights that sends LightsOff to each stored pod.
        /// </summary>
        public void StopKeyboardLights()
        {
            byte[] buffer = null;

            // Clear all lights
            buffer = KbdControls.CreateOutputReport(KbdControls.Preset.LightsOff);
            SendPreset(buffer, JOYSTICK_PRODUCT_ID);

            buffer = KbdControls.CreateOutputReport(KbdControls.Preset.LightsOff);
            SendPreset(buffer, KEYPAD_PRODUCT_ID);

            buffer = KbdControls.CreateOutputReport(KbdControls.Preset.LightsOff);
            SendPreset(buffer, SHUTTLE_PRODUCT_ID);
        }

        private void SendPreset(byte[] buffer, int productId)
        {
            try
            {
                KbdBase device;
                // TryGetValue leaves device null for a product never found, so that pod is skipped
                // without error; exceptions from SendBuffer are discarded as well.
                KbdPods.TryGetValue(productId, out device);

                if (device != null)
                {
                    device.SendBuffer(buffer);
                }
            }
            catch (Exception)
            { }
        }
        #endregion

        #region Event Handling
        /// <summary>
        ///Fire an event if its handler is not null.
        /// </summary>
        private void Raise(EventHandler handler, EventArgs args)
        {
            if (handler != null)
            {
                // The sender passed on is this manager, not the originating device; the device's
                // event data is forwarded unchanged.
                handler(this, args);
            }
        }
        #endregion
    }
}
