using System;
using System.Drawing;
using System.Drawing.Text;
using System.Text;
using System.Windows.Forms;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Lets the user paint the motion mask of a stream with the mouse over its render target, and
    /// pushes each change to the stream's video overlay.
    /// </summary>
    public class MotionMaskControl : IDisposable
    {
        private bool _draw;
        private bool _enabled = true;
        private bool _erase;
        private int _lastMask;
        private IStreamRenderInfo _renderInfo;
        private Mask _currentMask = new Mask();

        /// <summary>
        /// Initializes a new instance of the <see cref="MotionMaskControl"/> class.
        /// </summary>
        public MotionMaskControl()
        {
        }

        /// <summary>
        /// Gets or sets the stream render information.
        /// </summary>
        /// <value>The stream render information.</value>
        public IStreamRenderInfo RenderInfo
        {
            get { return _renderInfo; }
            set
            {
                // Handlers are unhooked from the old render target before Initialize hooks them
                // again, also when the same value is set again, so each is hooked once.
                Unitialize();
                _renderInfo = value;
                // Initialize leaves Enabled false, so painting stays off after every assignment
                // until Enabled is set again.
                Initialize();
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="MotionMaskControl"/> is enabled.
        /// </summary>
        /// <value><c>true</c> if enabled; otherwise, <c>false</c>.</value>
        public bool Enabled
        {
            get { return _enabled; }
            set
            {
                if (Enabled != value)
                {
                    _enabled = value;
                    // Turning the control off also ends any stroke in progress, so a held button
                    // no longer paints.
                    if (!Enabled)
                    {
                        _draw = false;
                        _erase = false;
                    }
                }
            }
        }

        /// <summary>
        /// Gets or sets the visible.
        /// </summary>
        /// <value>The visible.</value>
        public bool Visible
        {
            get
            {
                IStreamRenderInfo info = RenderInfo;
                if (info != null && info.VideoOverlay != null)
                {
                    VideoOverlayItems enabled = info.VideoOverlay.EnabledItems;
                    // Visible reflects the MotionMask flag of the overlay and is false when there
                    // is no render info or overlay.
                    return (enabled & VideoOverlayItems.MotionMask) == VideoOverlayItems.MotionMask;
                }
                return false;
            }
            set
            {
                IStreamRenderInfo info = RenderInfo;
                if (info != null && info.VideoOverlay != null)
                {
                    if (value)
                        info.VideoOverlay.EnabledItems |= VideoOverlayItems.MotionMask;
                    else
                        info.VideoOverlay.EnabledItems &= ~VideoOverlayItems.MotionMask;
                }
            }
        }

        /// <summary>
        /// Gets or sets the color of the mask.
        /// </summary>
        /// <value>The color of the mask.</value>
        public Color MaskColor
        {
            get
            {
                IStreamRenderInfo info = RenderInfo;
                if (info != null && info.VideoOverlay != null)
                {
                    info.VideoOverlay.GetOverlayColor(VideoOverlayItems.MotionMask, VideoOverlayLayer.UserContent, out _, out Color color);
                    return color;
                }
                return Color.Empty;
            }
            set
            {
                IStreamRenderInfo info = RenderInfo;
                if (info != null && info.VideoOverlay != null)
                {
                    info.VideoOverlay.SetOverlayColor(VideoOverlayItems.MotionMask, VideoOverlayLayer.UserContent, true, value);
                }
            }
        }

        /// <summary>
        /// Gets or sets the columns.
        /// </summary>
        /// <value>The columns.</value>
        private int Columns
        {
            get { return _currentMask.Columns; }
            set
            {
                if (Columns != value)
                {
                    _currentMask.Columns = value;
                    // Changing the column count resends the whole mask to the overlay at once.
                    SetMotionMask(_currentMask);
                }
            }
        }

        /// <summary>
        /// Gets or sets the rows.
        /// </summary>
        /// <value>The rows.</value>
        private int Rows
        {
            get { return _currentMask.Rows; }
            set
            {
                if (Rows != value)
                {
                    _currentMask.Rows = value;
                    SetMotionMask(_currentMask);
                }
            }
        }

        /// <summary>
        /// Gets or sets a string representing the bits of this mask.  When
        /// setting the value, the string need not match the dimensions of
        /// this mask instance; the smaller dimension will be used.
        /// </summary>
        public string MaskString
        {
            get
            {
                StringBuilder sb = new StringBuilder(Rows * Columns);
                for (int y = 0; y < Rows; y++)
                {
                    for (int x = 0; x < Columns; x++)
                    {
                        sb.Append((_currentMask[new Point(x, y)]) ? (char) '1' : (char) '0');
                    }
                }
                return sb.ToString();
            }
            set
            {
                // Copies only as many cells as both the string and the mask hold; '1' sets a cell
                // and any other character clears it. A null string throws here.
                for (int i = 0; i < value.Length && i < _currentMask.Count; i++)
                {
                    _currentMask[i] = value[i] == '1';
                }
                SetMotionMask(_currentMask);
            }
        }

        /// <summary>
        /// Gets or sets the size of the mask.
        /// </summary>
        /// <value>The size of the mask.</value>
        public Size MaskSize
        {
            get { return new Size(Columns, Rows); }
            set
            {
                // Columns is set before Rows, so each change that differs sends the mask once.
                Columns = value.Width;
                Rows = value.Height;
            }
        }

        /// <summary>
        /// Handles the MouseLeave event of the RenderTarget control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        void RenderTarget_MouseLeave(object sender, EventArgs e)
        {
            _draw = false;
            _erase = false;
        }

        /// <summary>
        /// Handles the MouseDown event of the RenderTarget control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="MouseEventArgs"/> instance containing the event data.</param>
        void RenderTarget_MouseDown(object sender, MouseEventArgs e)
        {
            PointF location = new PointF(e.X, e.Y);
            if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                if (!Enabled)
                    return;
                // The state of the cell under the pointer picks the stroke mode: a clear cell
                // starts drawing, a set cell starts erasing, and the whole drag keeps that mode.
                bool b = _currentMask[_currentMask.GetIndex(location, _videoRect)];
                _draw = !b;
                _erase = b;
                if (_draw)
                    _currentMask.Set(location, _videoRect);
                if (_erase)
                    _currentMask.Unset(location, _videoRect);
                this.SetMotionMask(_currentMask);
            }
        }

        /// <summary>
        /// Handles the MouseUp event of the RenderTarget control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="MouseEventArgs"/> instance containing the event data.</param>
        void RenderTarget_MouseUp(object sender, MouseEventArgs e)
        {
            _draw = false;
            _erase = false;
        }

        /// <summary>
        /// Handles the MouseMove event of the RenderTarget control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.MouseEventArgs"/> instance containing the event data.</param>
        void RenderTarget_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // MouseMove only changes cells while a stroke begun by a left press is active.
            PointF location = new PointF(e.X, e.Y);
            if (_draw)
            {
                _currentMask.Set(location, _videoRect);
                SetMotionMask(_currentMask);
            }
            else if (_erase)
            {
                _currentMask.Unset(location, _videoRect);
                SetMotionMask(_currentMask);
            }
        }
        RectangleF _videoRect;

        /// <summary>
        /// Handles the SizeChanged event of the RenderTarget control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        void RenderTarget_SizeChanged(object sender, EventArgs e)
        {
            // The video rectangle is recalculated on resize so pointer positions keep mapping to
            // the right mask cells.
            _videoRect = this.CalculateVideoRectangle();
        }

        /// <summary>
        /// Initializes the control.
        /// </summary>
        private void Initialize()
        {
            _draw = false;
            // Initialize resets all stroke state and turns painting off; a fresh empty mask is
            // kept unless the overlay supplies one.
            _enabled = false;
            _lastMask = -1;
            _currentMask = new Mask();
            IStreamRenderInfo info = RenderInfo;
            if (info != null)
            {
                if (info.RenderDestination is Control target)
                {
                    target.MouseDown += RenderTarget_MouseDown;
                    target.MouseUp += RenderTarget_MouseUp;
                    target.MouseMove += RenderTarget_MouseMove;
                    target.MouseLeave += RenderTarget_MouseLeave;
                    target.SizeChanged += RenderTarget_SizeChanged;
                }
                if (info.VideoOverlay != null)
                {
                    // The overlay's mask replaces the empty one; a seekable camera with a known
                    // resolution then forces the mask's columns and rows to that resolution.
                    _currentMask = info.VideoOverlay.GetMotionMask();
                    if (info.Stream is ISeekableCamera camera)
                    {
                        Size size = camera.SmartSearchResolution;
                        if (size != Size.Empty)
                        {
                            _currentMask.Columns = size.Width;
                            _currentMask.Rows = size.Height;
                        }
                    }
                    Visible = true;
                    // Showing the mask also sets its colour to red at alpha 150, overwriting any
                    // colour set before.
                    MaskColor = Color.FromArgb(150, Color.Red);
                }
            }
            _videoRect = this.CalculateVideoRectangle();
        }

        /// <summary>
        /// Uninitializes the control.
        /// </summary>
        private void Unitialize()
        {
            _draw = false;
            _enabled = false;
            _lastMask = -1;
            _currentMask = new Mask();
            // The render target is unhooked after the state is reset, using RenderInfo, which
            // still holds the old value when called from the setter.
            _videoRect = RectangleF.Empty;
            IStreamRenderInfo info = RenderInfo;
            if (info != null)
            {
                if (info.RenderDestination is Control target)
                {
                    target.MouseDown -= RenderTarget_MouseDown;
                    target.MouseUp -= RenderTarget_MouseUp;
                    target.MouseMove -= RenderTarget_MouseMove;
                    target.MouseLeave -= RenderTarget_MouseLeave;
                    target.SizeChanged -= RenderTarget_SizeChanged;
                }
            }
        }

        /// <summary>
        /// Sets the mask for motion detection.
        /// </summary>
        /// <param name="mask">An instance of <see cref="Mask" />:
        /// that contains the motion detection mask.</param>
        private void SetMotionMask(Mask mask)
        {
            // Skips sending when the mask's hash equals the hash of the last mask sent; _lastMask
            // is -1 after each (un)initialise, so the first send after it goes through.
            if (_currentMask.GetHashCode() == _lastMask)
                return;
            IStreamRenderInfo info = RenderInfo;
            if (info != null)
            {
                IVideoOverlay ov = info.VideoOverlay;
                if (ov != null)
                {
                    ov.SetMotionMask(_currentMask);
                    _lastMask = _currentMask.GetHashCode();
                }
            }

            // MaskChanged is raised even when there is no overlay to receive the mask, but not
            // when the send is skipped as unchanged.
            OnMaskChanged(EventArgs.Empty);
        }

        /// <summary>
        /// Calculates the video rectangle.
        /// </summary>
        /// <returns>A <see cref="RectangleF"/> containing the video rectangle.</returns>
        private RectangleF CalculateVideoRectangle()
        {
            IStreamRenderInfo info = RenderInfo;
            if (info == null)
                return RectangleF.Empty;

            Control target = info.RenderDestination as Control;
            if (target == null)
                return RectangleF.Empty;

            ICamera camera = info.Stream as ICamera;
            if (camera == null)
                return RectangleF.Empty;

            float aspectRatio = (float)camera.AspectRatio;
            Size clientSize = target.DisplayRectangle.Size;
            float left = 0.0f;
            float top = 0.0f;
            float width = 0.0f;
            float height = 0.0f;
            // Fits the camera aspect ratio into the client area: a wider video fills the width and
            // is centred vertically, otherwise it fills the height and is centred horizontally.
            // E.g. 16:9 in 400x400 gives width 400, height 225, top 87.5.
            if (aspectRatio > (double)clientSize.Width / (double)clientSize.Height)
            {
                width = clientSize.Width;
                height = width / aspectRatio;
                top = (clientSize.Height - height) / 2;
            }
            else
            {
                height = clientSize.Height;
                width = height * aspectRatio;
                left = (clientSize.Width - width) / 2;
            }
            return new RectangleF(left, top, width, height);
        }

        /// <summary>
        /// Gets the motion mask.
        /// </summary>
        public bool GetMotionMask(out int columns, out int rows, out byte[] mask)
        {
            IStreamRenderInfo info = RenderInfo;
            // Without a render info, as before one is set or after Dispose, there is no overlay.
            IVideoOverlay ov = info?.VideoOverlay;
            if (ov != null)
            {
                int c = 0;
                int r = 0;
                Array m = null;
                ov.GetRawMotionMask(ref c, ref r, ref m);
                // Returns false and empty outputs when the overlay reports no columns, no rows or
                // no data.
                if (c != 0 && r != 0 && m != null)
                {
                    columns = c;
                    rows = r;
                    int count = columns * rows;
                    byte[] array = new byte[count];
                    // Copies columns*rows bytes from the raw array.
                    Buffer.BlockCopy(m, 0, array, 0, array.Length);
                    mask = array;
                    return true;
                }
            }
            columns = rows = 0;
            mask = null;
            return false;
        }

        /// <summary>
        /// Clears the current motion mask.
        /// </summary>
        public void ClearMask()
        {
            if (_currentMask != null)
            {
                _currentMask.Clear();
                SetMotionMask(_currentMask);
            }
        }

        /// <summary>
        /// Inverts the current motion mask.
        /// </summary>
        public void InvertMask()
        {
            if (_currentMask != null)
            {
                _currentMask.Invert();
                SetMotionMask(_currentMask);
            }
        }

        /// <summary>
        /// Occurs when the motion mask has been changed.
        /// </summary>
        public event EventHandler MaskChanged;

        /// <summary>
        /// Raises the <see cref="MaskChanged"/> event.
        /// </summary>
        /// <param name="e">A <see cref="EventArgs"/> containing the event data.</param>
        protected virtual void OnMaskChanged(EventArgs e)
        {
            if (MaskChanged != null)
                MaskChanged(this, e);
        }

        #region IDisposable Members

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
            RenderInfo = null;
        }

        #endregion
    }
}
