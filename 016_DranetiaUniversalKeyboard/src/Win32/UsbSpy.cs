/*
 * A hidden, borderless window that turns Windows device-change messages into UsbEvent
 * notifications. The single instance creates its handle on first access, and handle creation
 * registers the window for device notifications; WndProc then raises Inserted on arrival and
 * Removed on completed removal. Handlers run on the thread that owns the window.
 */
#region Using

using System;
using System.Windows.Forms;
using System.ComponentModel;

#endregion

namespace Dranetia.UniversalKeyboard.Win32
{
    /// <summary>
    /// Represents a class that will fire Usb events.
    /// </summary>
    internal class UsbSpy : Form
    {
        #region Enums

        public enum UsbStatus
        {
            Inserted = 0,
            Removed = 1
        }

        #endregion

        #region Delegates

        public delegate void UsbHandler(object sender, UsbStatus usbStatus);

        #endregion

        #region Events

        public event UsbHandler UsbEvent = null;

        #endregion

        #region Constructor

        private UsbSpy()
        {
            InitializeComponent();
        }

        #endregion

        #region Properties

        private static UsbSpy _instance;

        /// <summary>
        /// Gets an instance of the UsbSpy (Singleton).
        /// </summary>
        public static UsbSpy Instance
        {
            get
            {
                // CreateHandle gives the form a window handle without showing it, which lets
                // WndProc receive messages and runs OnHandleCreated.
                if (_instance == null )
                {
                    _instance = new UsbSpy();
                    _instance.CreateHandle();
                }
                return _instance; 
            }
        }

        #endregion

        #region Methods

        private void FireUsbEvent(UsbStatus usbStatus)
        {
            if ( UsbEvent != null )
            {
                UsbEvent(this, usbStatus);
            }
        }

        #endregion

        #region Protected Methods

        protected override void WndProc(ref Message m)
        {
            const int WM_DEVICECHANGE = 0x219;
            const int DBT_DEVICEARRIVAL = 0x8000;
            const int DBT_DEVICEREMOVECOMPLETE = 0x8004;

            if ( m.Msg == WM_DEVICECHANGE )
            {
                // For WM_DEVICECHANGE the WParam carries the event type; types other than arrival
                // and completed removal are ignored.
                switch (m.WParam.ToInt32())
                {
                    case DBT_DEVICEARRIVAL:
                        FireUsbEvent(UsbStatus.Inserted);
                        break;
                    case DBT_DEVICEREMOVECOMPLETE:
                        FireUsbEvent(UsbStatus.Removed);
                        break;
                    default:
                        break;
                }
            }
            // Every message, device changes included, still goes on to the base Form handling.
            base.WndProc(ref m);
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            IntPtr handle = Handle;
            if (handle != (IntPtr) 0 && handle != IntPtr.Zero)
            {
                // Registration sits here because it needs the handle, which exists once this
                // override runs.
                Platform.RegisterForUsbEvents(handle, Platform.HIDGuid);
            }
            base.OnHandleCreated(e);
        }


        protected override void Dispose(bool disposing)
        {
            if( disposing )
            {
                if( components != null )
                    components.Dispose();
            }
            base.Dispose( disposing );
        }
        #endregion

        #region Private
        private Container components = null;


        /// <summary>
        /// No border, no taskbar button and no icon keep the window out of sight; the class itself
        /// never shows it.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            //
            // UsbSpy
            //
            this.AutoScaleDimensions = new  System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new  System.Drawing.Size(292, 273);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UsbSpy";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "UsbSpy";
            this.ResumeLayout(false);

        }
        #endregion
    }
}
