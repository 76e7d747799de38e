using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Zenvito.Client.UI.Windows;
using Zenvito.Client.UI.Windows.Properties;
using System.IO;

namespace Zenvito.Client.UI.Windows
{
    /// <summary>
    /// A magnifying glass for magnifying a target area as the mouse hovers over it
    /// </summary>
    public class Magnifier : Form
    {
        // the circle's size (diameter)
        private const int SIZE = 64;

        // half the circle's size (radius)
        private const int HALFSIZE = 32;

        /// <summary>
        /// The zoom value is the side of the square screen area copied into the 64-pixel circle.
        /// Smaller means more magnification: about 5.33 gives about 12x, about 42.67 gives about
        /// 1.5x.
        /// </summary>
        private const float ZOOMMIN = SIZE / 12f;
        private const float ZOOMMAX = SIZE * 2 / 3f;

        /// <summary>
        /// Starts at 32, which shows a 32-pixel square at 2x.
        /// </summary>
        private float ZOOM = HALFSIZE; // the amount to zoom by (radius)

        private System.ComponentModel.Container components;
        // the handle to the screen's device context
        private IntPtr _displayHdc;

        // the area to zoom in
        private RectangleF _zoom;

        // the current target color
        private Color _color;

        // True if Resources dropper.cur is successfully loaded, otherwise False
        private bool _dropperLoaded;

        // The default (original) mouse speed
        private int _defaultMouseSpeed;

        /// <summary>
        /// Constructs a new instance
        /// </summary>
        public Magnifier()
        {
            // make the form a circle with a diameter and height of SIZE.
            // prevent the form from painting it's background.  This isn't necessary
            // but the form's painting isn't flicker free so this hides that some
            SetStyle(ControlStyles.UserPaint | ControlStyles.Opaque
                | ControlStyles.FixedWidth | ControlStyles.FixedHeight
                | ControlStyles.AllPaintingInWmPaint
                | ControlStyles.DoubleBuffer | ControlStyles.OptimizedDoubleBuffer, true);


            // This must run before the region is built below, because it sets the 64x64 client
            // size that the ellipse is fitted to.
            InitializeComponent();

            // get the device context for the display        
            _displayHdc = NativeMethods.CreateDC("DISPLAY", null, null, IntPtr.Zero);

            // clip the form to a circle
            using (GraphicsPath path = new GraphicsPath())
            {
                path.AddEllipse(ClientRectangle);
                base.Region = new Region(path);
            }

            // Load a color dropper as mouse cursor
            try
            {
                // If the cursor resource cannot be loaded, the form keeps its default cursor and
                // Dispose leaves the cursor alone.
                using (MemoryStream ms = new MemoryStream(Resources.Dropper))
                {
                    base.Cursor = new Cursor(ms);
                    // Dispose the MemoryStream object as it is not needed anymore.
                }
                // Set only after the cursor is assigned, so Dispose never frees a cursor this form
                // did not create.
                this._dropperLoaded = true;
            }
            catch (Exception)
            {
                this._dropperLoaded = false;
            }


            // Save the current (default) mouse speed
            this._defaultMouseSpeed = NativeMethods.MouseSpeed;
        }

        #region Properties

        /// <summary>
        /// Gets or sets the form's center
        /// </summary>
        public Point Center
        {
            get
            {
                // Width and height are fixed at 64, so this is always the location plus 32 in each
                // direction.
                Rectangle rectangle = base.Bounds;
                return new Point(rectangle.Left + (base.Bounds.Width / 2),
                                 base.Bounds.Top + (base.Bounds.Height / 2));
            }
            set
            {
                // The top-left corner sits HALFSIZE up and left of the given point, which keeps
                // the point at the circle's middle.
                Location = new Point(value.X - HALFSIZE, value.Y - HALFSIZE);

                // The source square is recomputed only here. A change made by Zoom shows up after
                // the next Center assignment. With ZOOM 32 and center (500,300), the square is
                // (484,284) to (516,316).
                _zoom = new RectangleF(Left + HALFSIZE - ZOOM / 2, Top + HALFSIZE - ZOOM / 2, ZOOM, ZOOM);

            }
        }

        /// <summary>
        /// Gets the color of the current pixel or the last pixel under the
        /// magnifying glass
        /// </summary>
        public Color Color
        {
            get { return _color; }
        }

        #endregion
        #region Methods

