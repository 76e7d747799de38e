namespace Zenvito.Client.Sources.UI
{
    using System;
    using System.Windows;
    using System.Windows.Forms.Integration;
    using System.Windows.Input;
    using System.ComponentModel;
    using System.Runtime.ConstrainedExecution;
    using System.Runtime.InteropServices;
    using Microsoft.Win32.SafeHandles;

    using Zenvito.Client.UI.Windows;

    /// <summary>
    /// Hosts a Windows Forms UserControl within an Avalon UserControl.
    /// </summary>
    public class WindowsFormsHoster : WindowsFormsHost
    {
        /// <summary>
        /// The <see cref="WindowsFormsHoster.PreviewMouseDoubleClickEvent "/> routed event.
        /// </summary>
        public static RoutedEvent PreviewMouseDoubleClickEvent = System.Windows.Controls.Control.PreviewMouseDoubleClickEvent.AddOwner(typeof(WindowsFormsHoster));

        /// <summary>
        /// The <see cref="WindowsFormsHoster.MouseDoubleClickEvent "/> routed event.
        /// </summary>
        public static RoutedEvent MouseDoubleClickEvent = System.Windows.Controls.Control.MouseDoubleClickEvent.AddOwner(typeof(WindowsFormsHoster));

        /// <summary>
        /// Provides a safe handle for a device content.
        /// </summary>
        private sealed class DCSafeHandle : SafeHandleZeroOrMinusOneIsInvalid
        {
            #region Constructors
            /// <summary>
            /// Initializes a new instance of the <see cref="T:DCSafeHandle"/> class.
            /// </summary>
            private DCSafeHandle()
                : base(true)
            {
            }

            #endregion

            #region SafeHandleZeroOrMinusOneIsInvalid overrides
            /// <summary>
            /// Performs the handle release.
            /// </summary>
            /// <returns>Returns true when handle is released.</returns>
            protected override bool ReleaseHandle()
            {
                // Returning false here lets the runtime treat the release as failed. The handle
                // comes only from CreateDC, so DeleteDC is the matching release call.
                return NativeMethods.DeleteDC(this.handle);
            }

            #endregion
        }

        /// <summary>
        /// Provides WPF event information about a mouse event.
        /// </summary>
        internal class WindowsFormsMouseEventArgs : MouseEventArgs
        {
            /// <summary>
            /// The mouse coordinate in Device Independant Units.
            /// </summary>
            private readonly Point _point;

            #region Constructors
            /// <summary>
            /// Initializes a new instance of the <see cref="T:WindowsFormsMouseEventArgs"/> class.
            /// </summary>
            /// <param name="e">The <see cref="T:System.Windows.Forms.MouseEventArgs"/> instance containing the event data.</param>
            public WindowsFormsMouseEventArgs(System.Windows.Forms.MouseEventArgs e)
                : base(Mouse.PrimaryDevice, WindowsFormsHoster.InputTimeStamp)
            {
                // The point is taken straight from the Windows Forms pixel coordinates and is not
                // divided by the DPI scale. At 144 DPI a click 150 pixels in is reported as 150,
                // not 100.
                this._point = new Point(e.X, e.Y);
            }

            #endregion

            #region Properties
            /// <summary>
            /// Gets the mouse coordinate in Device Independant Units.
            /// </summary>
            public Point Location
            {
                get {return this._point;}
            }

            #endregion

            #region Methods
            /// <summary>
            /// Returns the absolute position of the mouse pointer using the referenced 
            /// element as a point of origin.
            /// </summary>
            /// <param name="relativeTo">Input element the mouse is relative to.</param>
            /// <returns>The mouse coordinate of the event.</returns>
            public Point GetPosition(IInputElement relativeTo)
            {
                // relativeTo is ignored. The position is always in the child control's own client
                // coordinates, so callers needing another origin must convert it themselves.
                return this.Location;
            }

            #endregion
        }

        /// <summary>
        /// Provides WPF event information about a mouse button.
        /// </summary>
        internal class WindowsFormsMouseButtonEventArgs : MouseButtonEventArgs
        {
            /// <summary>
            /// The mouse coordinate in Device Independant Units.
            /// </summary>
            private readonly Point _point;

            /// <summary>
            /// Multi-click indicator for the up and down requests.
            /// </summary>
            private readonly int _count;

            #region Constructors
            /// <summary>
            /// Initializes a new instance of the <see cref="T:WindowsFormsMouseButtonEventArgs"/> class.
            /// </summary>
            /// <param name="e">The <see cref="T:System.Windows.Forms.MouseEventArgs"/> instance containing the event data.</param>
            public WindowsFormsMouseButtonEventArgs(System.Windows.Forms.MouseEventArgs e)
                : base(Mouse.PrimaryDevice, WindowsFormsHoster.InputTimeStamp, WindowsFormsHoster.Translate(e.Button))
            {
                // As with the move arguments, this is the raw pixel position of the child control,
                // not converted to device-independent units.
                this._point = new Point(e.X, e.Y);
                // Clicks comes from Windows Forms: 1 for a single press and 2 for the second press
                // of a double-click. Control_MouseDown reads e.Clicks directly rather than this
                // copy.
                this._count = e.Clicks;
            }

            #endregion

            #region Properties
            /// <summary>
            /// Gets the mouse coordinate in Device Independant Units.
            /// </summary>
            public Point Location
            {
                get {return this._point;}
            }

            /// <summary>
            /// Gets multi-click indicator for the up and down requests.
            /// </summary>
            public int ClickCount
            {
                get {return this._count;}
            }

            #endregion

            #region Methods
            /// <summary>
            /// Returns the location of the mouse pointer using the referenced 
            /// element as a point of origin.
            /// </summary>
            /// <param name="relativeTo">Input element the mouse is relative to.</param>
            /// <returns>
            /// Point that contains the current mouse position relative to the 
            /// upper-left corner of the specified <paramref name="relativeTo"/>.
            /// </returns>
            public Point GetPosition(IInputElement relativeTo)
            {
                // relativeTo is ignored, so the result is the same for any element passed in.
                return this.Location;
            }

            #endregion
        }

        /// <summary>
        /// Provides helper properties and methods for interop with GDI32.DLL.
        /// </summary>
        private static class NativeMethods
        {
            #region Methods
            /// <summary>
            /// The CreateDC function creates a device context (DC) for a device using 
            /// the specified name.
            /// </summary>
            /// <param name="lpszDriver">
            /// Pointer to a null-terminated string that specifies either DISPLAY or the 
            /// name of a specific display device. 
            /// 
            /// The DISPLAY string is valid only for display DCs, such as those created by 
            /// the function. It is not valid for printer DCs, for example, created by 
            /// CreateDC or c Printing and Print Spooling Functions
            /// </param>
            /// <returns>
            /// If the function succeeds, the return value is the handle to a DC for the 
            /// specified device. 
            /// 
            /// If the function fails, the return value is zero. 
            /// </returns>
            [DllImport("gdi32.dll", EntryPoint = "CreateDC", CharSet = CharSet.Auto)]
            private static extern DCSafeHandle IntCreateDC(string lpszDriver, string lpszDeviceName,
                string lpszOutput, IntPtr devMode);

            /// <summary>
            /// The CreateDC function creates a device context (DC) for a device using 
            /// the specified name. Wraps the <see cref="IntCreateDC"/> method.
            /// </summary>
            /// <param name="lpszDriver">
            /// Pointer to a null-terminated string that specifies either DISPLAY or the 
            /// name of a specific display device. 
            /// 
            /// The DISPLAY string is valid only for display DCs, such as those created by 
            /// the function. It is not valid for printer DCs, for example, created by 
            /// CreateDC or c Printing and Print Spooling Functions
            /// </param>
            /// <returns>
            /// If the function succeeds, the return value is the handle to a DC for the 
            /// specified device. 
            /// 
            /// If the function fails, the return value is zero. 
            /// </returns>
            public static DCSafeHandle CreateDC(string lpszDriver)
            {
                // Only the driver name is passed. Device name, output and DEVMODE are left null so
                // the DC covers the whole display named by lpszDriver.
                return IntCreateDC(lpszDriver, null, null, IntPtr.Zero);
            }

            /// <summary>
            /// The DeleteDC function deletes the specified device context (DC). 
            /// </summary>
            /// <param name="hDC">
            /// Handle to the device context. 
            /// </param>
            /// <returns>
            /// If the function succeeds, the return value is nonzero. 
            ///
            ///If the function fails, the return value is zero. 
            /// </returns>
            [DllImport("gdi32.dll", ExactSpelling = true, CharSet = CharSet.Auto),
                ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
            public static extern bool DeleteDC(IntPtr hDC);

            /// <summary>
            /// The GetDeviceCaps function retrieves device-specific information about a 
            /// specified device. 
            /// </summary>
            /// <param name="hDC">
            /// Handle to the DC. 
            /// </param>
            /// <param name="nIndex">
            /// Specifies the item to return. See Source for the 
            /// possible values. 
            /// </param>
            /// <returns>
            /// The return value specifies the value of the desired item.
            /// </returns>
            [DllImport("gdi32.dll", ExactSpelling = true, CharSet = CharSet.Auto)]
            public static extern int GetDeviceCaps(DCSafeHandle hDC, int nIndex);

            #endregion
        }

        /// <summary>
        /// The cached DPI scale of the display.
        /// </summary>
        private static Vector _dpiScale = new Vector(0, 0);

        /// <summary>
        /// The party responsible for advising the WindowsFormsHoster when drag
        /// sources, drag targets and drop targets occur within the child control.
        /// </summary>
        private IDragDropAdvisor _dragDropHandler;

        /// <summary>
        /// The element within the WindowsFormsHoster to treat as the DataObject
        /// of the drag drop event.  If this value is not set the WindowsFormsHoster 
        /// is used as the data object.
        /// </summary>
        private DependencyObject _dragDropSource;

        /// <summary>
        /// A flag to store whether or not the client is a valid drag. drop source.
        /// </summary>
        private bool _isDragSource = true;

        /// <summary>
        /// This is used to pick up rough drag detection (movements greater than 1 pixel).
        /// </summary>
        private Rect _dragRect = Rect.Empty;

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="T:WindowsFormsHoster"/> class.
        /// </summary>
        public WindowsFormsHoster()
        {
            // The event is subscribed for the hoster's whole lifetime, so every later Child
            // assignment attaches and detaches the forwarding handlers.
            ChildChanged += OnChildChanged;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets or sets a advisor to notify when client drag drop events occur.
        /// </summary>
        public IDragDropAdvisor DragDropAdvisor
        {
            get {return this._dragDropHandler;}
            set
            {
                // Drag events are wired only on the null to non-null transition and unwired only
                // on the change to null. Swapping one advisor for another leaves the existing
                // wiring in place, because the handlers read the current advisor at event time.
                if (!object.ReferenceEquals(this.DragDropAdvisor, value))
                {
                    var prev = this._dragDropHandler;
                    this._dragDropHandler = value;
                    if ((prev == null) && (value != null))
                    {
                        AttachDragEvents(Child);
                    }
                    else if (value == null)
                    {
                        DetachDragEvent(Child);
                    }
                }
            }
        }

        /// <summary>
        /// Gets or sets the element used as the data of a drag drop operation.
        /// </summary>
        /// <value>The drag drop source, or this hoster when none is set.</value>
        public DependencyObject DragDropSource
        {
            // Falling back to this hoster means a drag always carries some data object, even when
            // no source element was set.
            get {return (this._dragDropSource == null ? this : this._dragDropSource);}
            set {this._dragDropSource = value;}
        }

        /// <summary>
        /// Gets or sets a value indicating whether client should raise up signals.
        /// </summary>
        public bool IsDragSource
        {
            get {return this._isDragSource;}
            set {this._isDragSource = value;}
        }

        /// <summary>
        /// Gets the time stamp for forwarded input events.
        /// </summary>
        private static int InputTimeStamp
        {
            // The tick count is shifted right by 16 and masked to 31 bits, so the value is never
            // negative. It counts in units of 65536 ticks, about 6.5 ms, and wraps instead of
            // overflowing the int.
            get {return (int)((DateTime.UtcNow.Ticks >> 16) & 0x7FFFFFFFL);}
        }

        #endregion

        #region Methods
        /// <summary>
        /// Returns the <see cref="T:System.Windows.Size"/> that this element determines it 
        /// requires during layout, based on the <paramref name="constraint"/> size.
        /// </summary>
        /// <param name="constraint">
        /// An upper limit <see cref="T:System.Windows.Size"/> that should not be exceeded.
        /// </param>
        /// <returns>
        /// A <see cref="T:System.Windows.Size"/> that represents the desired size of the element.
        /// </returns>
        protected override Size MeasureOverride(Size constraint)
        {
            // Start from zero so an unbounded dimension asks for no space. Without this, an
            // infinite constraint would end up as the desired size, which WPF layout rejects.
            var size = new Size();
            
            // Defines the maximum width available
            if (!(double.IsPositiveInfinity(constraint.Width) || double.IsNaN(constraint.Width)))
            {
                // Under a finite constraint the hoster claims all of it, whatever size the child
                // prefers.
                size.Width = Math.Max(size.Width, constraint.Width);
            }

            // Defines the maximum height available
            if (!(double.IsPositiveInfinity(constraint.Height) || double.IsNaN(constraint.Height)))
            {
                size.Height = Math.Max(size.Height, constraint.Height);
            }
            
            return size;
        }

        /// <summary>
        /// When implemented in a derived class, positions child elements and 
        /// determines a size for a <see cref="T:UserControl"/> derived class.
        /// </summary>
        /// <param name="finalSize">
        /// The final area within the parent that this object should use to 
        /// arrange itself and its children.
        /// </param>
        /// <returns>
        /// The actual size that is used after the element is arranged in layout.
        /// </returns>
        protected override Size ArrangeOverride(Size finalSize)
        {
            // WPF hands over sizes in device-independent units, but the Windows Forms child is
            // sized in pixels.
            var child = Child;
            if (child != null)
            {
                // Account for unfriendly DPI settings
                var adjusted = new Size(
                    Math.Max(finalSize.Width, 0) * WindowsFormsHoster.DpiScale.X,
                    Math.Max(finalSize.Height, 0) * WindowsFormsHoster.DpiScale.Y);
                // Each dimension is multiplied by the DPI scale and then truncated. At 120 DPI,
                // with a scale of 1.25, a final width of 201 becomes 251.25 and then 251 pixels.
                // Negative sizes are clamped to 0 first.
                child.Size = new System.Drawing.Size((int)adjusted.Width, (int)adjusted.Height);
            }
            
            return finalSize;
        }

        /// <summary>
        /// Releases the resources used by the <see cref="T:UserControl"/>.
        /// </summary>
        /// <param name="disposing">
        /// <c>true</c> to release both managed and unmanaged resources; 
        /// <c>false</c> to release only unmanaged resources.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // Handlers are unhooked only on explicit disposal. The child object is still reachable
            // then, whereas during finalization it may already be gone.
            if (disposing)
            {
                // Child is still set at this point, because OnChildChanged throws if it is cleared
                // beforehand.
                var child = Child;
                DetachMouseEvent(child);
                DetachDragEvent(child);
            }
            
            // Call the base dispose member (for unmanaged resources)
            base.Dispose(disposing);
        }

        /// <summary>
        /// Called when [child changed].
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="T:System.Windows.Forms.Integration.ChildChangedEventArgs"/> instance containing the event data.</param>
        private void OnChildChanged(object sender, ChildChangedEventArgs e)
        {
            // Clearing Child while a previous one existed is rejected outright. The only path that
            // detaches a child is disposing the hoster.
            if ((e.PreviousChild != null) && (Child == null))
            {
                throw new Exception("Unsetting Child before Dispose leaks USER_OBJECT!");
            }
            // Handlers come off the previous child first, so a control that is replaced no longer
            // forwards input to this hoster.
            DetachMouseEvent(e.PreviousChild as System.Windows.Forms.Control);
            DetachDragEvent(e.PreviousChild as System.Windows.Forms.Control);
            if (Child != null)
            {
                // create handle before attach events
                // to overcome bug creating handle with attached events.
                var temp = Child.Handle;
                AttachMouseEvents(Child);
                // Drag handlers are added only while an advisor is set, which matches the rule
                // kept by the DragDropAdvisor setter.
                if (DragDropAdvisor != null)
                {
                    AttachDragEvents(Child);
                }
            }
        }

        /// <summary>
        /// Attaches the mouse events.
        /// </summary>
        /// <param name="ctl">The CTL.</param>
        private void AttachMouseEvents(System.Windows.Forms.Control ctl)
        {
            if (ctl == null)
            {
                return;
            }

            ctl.MouseDown += Control_MouseDown;
            ctl.MouseUp += Control_MouseUp;
            ctl.MouseMove += Control_MouseMove;
        }

        /// <summary>
        /// Detaches the mouse events.
        /// </summary>
        /// <param name="ctl">The CTL.</param>
        private void DetachMouseEvent(System.Windows.Forms.Control ctl)
        {
            if (ctl == null)
            {
                return;
            }

            ctl.MouseDown -= Control_MouseDown;
            ctl.MouseUp -= Control_MouseUp;
            ctl.MouseMove -= Control_MouseMove;
            // Releasing capture stops a detached control from keeping the mouse after a drag
            // rectangle was armed.
            ctl.Capture = false;
        }

        /// <summary>
        /// Attaches the drag events.
        /// </summary>
        /// <param name="ctl">The CTL.</param>
        private void AttachDragEvents(System.Windows.Forms.Control ctl)
        {
            if (ctl == null)
            {
                return;
            }

            // AllowDrop is switched on together with the handlers, so the child accepts drops only
            // while an advisor is present.
            ctl.AllowDrop = true;
            ctl.Resize += Control_Resize;
            ctl.DragOver += Control_DragOver;
            ctl.DragDrop += Control_DragDrop;
        }

        /// <summary>
        /// Detaches the drag event.
        /// </summary>
        /// <param name="ctl">The CTL.</param>
        private void DetachDragEvent(System.Windows.Forms.Control ctl)
        {
            if (ctl == null)
            {
                return;
            }

            // AllowDrop is turned off as well, so a detached child stops accepting drops instead
            // of silently ignoring them.
            ctl.AllowDrop = false;
            ctl.Resize -= Control_Resize;
            ctl.DragOver -= Control_DragOver;
            ctl.DragDrop -= Control_DragDrop;
        }

        /// <summary>
        /// Handles the Resize event of the child control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">
        /// The <see cref="System.EventArgs"/> instance containing the event data.
        /// </param>
        private void Control_Resize(object sender, EventArgs e)
        {
            // A resize cancels any pending drag. Coordinates taken before the resize no longer
            // match the control.
            this._dragRect = Rect.Empty;
            if (Child != null)
            {
                Child.Capture = false;
            }
        }

        /// <summary>
        /// Handles the MouseDown event of the control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">
        /// The <see cref="System.Windows.Forms.MouseEventArgs"/> instance containing the event data.
        /// </param>
        private void Control_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // One args object is reused for the general, button-specific and double-click events
            // in turn. ForwardEvent resets Handled before each raise, so a handled general event
            // does not suppress the button event.
            RoutedEventArgs we = new WindowsFormsMouseButtonEventArgs(e);
            RoutedEvent preview = Mouse.PreviewMouseDownEvent;
            RoutedEvent actual = Mouse.MouseDownEvent;
            ForwardEvent(preview, actual, we);
            // Middle and X buttons get only the general MouseDown pair. No button-specific WPF
            // event is raised for them.
            switch ((we as MouseButtonEventArgs).ChangedButton)
            {
                case MouseButton.Left:
                    preview = UIElement.PreviewMouseLeftButtonDownEvent;
                    actual = UIElement.MouseLeftButtonDownEvent;
                    ForwardEvent(preview, actual, we);
                    // The double-click event follows the left-button-down event on the second
                    // press. Both are raised for that press.
                    if (e.Clicks > 1)
                    {
                        preview = PreviewMouseDoubleClickEvent;
                        actual = MouseDoubleClickEvent;
                        ForwardEvent(preview, actual, we);
                    }
                    break;
                case MouseButton.Right:
                    preview = UIElement.PreviewMouseRightButtonDownEvent;
                    actual = UIElement.MouseRightButtonDownEvent;
                    ForwardEvent(preview, actual, we);
                    break;
            }
            
            // if client is drag and drop source...
            if (IsDragSource && (e.Button == System.Windows.Forms.MouseButtons.Left))
            {
                // Only drag on the left button
                System.Drawing.Size dragPixels = System.Windows.Forms.SystemInformation.DragSize;
                Size dragSize = new Size(dragPixels.Width, dragPixels.Height);
                this._dragRect = new Rect(e.X - (dragSize.Width / 2), e.Y - (dragSize.Height / 2),
                    dragSize.Width, dragSize.Height);
                if (Child != null)
                {
                    // Capture keeps MouseMove events arriving when the pointer leaves the control,
                    // so a drag out of the child is still detected.
                    Child.Capture = true;
                }
            }
            else
            {
                // Any other button, or a control that is not a drag source, disarms the rectangle
                // so moves are forwarded normally.
                this._dragRect = Rect.Empty;
            }
        }

        /// <summary>
        /// Handles the MouseUp event of the control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">
        /// The <see cref="System.Windows.Forms.MouseEventArgs"/> instance containing the event data.
        /// </param>
        private void Control_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // The drag state is cleared before forwarding, so WPF handlers that run on mouse up
            // never see a half-started drag.
            this._dragRect = Rect.Empty;
            if (Child != null)
            {
                Child.Capture = false;
            }
            RoutedEventArgs we = new WindowsFormsMouseButtonEventArgs(e);
            RoutedEvent preview = Mouse.PreviewMouseUpEvent;
            RoutedEvent actual = Mouse.MouseUpEvent;
            ForwardEvent(preview, actual, we);
            // As with mouse down, only left and right get button-specific events.
            switch ((we as MouseButtonEventArgs).ChangedButton)
            {
                case MouseButton.Left:
                    preview = UIElement.PreviewMouseLeftButtonUpEvent;
                    actual = UIElement.MouseLeftButtonUpEvent;
                    ForwardEvent(preview, actual, we);
                    break;
                case MouseButton.Right:
                    preview = UIElement.PreviewMouseRightButtonUpEvent;
                    actual = UIElement.MouseRightButtonUpEvent;
                    ForwardEvent(preview, actual, we);
                    break;
            }
        }

        /// <summary>
        /// Handles the MouseMove event of the control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">
        /// The <see cref="System.Windows.Forms.MouseEventArgs"/> instance containing the event data.
        /// </param>
        private void Control_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // if client is drag and drop source...
            if (IsDragSource && !this._dragRect.IsEmpty)
            {
                // While the rectangle is armed, moves inside it are swallowed. No WPF MouseMove is
                // raised until the button is released or a drag begins.
                if (!this._dragRect.Contains(e.X, e.Y))
                {
                    // The rectangle is cleared before DoDragDrop, which blocks. While it is empty,
                    // the hoster's own DragOver and DragDrop handlers are free to act.
                    this._dragRect = Rect.Empty;
                    if (Child != null)
                    {
                        Child.Capture = false;
                    }
                    var dragData = DragDropSource;
                    var dataObj = new DataObject(dragData);
                    // The shared DragDropObject is set only for the length of the blocking
                    // DoDragDrop call. The data-copy helpers use it as a fallback when a format
                    // yields null.
                    DragDropHelper.DragDropObject = dragData;
                    DragDrop.DoDragDrop(dragData, dataObj, DragDropEffects.Move);
                    DragDropHelper.DragDropObject = null;
                }
            }
            else
            {
                // reraise mouse move event in avalon
                RoutedEventArgs we = new WindowsFormsMouseEventArgs(e);
                RoutedEvent preview = Mouse.PreviewMouseMoveEvent;
                RoutedEvent actual = Mouse.MouseMoveEvent;
                ForwardEvent(preview, actual, we);
            }
        }

        /// <summary>
        /// Handles the DragDrop event of the control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">
        /// The <see cref="System.Windows.Forms.DragEventArgs"/> instance containing the event data.
        /// </param>
        private void Control_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // While a drag is armed from this control, drops onto it are ignored, so a control
            // does not accept a drop of its own pending drag.
            if (this._dragRect.IsEmpty)
            {
                var advisor = DragDropAdvisor;
                if (advisor != null)
                {
                    // dog ear the avalon drag info onto a new dataobj and pass it through
                    DataObject dataObject = new DataObject();
                    // Data is copied into a WPF DataObject for the advisor and copied back
                    // afterwards, so any formats the advisor adds are visible to the Windows Forms
                    // side.
                    WindowsFormsHoster.Translate(e.Data, dataObject);
                    // The effect chosen by the advisor becomes the drop result. An effect outside
                    // the exact single values mapped by Translate ends up as None.
                    e.Effect = WindowsFormsHoster.Translate(advisor.OnDragDrop(DragDropSource,
                        WindowsFormsHoster.Translate(e.AllowedEffect),
                        dataObject,
                        WindowsFormsHoster.Translate(e.KeyState)));
                    WindowsFormsHoster.Translate(dataObject, e.Data);
                }
            }
        }

        /// <summary>
        /// Handles the DragOver event of the control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">
        /// The <see cref="System.Windows.Forms.DragEventArgs"/> instance containing the event data.
        /// </param>
        private void Control_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // The same rule as DragDrop applies: no advice while the control's own drag rectangle
            // is armed.
            if (this._dragRect.IsEmpty)
            {
                var advisor = DragDropAdvisor;
                if (advisor != null)
                {
                    // dog ear the avalon drag info onto a new dataobj and pass it through
                    DataObject dataObject = new DataObject();

                    // The copy is made on every DragOver, so its cost grows with the number of
                    // formats on the data object.
                    WindowsFormsHoster.Translate(e.Data, dataObject);
                    e.Effect = WindowsFormsHoster.Translate(advisor.OnDragOver(DragDropSource,
                        WindowsFormsHoster.Translate(e.AllowedEffect),
                        dataObject,
                        WindowsFormsHoster.Translate(e.KeyState)));
                    WindowsFormsHoster.Translate(dataObject, e.Data);
                }
            }
        }

        /// <summary>
        /// Reroutes this event with a new source and routed event type. If there is a
        /// preview and actual route then the route is reraised.
        /// </summary>
        /// <param name="previewEvent">The preview event.</param>
        /// <param name="actualEvent">The actual event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void ForwardEvent(RoutedEvent previewEvent, RoutedEvent actualEvent, RoutedEventArgs e)
        {
            if (e == null)
            {
                return;
            }

            // The preview phase always runs first. A handler that marks it Handled suppresses the
            // bubbling event, in the same way as WPF's own tunnel and bubble pairs.
            if (previewEvent != null)
            {
                e.RoutedEvent = previewEvent;
                // Source is set to this hoster so WPF handlers see the hoster, not the Windows
                // Forms control, as the origin.
                e.Source = this;
                e.Handled = false;
                this.RaiseEvent(e);
            }

            if (!e.Handled)
            {
                if (actualEvent != null)
                {
                    e.RoutedEvent = actualEvent;
                    e.Source = this;
                    e.Handled = false;
                    this.RaiseEvent(e);
                }
            }
        }

        /// <summary>
        /// Translates the button into <see cref="System.Windows.Input.MouseButton"/>.
        /// </summary>
        /// <param name="button">The button.</param>
        /// <returns>The input mouse button.</returns>
        private static System.Windows.Input.MouseButton Translate(System.Windows.Forms.MouseButtons button)
        {
            // Flags are tested in a fixed order, so if several buttons are set, Left wins, then
            // Right, Middle, XButton1, XButton2. None maps to Left.
            if ((button & System.Windows.Forms.MouseButtons.Left) == System.Windows.Forms.MouseButtons.Left)
            {
                return System.Windows.Input.MouseButton.Left;
            }
            else if ((button & System.Windows.Forms.MouseButtons.Right) == System.Windows.Forms.MouseButtons.Right)
            {
                return System.Windows.Input.MouseButton.Right;
            }
            else if ((button & System.Windows.Forms.MouseButtons.Middle) == System.Windows.Forms.MouseButtons.Middle)
            {
                return System.Windows.Input.MouseButton.Middle;
            }
            else if ((button & System.Windows.Forms.MouseButtons.XButton1) == System.Windows.Forms.MouseButtons.XButton1)
            {
                return System.Windows.Input.MouseButton.XButton1;
            }
            else if ((button & System.Windows.Forms.MouseButtons.XButton2) == System.Windows.Forms.MouseButtons.XButton2)
            {
                return System.Windows.Input.MouseButton.XButton2;
            }
            
            return System.Windows.Input.MouseButton.Left;
        }

        /// <summary>
        /// Translates the button into <see cref="System.Windows.Forms.MouseButtons"/>.
        /// </summary>
        /// <param name="button">The mouse button.</param>
        /// <returns>The mouse button.</returns>
        private static System.Windows.Forms.MouseButtons Translate(System.Windows.Input.MouseButton button)
        {
            if (button == System.Windows.Input.MouseButton.Left)
            {
                return System.Windows.Forms.MouseButtons.Left;
            }
            if (button == System.Windows.Input.MouseButton.Middle)
            {
                return System.Windows.Forms.MouseButtons.Middle;
            }
            if (button == System.Windows.Input.MouseButton.Right)
            {
                return System.Windows.Forms.MouseButtons.Right;
            }
            if (button == System.Windows.Input.MouseButton.XButton1)
            {
                return System.Windows.Forms.MouseButtons.XButton1;
            }
            if (button == System.Windows.Input.MouseButton.XButton2)
            {
                return System.Windows.Forms.MouseButtons.XButton2;
            }
            
            return System.Windows.Forms.MouseButtons.Left;
        }

        /// <summary>
        /// Translates the effects into <see cref="System.Windows.DragDropEffects"/>.
        /// </summary>
        /// <param name="effects">The effects.</param>
        /// <returns>Drag drop effects.</returns>
        private static System.Windows.DragDropEffects Translate(System.Windows.Forms.DragDropEffects effects)
        {
            // Only exact single values match. A combination such as Copy|Move is not All and falls
            // through to None.
            if (effects == System.Windows.Forms.DragDropEffects.Copy)
            {
                return System.Windows.DragDropEffects.Copy;
            }
            if (effects == System.Windows.Forms.DragDropEffects.Link)
            {
                return System.Windows.DragDropEffects.Link;
            }
            if (effects == System.Windows.Forms.DragDropEffects.Move)
            {
                return System.Windows.DragDropEffects.Move;
            }
            if (effects == System.Windows.Forms.DragDropEffects.Scroll)
            {
                return System.Windows.DragDropEffects.Scroll;
            }
            if (effects == System.Windows.Forms.DragDropEffects.All)
            {
                return System.Windows.DragDropEffects.All;
            }
            return System.Windows.DragDropEffects.None;
        }

        /// <summary>
        /// Translates the effects into <see cref="System.Windows.DragDropEffects"/>.
        /// </summary>
        /// <param name="effects">Requested drag drop effects.</param>
        /// <returns>WinForms drag drop effects.</returns>
        private static System.Windows.Forms.DragDropEffects Translate(System.Windows.DragDropEffects effects)
        {
            if (effects == System.Windows.DragDropEffects.Copy)
            {
                return System.Windows.Forms.DragDropEffects.Copy;
            }
            if (effects == System.Windows.DragDropEffects.Link)
            {
                return System.Windows.Forms.DragDropEffects.Link;
            }
            if (effects == System.Windows.DragDropEffects.Move)
            {
                return System.Windows.Forms.DragDropEffects.Move;
            }
            if (effects == System.Windows.DragDropEffects.Scroll)
            {
                return System.Windows.Forms.DragDropEffects.Scroll;
            }
            if (effects == System.Windows.DragDropEffects.All)
            {
                return System.Windows.Forms.DragDropEffects.All;
            }
            return System.Windows.Forms.DragDropEffects.None;
        }

        /// <summary>
        /// Translates the key states into <see cref="System.Windows.DragDropKeyStates"/>.
        /// </summary>
        /// <param name="keyState">The key states.</param>
        /// <returns>Button states.</returns>
        private static System.Windows.DragDropKeyStates Translate(int keyState)
        {
            // Only a lone key or button is mapped. Combined states such as Ctrl with the left
            // button (9) fall through to None.
            if (keyState == 32)
            {
                return System.Windows.DragDropKeyStates.AltKey;
            }
            if (keyState == 8)
            {
                return System.Windows.DragDropKeyStates.ControlKey;
            }
            if (keyState == 1)
            {
                return System.Windows.DragDropKeyStates.LeftMouseButton;
            }
            if (keyState == 16)
            {
                return System.Windows.DragDropKeyStates.MiddleMouseButton;
            }
            if (keyState == 2)
            {
                return System.Windows.DragDropKeyStates.RightMouseButton;
            }
            if (keyState == 4)
            {
                return System.Windows.DragDropKeyStates.ShiftKey;
            }
            return System.Windows.DragDropKeyStates.None;
        }

        /// <summary>
        /// Translates the key states into <see cref="System.Windows.DragDropKeyStates"/>.
        /// </summary>
        /// <param name="keyStates">The key states.</param>
        /// <returns>Button state.</returns>
        private static int Translate(System.Windows.DragDropKeyStates keyStates)
        {
            // The enum is cast straight to int, so a combined state passes through unchanged,
            // unlike the reverse direction.
            return (int)keyStates;
        }

        /// <summary>
        /// Translates the action.
        /// </summary>
        /// <param name="action">The action.</param>
        /// <returns>The drag action.</returns>
        private static System.Windows.Forms.DragAction Translate(System.Windows.DragAction action)
        {
            if (action == System.Windows.DragAction.Cancel)
            {
                return System.Windows.Forms.DragAction.Cancel;
            }
            if (action == System.Windows.DragAction.Continue)
            {
                return System.Windows.Forms.DragAction.Continue;
            }
            if (action == System.Windows.DragAction.Drop)
            {
                return System.Windows.Forms.DragAction.Drop;
            }
            return System.Windows.Forms.DragAction.Cancel;
        }

        /// <summary>
        /// Translates the action.
        /// </summary>
        /// <param name="action">The action.</param>
        /// <returns>The drag action.</returns>
        private static System.Windows.DragAction Translate(System.Windows.Forms.DragAction action)
        {
            if (action == System.Windows.Forms.DragAction.Cancel)
            {
                return System.Windows.DragAction.Cancel;
            }
            if (action == System.Windows.Forms.DragAction.Continue)
            {
                return System.Windows.DragAction.Continue;
            }
            if (action == System.Windows.Forms.DragAction.Drop)
            {
                return System.Windows.DragAction.Drop;
            }
            return System.Windows.DragAction.Cancel;
        }

        /// <summary>
        /// Translates the source <see cref="System.Windows.Forms.IDataObject"/> into a
        /// destination <see cref="System.Windows.IDataObject"/>.
        /// </summary>
        /// <param name="src">The source drag event data.</param>
        /// <param name="dst">The destination drag event data.</param>
        private static void Translate(System.Windows.Forms.IDataObject src, System.Windows.IDataObject dst)
        {
            if ((src == null) || (dst == null))
            {
                return;
            }

            string[] formats = src.GetFormats();
            foreach (var format in formats)
            {
                // Formats that throw while read or written are skipped one by one, so a single bad
                // format does not stop the rest from being copied.
                try
                {
                    var data = src.GetData(format);
                    if (data == null)
                    {
                        // A format that yields null takes the object being dragged from this
                        // hoster, if any.
                        data = DragDropHelper.DragDropObject;
                    }
                    
                    if (data != null)
                    {
                        dst.SetData(format, data);
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Translates the source <see cref="System.Windows.IDataObject"/> into a
        /// destination <see cref="System.Windows.Forms.IDataObject"/>.
        /// </summary>
        /// <param name="src">The source drag event data.</param>
        /// <param name="dst">The destination drag event data.</param>
        private static void Translate(System.Windows.IDataObject src, System.Windows.Forms.IDataObject dst)
        {
            if ((src == null) || (dst == null))
            {
                return;
            }

            string[] formats = src.GetFormats();
            foreach (var format in formats)
            {
                try
                {
                    var data = src.GetData(format);
                    if (data == null)
                    {
                        data = DragDropHelper.DragDropObject;
                    }
                    
                    if (data != null)
                    {
                        dst.SetData(format, data);
                    }
                }
                catch (Exception)
                {
                }
            }
        }
        #endregion

        #region Events
        /// <summary>
        /// Occurs when [preview mouse double click].
        /// </summary>
        public event System.Windows.Input.MouseButtonEventHandler PreviewMouseDoubleClick
        {
            add {AddHandler(PreviewMouseDoubleClickEvent, value);}
            remove {RemoveHandler(PreviewMouseDoubleClickEvent, value);}
        }

        /// <summary>
        /// Occurs when [mouse double click].
        /// </summary>
        public event System.Windows.Input.MouseButtonEventHandler MouseDoubleClick
        {
            add { AddHandler(MouseDoubleClickEvent, value); }
            remove { RemoveHandler(MouseDoubleClickEvent, value); }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets the DPI scale.
        /// </summary>
        /// <value>The DPI scale.</value>
        private static Vector DpiScale
        {
            get
            {
                // Zero on either axis marks the value as not computed yet. Setting 1.0 first keeps
                // the scale at 1:1 if the DC cannot be created, so the lookup runs once.
                if ((_dpiScale.X == 0) || (_dpiScale.Y == 0))
                {
                    _dpiScale.X = 1.0;
                    _dpiScale.Y = 1.0;
                    using (var dc = NativeMethods.CreateDC("DISPLAY"))
                    {
                        if (!dc.IsInvalid)
                        {
                            // 96 DPI is the WPF device-independent unit base. A display reporting
                            // 144 logical pixels per inch gives a scale of 1.5.
                            _dpiScale.X = NativeMethods.GetDeviceCaps(dc, 88 /*LOGPIXELSX*/) / 96.0;
                            _dpiScale.Y = NativeMethods.GetDeviceCaps(dc, 90 /*LOGPIXELSY*/) / 96.0;
                        }
                    }
                }

                return _dpiScale;
            }
        }
        #endregion
    }
}