        /// <summary>
        /// Changes the zoom by the given wheel delta and adjusts the mouse speed to match
        /// </summary>
        /// <param name="delta">The wheel delta</param>
        public void Zoom(int delta)
        {
            if (delta != 0)
            {
                // Each wheel unit changes the zoom by 4. A notch of 120 moves it by 480, so a
                // single notch of that size lands on one of the limits.
                ZOOM -= 4 * delta;
                if (ZOOM > ZOOMMAX)
                {
                    ZOOM = ZOOMMAX;
                }
                else if (ZOOM < ZOOMMIN)
                {
                    ZOOM = ZOOMMIN;
                }

                // The pointer slows as magnification rises. With ZOOMMAX - ZOOMMIN at about 37.33
                // and a default speed of 10, ZOOMMAX gives 4 + (int)6.86 = 10 and ZOOMMIN gives 4
                // + (int)0.86 = 4.
                int s = 4 + (int)((ZOOM / (ZOOMMAX - ZOOMMIN)) * (_defaultMouseSpeed - 4));
                NativeMethods.MouseSpeed = s;

                // The view is redrawn so the speed and the picture stay in step.
                this.Invalidate();
            }
        }

        /// <summary>
        /// Disposes the form
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();

            // Only a cursor this form created from the resource is disposed, and the default
            // cursor is put back.
            if (_dropperLoaded)
            {
                base.Cursor.Dispose();
                base.Cursor = Cursors.Default;
            }


            // dispose off of the handle to the deivce context                    
            if (_displayHdc != IntPtr.Zero)
            {
                // The DC came from CreateDC, so DeleteDC releases it. Clearing the handle keeps a
                // second Dispose from deleting it again.
                NativeMethods.DeleteDC(_displayHdc);
                _displayHdc = IntPtr.Zero;
            }
           
            // restore the default mouse speed
            NativeMethods.MouseSpeed = this._defaultMouseSpeed;

            // The mouse speed is restored whether or not disposing is true, because it is a
            // system-wide setting.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Handles the location changing event
        /// </summary>
        /// <param name="e"></param>
        protected override void OnLocationChanged(EventArgs e)
        {
            // The picture depends on where the form is, so every move needs a repaint.
            Invalidate();
            base.OnLocationChanged(e);
        }

        /// <summary>
        /// Paints the form
        /// </summary>
        /// <param name="e"></param>
        protected override void OnPaint(PaintEventArgs e)
        {
            // We do not want Smoothing!
            e.Graphics.SmoothingMode = SmoothingMode.None;
            // Nearest-neighbour keeps the enlarged pixels sharp, so the sampled color matches a
            // real screen pixel.
            e.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor;

            //show a zoomed in version of what lies benieath the form
            Rectangle zoomTargetRect = Rectangle.Round(_zoom);
            // The HDC stays held until ReleaseHdc below. Graphics calls on e.Graphics must not be
            // made in between.
            IntPtr hdc = e.Graphics.GetHdc();
            // Hiding the form first makes the copy from the display DC show what lies beneath it,
            // not the magnifier itself.
            Opacity = 0.00;
            NativeMethods.StretchBlt(hdc,
                                     ClientRectangle.Left,
                                     ClientRectangle.Top,
                                     ClientRectangle.Width,
                                     ClientRectangle.Height,
                                     _displayHdc,
                                     zoomTargetRect.Left,
                                     zoomTargetRect.Top,
                                     zoomTargetRect.Width,
                                     zoomTargetRect.Height,
                                     NativeMethods.SRCCOPY);
            // Because the hide happens just before the copy, the magnifier flickers off only for
            // the duration of StretchBlt.
            Opacity = 1.00;

            // get the color of the center pixel
            int p = NativeMethods.GetPixel(hdc, HALFSIZE-1, HALFSIZE-1);
            // The pixel is read after the blit, from the enlarged image near its middle at
            // (31,31), so it is the target color at the current zoom.
            _color = NativeMethods.GetColorFromColorRef(p);

            //release the device context
            e.Graphics.ReleaseHdc(hdc);
        }

        /// <summary>
        /// These sizes must agree with SIZE and HALFSIZE. The region, the center math and the
        /// sampled pixel all assume 64x64.
        /// </summary>
        private void InitializeComponent()
        {
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(64, 64);
            this.ControlBox = false;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(64, 64);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(64, 64);
            this.Name = "Magnifier";
            this.ShowInTaskbar = false;
            this.Text = "Magnifier";
            this.TopMost = true;
        }

        #endregion
    }
}
