/*
 * Draws an HSV color picker made of a hue and saturation wheel, a brightness bar, an alpha bar, a
 * preview swatch and a dropper button, and keeps the chosen color as separate hue, saturation,
 * value and alpha fields rather than as a Color. OnLayout computes every region and caches the
 * wheel bitmap; the Update*Selector methods turn color components into selector positions, and the
 * mouse handlers turn drags back into components through the Get*From*Selector methods before
 * raising ColorChanged. Painting goes through a persistent off-screen bitmap and redraws only the
 * regions a clip touches. The dropper suspends change events, takes mouse input from a MouseHook
 * and colors from a Magnifier, and resumes events when it shuts down. The ICustomTypeDescriptor
 * members hide the listed properties and events from designers.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;
using System.Globalization;
using System.Security.Permissions;
using System.Threading;

namespace Zenvito.Client.UI.Windows
{
    /// <summary>
    /// Represents a .NET color picker control.
    /// </summary>
    [DefaultEvent("ColorChanged")]
    public class ColorPicker : Control, ICustomTypeDescriptor
    {
        /// <summary>
        /// Names matched against PropertyDescriptor.DisplayName in FilterProperties; any property
        /// listed here is left out of the collections this control reports through
        /// ICustomTypeDescriptor.
        /// </summary>
        private string[] _hiddenProperties = new string[] 
		{
			"AccesibilityObject",
			"AccessibleDescription",
			"AccessibleName",
			"AllowDrop",
			"BackgroundImage",
			"CausesValidation",
			"Cursor",
			"DisplayRectangle",
			"ImeMode",
			"TabIndex",
			"TabStop",
			"Text",
			"Visible"
		};

        /// <summary>
        /// Names matched against EventDescriptor.DisplayName in FilterEvents, and removed from the
        /// events reported to designers and other TypeDescriptor users.
        /// </summary>
        private string[] _hiddenEvents = new string[] 
		{
			"BackgroundImageChanged",
			"BindingContextChanged",
			"CausesValidationChanged",
			"ChangeUICues",
			"CursorChanged",
			"DragDrop",
			"DragEnter",
			"DragLeave",
			"DragOver",
			"ImeModeChanged",
			"Validated",
			"Validating"
		};

        /// <summary>
        /// 180 divided by pi; PolarToRect divides degrees by it to get radians.
        /// </summary>
        private const float DEGREES_PER_RADIAN = 57.295776f;

        #region Initialization

        /// <summary>
        /// Sets styles, GDI objects and the starting color (opaque white: saturation 0, value 1)
        /// before PerformLayout, because OnLayout reads _colorCount to build the wheel bitmap and
        /// reads the current components to place the selectors.
        /// </summary>
        public ColorPicker()
        {
            // Required for Windows.Forms Class Composition Designer support
            InitializeComponent();

            // double buffer, straight from the .NET docs.
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);
            // ResizeRedraw invalidates the whole control on every resize, so regions rebuilt by
            // layout are fully redrawn.
            SetStyle(ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.Selectable, false);
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            // With StandardDoubleClick off no DoubleClick event is raised, so each press is
            // handled only through OnMouseDown.
            SetStyle(ControlStyles.StandardDoubleClick, false);
            SetStyle(ControlStyles.UserMouse, true);
            SetStyle(ControlStyles.UserPaint, true);

            CausesValidation = false;

            // Checkerboard drawn under the alpha bar and the preview so that transparency is
            // visible.
            _alphaBrush = new HatchBrush(HatchStyle.LargeCheckerBoard,
                                            Color.FromArgb(128, 128, 128),
                                            Color.FromArgb(207, 207, 207));

            // Called directly to create _backgroundBrush and _foregroundPen, which the paint code
            // needs; _painting does not exist yet, so OnBackColorChanged only builds the brush
            // here.
            OnBackColorChanged(EventArgs.Empty);
            OnForeColorChanged(EventArgs.Empty);

            MinimumSize = new Size(1, 1);
            // One gradient edge point per degree of hue when the wheel bitmap is built.
            _colorCount = 360;
            _currentHue = 0;
            _currentSaturation = 0;
            _currentValue = 1;
            _currentAlpha = 255;
            _wheelSelectorRadius = 3.5f;

            // Lays out the regions and builds _colorWheel and _painting now, so OnPaint has a back
            // buffer before the first paint.
            PerformLayout();

            _culture = Thread.CurrentThread.CurrentCulture;

            // Created up front; OnMouseUp replaces it if a previous dropper session has disposed
            // it.
            _magnifier = new Magnifier();
        }

        #endregion

        #region Events

        /// <summary>
        /// Raised when the SelectedColor property value changed
        /// </summary>
        public event EventHandler ColorChanged;

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the CurltureInfo for the control
        /// </summary>
        [Category("Localization")]
        [Description("Gets or sets the CurltureInfo for the control")]
        [Browsable(true)]
        public CultureInfo Culture
        {
            get
            {
                return _culture;
            }
            // Stores any culture, but applies it to the calling thread's CurrentCulture and
            // CurrentUICulture only when it is a specific, non-neutral culture; the change affects
            // all later formatting on that thread, not just this control.
            set
            {
                _culture = value;

                if(_culture.IsNeutralCulture == false)
                {
                    Thread.CurrentThread.CurrentCulture = _culture;
                    Thread.CurrentThread.CurrentUICulture = _culture;
                }
            }
        }
	

        /// <summary>
        /// Gets or sets the width of the boder of the control 
        /// (set to 0 for no border)
        /// </summary>
        [Category("Appearance")]
        [Description("Gets or sets the width of the boder of the control (set to 0 for no border)")]
        [Browsable(true)]
        [DefaultValue(0)]
        public int BorderWidth
        {
            get
            {
                return _borderWidth;
            }
            // Negative widths are stored as 0. A positive width reruns layout, so _borderRects are
            // rebuilt and the inner regions shrink by the border on every side.
            set
            {
                if(value < 0)
                {
                    _borderWidth = 0;
                    return;
                }


                _borderWidth = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the radius of the selector for the color wheel.
        /// </summary>
        [Category("Appearance")]
        [Description("Gets or sets the radius of the selector for the color wheel.")]
        [Browsable(true)]
        [DefaultValue(3.5)]
        public float ColorSelectorRadius
        {
            get
            {
                return _wheelSelectorRadius;
            }
            // Values below 1 become 1. Only the wheel region is invalidated, because the selector
            // circle is drawn there.
            set
            {
                if (value < 1)
                {
                    _wheelSelectorRadius = 1;
                }
                else
                {
                    _wheelSelectorRadius = value;
                }

                Invalidate(_wheelRect);
            }
        }

        /// <summary>
        /// Gets or sets the current color of the control.
        /// </summary>
        [Category("Data")]
        [Description("Gets or sets the current color of the control.")]
        [Browsable(true)]
        public Color SelectedColor
        {
            // Built from the HSV fields on every read, so the result is what the HSV round trip
            // gives: hue 90, saturation 1, value 1 and alpha 255 read back as ARGB
            // (255,127,255,0).
            get
            {
                Color hsv = HSVtoColor(_currentHue, _currentSaturation, _currentValue);
                return Color.FromArgb(CurrentAlpha, hsv);
            }
            // Alpha and RGB are handled separately. An alpha-only change moves just the alpha
            // selector, while any RGB difference recomputes hue, saturation and value, repositions
            // the wheel and value selectors and repaints everything. ColorChanged is raised at
            // most once per assignment, and not at all when nothing differs.
            set
            {
                bool colorChanged = false;

                if (CurrentAlpha != value.A)
                {
                    CurrentAlpha = value.A;
                    colorChanged = true;
                }

                // Read after the alpha update; only its R, G and B are compared below.
                Color current = SelectedColor;

                if (current.R != value.R
                    || current.G != value.G
                    || current.B != value.B)
                {
                    // Written straight into the fields, so UpdateWheelSelector and
                    // UpdateValueSelector must follow to bring the selector positions in line with
                    // the new components.
                    ColortoHSV(value, out _currentHue, out _currentSaturation, out _currentValue);
                    UpdateWheelSelector(_currentHue, _currentSaturation);
                    UpdateValueSelector(_currentValue);
                    Invalidate();
                    colorChanged = true;
                }

                if(colorChanged)
                {
                    OnColorChanged(System.EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Setting it moves the alpha selector and repaints the alpha bar and the preview but
        /// raises no event; callers decide whether ColorChanged fires.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        private byte CurrentAlpha
        {
            get
            {
                return _currentAlpha;
            }
            set
            {
                if (_currentAlpha != value)
                {
                    _currentAlpha = value;
                    UpdateAlphaSelector(value);
                    Invalidate(_alphaRect);
                    Invalidate(_colorRect);
                }
            }
        }
        #endregion

        #region Events & overrides

        /// <summary>
        /// While the dropper is active every mouse override returns before calling base, so this
        /// control's own mouse events are swallowed and input arrives only through
        /// OnDropperActivity.
        /// </summary>
        protected override void OnMouseEnter(EventArgs e)
        {
            if (_dropperActive)
            {
                return;
            }

            base.OnMouseEnter(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            if (_dropperActive)
            {
                return;
            }


            // Leaving the control clears hover and pressed state so the dropper icon returns to
            // its normal image; the selector-pressed flags are cleared in OnMouseUp instead.
            _mousePressed = false;
            _dropperHover = false;

            Invalidate();

            base.OnMouseLeave(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (_dropperActive)
            {
                return;
            }


            PointF mousePoint = new PointF((float)e.X, (float)e.Y);

            if (e.Button == MouseButtons.Left)
            {
                _mousePressed = true;
                // Capture keeps mouse moves and the release coming to this control while a drag
                // goes outside it.
                Capture = true;

                // A press over the dropper only arms it; the dropper starts on release in
                // OnMouseUp. _dropperHover comes from the last OnMouseMove and is checked before
                // any wheel or bar hit test, so a press on the icon never reaches those tests.
                if (_dropperHover)
                {
                    _dropperPressed = true;
                    Invalidate(_dropperRect);
                }
                else
                {
                    float radius, angle;
                    // The selector circle is tested first because it can sit on the wheel rim and
                    // stick out past _wheelRadius; a press on it still grabs the wheel.
                    RectToPolar(mousePoint, _wheelSelectorCenter, out radius, out angle);

                    if (radius <= _wheelSelectorRadius)
                    {
                        _wheelSelectorPressed = true;
                    }
                    else
                    {
                        // Otherwise a press anywhere inside the wheel disk also starts a wheel
                        // drag.
                        RectToPolar(mousePoint, _wheelCenter, out radius, out angle);

                        if (radius <= _wheelRadius)
                        {
                            _wheelSelectorPressed = true;
                        }
                        else
                        {
                            // Bars are tested after the wheel. A hit on either the small selector
                            // rectangle or the bar itself starts a drag of that bar.
                            if (_valueSelectorRect.Contains(mousePoint))
                            {
                                _valueSelectorPressed = true;
                            }
                            else if (_valueBarRect.Contains(e.X, e.Y))
                            {
                                _valueSelectorPressed = true;
                            }
                            else if (_alphaSelectorRect.Contains(mousePoint))
                            {
                                _alphaSelectorPressed = true;
                            }
                            else if (_alphaBarRect.Contains(e.X, e.Y))
                            {
                                _alphaSelectorPressed = true;
                            }
                        }
  

                    }

                    // Passing the press to OnMouseMove jumps the selector to the click point and
                    // updates the color at once, instead of waiting for the first move.
                    if (_wheelSelectorPressed || _valueSelectorPressed || _alphaSelectorPressed)
                    {
                        OnMouseMove(e);
                    }
                   
                }


            }

            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (_dropperActive)
            {
                return;
            }

            if (e.Button == MouseButtons.Left)
            {
                if (_mousePressed)
                {
                    _mousePressed = false;
                    Capture = false;

                   
                }

                // The dropper activates only when the release happens over the icon that was
                // pressed. Change events are suspended first, which also saves the current color
                // for a right-click cancel.
                if (_dropperPressed && _dropperHover)
                {
                    _dropperHover = false;
                    _dropperPressed = false;
                    _dropperActive = true;
                    _dropperRelease = false;
                    _dropperCancel = false;
                    SuspendColorChange();

                    // enable the mouse hook for the dropper
                    _mouseHook = new MouseHook();
                    // From here on mouse events come from the MouseHook into OnDropperActivity,
                    // and the overrides above return early because _dropperActive is set.
                    _mouseHook.MouseEvent += new MouseEventHandler(this.OnDropperActivity);

                    // enable the magnifier
                    if (_magnifier == null || _magnifier.IsDisposed)
                    {
                        _magnifier = new Magnifier();
                    }
                    // Placed at the release point given in control coordinates.
                    _magnifier.Center = new Point(e.X, e.Y);
                    _magnifier.Show();

                    // repaint the dropper in its pressed state                
                    Invalidate(_dropperRect);
                }
                else if (_wheelSelectorPressed)
                {
                    // Only one pressed flag can be set per press, so the first match ends the drag
                    // and repaints that region.
                    _wheelSelectorPressed = false;
                    Invalidate(_wheelRect);
                }
                else if (_valueSelectorPressed)
                {
                    _valueSelectorPressed = false;
                    Invalidate(_valueRect);
                }
                else if (_alphaSelectorPressed)
                {
                    _alphaSelectorPressed = false;
                    Invalidate(_alphaRect);
                }
            }

            base.OnMouseUp(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (_dropperActive)
            {
                return;
            }

            PointF mousePoint = new PointF((float)e.X, (float)e.Y);

            // Each drag branch first moves the selector, clamped to its bar or to the wheel, then
            // reads the component back from the clamped position; the repaint and the event happen
            // only if the component actually changed.
            if (_wheelSelectorPressed)
            {
                UpdateWheelSelector(mousePoint);

                if (GetHueSataturationFromWheelSelector(ref _currentHue, ref _currentSaturation))
                {
                    // The whole control is repainted because hue and saturation also change the
                    // value bar, the alpha bar gradient and the preview.
                    Invalidate();
                    OnColorChanged(System.EventArgs.Empty);
                }
            }
            else if (_valueSelectorPressed)
            {
                UpdateValueSelctor(mousePoint);

                if (GetValueFromValueSelector(ref _currentValue))
                {
                    // The wheel is drawn at full value, so a value change leaves it alone and only
                    // the bars and the preview are repainted.
                    Invalidate(_valueRect);
                    Invalidate(_alphaRect);
                    Invalidate(_colorRect);
                    OnColorChanged(System.EventArgs.Empty);
                }
            }
            else if (_alphaSelectorPressed)
            {
                UpdateAlphaSelector(mousePoint);

                // Alpha affects only the alpha bar and the preview.
                if (GetAlphaFromAlphaSelector(ref _currentAlpha))
                {
                    Invalidate(_alphaRect);
                    Invalidate(_colorRect);
                    OnColorChanged(System.EventArgs.Empty);
                }
            }
            else if (_dropperRect.Contains(e.X, e.Y))
            {
                // When nothing is being dragged, hover over the dropper icon is tracked, and the
                // icon is invalidated only when the state flips so plain moves cause no repaint.
                if (!_dropperHover)
                {
                    _dropperHover = true;
                    Invalidate(_dropperRect);
                }
            }
            else if (_dropperHover)
            {
                _dropperHover = false;
                Invalidate(_dropperRect);
            }

            base.OnMouseMove(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // While SuspendPaint is in effect nothing is drawn, not even the copy from the back
            // buffer.
            if (_paintSuspended)
            {
                return;
            }

            // All drawing goes into _painting, which keeps its contents between paints, so regions
            // outside the clip keep what was drawn earlier. _painting is created in OnLayout, so
            // painting relies on layout having run.
            using (Graphics g = Graphics.FromImage(_painting))
            {
                // paint the color wheel
                if (e.ClipRectangle.IntersectsWith(_wheelRect))
                {
                    // The background is filled first so the wheel corners and anything left from
                    // the previous frame, such as the old selector circle, are erased.
                    g.FillRectangle(_backgroundBrush, _wheelRect);
                    BlitColorWheel(g);
                    PaintColorWheelSelector(g);
                }

                // Paint the Value bar
                if (e.ClipRectangle.IntersectsWith(_valueRect))
                {
                    g.FillRectangle(_backgroundBrush, _valueRect);
                    // The value and alpha bars take their color from SelectedColor, so they follow
                    // the current hue and saturation.
                    PaintValueBar(g, SelectedColor);
                    PaintValueBarSelector(g);
                }

                // Paint the Alpha bar
                if (e.ClipRectangle.IntersectsWith(_alphaRect))
                {
                    g.FillRectangle(_backgroundBrush, _alphaRect);
                    PaintAlphaBar(g, SelectedColor);
                    PaintAlphaBarSelector(g);
                }

                // Paint selected color preview
                if (e.ClipRectangle.IntersectsWith(_colorRect))
                {
                    PaintSelectedColor(g);
                }

                // Paint the dropper
                if (e.ClipRectangle.IntersectsWith(_dropperRect))
                {
                    PaintDropper(g);
                }

                // paint border only when we're repainting the entire client area.
                if (e.ClipRectangle.Contains(ClientRectangle))
                {
                    // The border is drawn only when the clip covers the whole client area; partial
                    // repaints of inner regions never touch the border pixels.
                    PaintBorder(g);
                }
            }

            // Blit the end result into the control's drawing surface
            e.Graphics.DrawImage(_painting, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel);
        }

        /// <summary>
        /// Copies the cached wheel bitmap to the inner circle's position; the bitmap is null when
        /// the last layout had no room for a wheel.
        /// </summary>
        private void BlitColorWheel(Graphics g)
        {
            if (_colorWheel != null)
            {
                g.DrawImageUnscaled(_colorWheel, _wheelCircleRect);
            }
        }

        /// <summary>
        /// Renders the wheel once per layout into _colorWheel: a path gradient whose rim runs
        /// through _colorCount fully saturated hues and fades to white at the center, so distance
        /// from the center matches saturation and angle matches hue, as UpdateWheelSelector
        /// assumes.
        /// </summary>
        private void PaintColorWheel(Graphics g)
        {
            if (_wheelRect.Width <= 0 || _wheelRect.Height <= 0)
            {
                return;
            }

            // Paint it
            PointF wheelLocalCenter = new PointF(_wheelCenter.X - _wheelCircleRect.Left,
                                                          _wheelCenter.Y - _wheelCircleRect.Top);

            // The center is shifted into bitmap coordinates because _colorWheel starts at the
            // corner of _wheelCircleRect, not at the control origin.
            using (PathGradientBrush brush = new PathGradientBrush(GetGradientEdgePoints(_wheelRadius, wheelLocalCenter)))
            {
                brush.CenterColor = Color.White;
                brush.CenterPoint = wheelLocalCenter;
                brush.SurroundColors = GetGradientEdgeColors();
                // Edge points and colors line up index by index: point i sits at angle i * 360 /
                // _colorCount and carries the hue of the same angle.
                g.FillEllipse(brush, 0, 0, _wheelCircleRect.Width, _wheelCircleRect.Height);
            }

        }

        /// <summary>
        /// Value is forced to 1 so the bar runs from the full-brightness version of the current hue
        /// and saturation at the top down to black at the bottom, matching
        /// GetValueFromValueSelector, where the top means value 1. When the selected color is
        /// black, hue and saturation come back as 0, so the bar runs from white to black.
        /// </summary>
        private void PaintValueBar(Graphics g, Color c)
        {
            // get the desired color for the value bar
            float hue, sat, val;
            ColortoHSV(c, out hue, out sat, out val);
            val = 1;
            Color gradColor = HSVtoColor(hue, sat, val);


            // paint it!
            using (LinearGradientBrush brush = new LinearGradientBrush(_valueBarRect,
                                                        gradColor,
                                                        Color.Black,
                                                        LinearGradientMode.Vertical))
            {
                g.FillRectangle(brush, _valueBarRect);
            }
        }

        private void PaintAlphaBar(Graphics g, Color c)
        {
            // Paint the transparency brush
            g.CompositingMode = CompositingMode.SourceCopy;
            // SourceCopy replaces whatever the previous frame left with the opaque checkerboard,
            // so the translucent gradient is never blended over an old gradient.
            g.FillRectangle(_alphaBrush, _alphaBarRect);

            // and then the actual gradient on top of it.
            g.CompositingMode = CompositingMode.SourceOver;

            // SourceOver is restored before this so the gradient, transparent on the left and
            // opaque on the right, blends over the checkerboard; it also leaves the shared
            // Graphics in the mode the later painters expect.
            using (LinearGradientBrush brush = new LinearGradientBrush(_alphaBarRect,
                                                                        Color.FromArgb(0, c),
                                                                        Color.FromArgb(255, c),
                                                                        LinearGradientMode.Horizontal))
            {
                g.FillRectangle(brush, _alphaBarRect);
            }
        }

        private void PaintColorWheelSelector(Graphics g)
        {
            // Outline only, in the foreground pen, around the square set by UpdateWheelSelector.
            g.DrawEllipse(_foregroundPen, _wheelSelectorRect);
        }

        private void PaintValueBarSelector(Graphics g)
        {
            // The selector rectangles are kept as floats and rounded for the integer DrawRectangle
            // overload.
            g.DrawRectangle(_foregroundPen, Rectangle.Round(_valueSelectorRect));
        }

        private void PaintAlphaBarSelector(Graphics g)
        {
            g.DrawRectangle(_foregroundPen, Rectangle.Round(_alphaSelectorRect));
        }

        /// <summary>
        /// Same two passes as the alpha bar: the checkerboard is copied in, then the color with its
        /// own alpha is blended over it.
        /// </summary>
        private void PaintSelectedColor(Graphics g)
        {
            // Paint the transparency brush
            g.CompositingMode = CompositingMode.SourceCopy;
            g.FillRectangle(_alphaBrush, _colorRect);

            // and the color on top
            g.CompositingMode = CompositingMode.SourceOver;

            // Paint the color
            using (SolidBrush brush = new SolidBrush(SelectedColor))
            {
                g.FillRectangle(brush, _colorRect);
            }
        }

        /// <summary>
        /// Image 1 of imgDropper is the hover image and image 0 the normal one, so the list needs
        /// at least two entries.
        /// </summary>
        private void PaintDropper(Graphics g)
        {
            if (_dropperHover)
            {
                g.DrawImageUnscaled(imgDropper.Images[1], _dropperRect);
            }
            else
            {
                g.DrawImageUnscaled(imgDropper.Images[0], _dropperRect);
            }
        }

        /// <summary>
        /// Fills the four edge strips built by OnLayout with the foreground pen's brush; the pen's
        /// width plays no part here.
        /// </summary>
        private void PaintBorder(Graphics g)
        {
            if (_borderWidth > 0)
            {
                g.FillRectangles(_foregroundPen.Brush, _borderRects);
            }
        }

        /// <summary>
        /// GDI objects, the magnifier and the lookup arrays are released only when disposing; the
        /// mouse hook is released whenever the dropper is still active, on either path.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_foregroundPen != null)
                {
                    _foregroundPen.Dispose();
                    _foregroundPen = null;
                }
                if (_backgroundBrush != null)
                {
                    _backgroundBrush.Dispose();
                    _backgroundBrush = null;
                }
                if (_alphaBrush != null)
                {
                    _alphaBrush.Dispose();
                    _alphaBrush = null;
                }
                if (_painting != null)
                {
                    _painting.Dispose();
                    _painting = null;
                }
                if (_colorWheel != null)
                {
                    _colorWheel.Dispose();
                    _colorWheel = null;
                }
                if (_magnifier != null)
                {
                    _magnifier.Dispose();
                    _magnifier = null;
                }
                _borderRects = null;
                _hiddenProperties = null;
                _hiddenEvents = null;
                _culture = null;

            }

            if (_dropperActive && _mouseHook != null)
            {
                _mouseHook.Dispose();
                _mouseHook = null;
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Recomputes every region from the control size. For a 200 by 200 control with no border:
        /// barWidth 6, usable area (2,2,196,196), wheel 157 square at (2,2), inner circle
        /// (8,8,145,145) with center (80.5,80.5) and radius 72.5, value region (159,2,39,157),
        /// alpha region (2,159,157,39), preview (165,165,27,27).
        /// </summary>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            // get a rectangle reflecting the full area inside of the border (if any)
            Rectangle newClientRect = this.DisplayRectangle;

            // Border strips are stored for PaintBorder, and the usable area shrinks by the border
            // on every side.
            if (_borderWidth > 0)
            {
                Rectangle borderRectTop = new Rectangle(0, 0, Width, _borderWidth);
                Rectangle borderRectBottom = new Rectangle(0, Height - _borderWidth, Width, _borderWidth);
                Rectangle borderRectLeft = new Rectangle(0, 0, _borderWidth, Height);
                Rectangle borderRectRight = new Rectangle(Width - _borderWidth, 0, _borderWidth, Height);

                _borderRects = new Rectangle[] { borderRectTop, borderRectBottom, borderRectLeft, borderRectRight };

                newClientRect = new Rectangle(_borderWidth,
                                              _borderWidth,
                                              Width - 2 * _borderWidth,
                                              Height - 2 * _borderWidth);
            }


            int COLOR_GAP = 2;

            // barWidth is the inset between each region and its bar. (dim - 100) / 6 is integer
            // division and the result is then clamped to 2..6; for dim 200 it is 16, so 6 is used.
            int dim = System.Math.Min(Width, Height);
            int barWidth = (int)Math.Ceiling((double)((dim - 100) / 6));

            if (barWidth > 6)
            {
                barWidth = 6;
            }
            else if (barWidth < 2)
            {
                barWidth = 2;
            }
            // A two-pixel gap on each side keeps the regions off the control's edge.
            newClientRect = new Rectangle(newClientRect.Left + COLOR_GAP,
                                          newClientRect.Top + COLOR_GAP,
                                          newClientRect.Width - 2 * COLOR_GAP,
                                          newClientRect.Height - 2 * COLOR_GAP);

            // Set aside some space on the right for the scroll graduations
            int newWidth = (int)Math.Round(newClientRect.Width * 0.8f, 0);

            // Set aside some space on the bottom for the information display
            int newHeight = (int)Math.Round(newClientRect.Height * 0.8f, 0);

            // The wheel takes about 80 percent of the smaller side, but is capped so that at least
            // 10 + 2 * barWidth pixels remain on the right for the value bar.
            int side = System.Math.Min(newWidth, newHeight);

            side = System.Math.Min(side, newClientRect.Width - (10 + 2 * barWidth));

            // Create the rectangle for the wheel
            _wheelRect = new Rectangle(newClientRect.Left,
                                       newClientRect.Top,
                                       side,
                                       side);
            // and the inner circle
            _wheelCircleRect = new Rectangle(_wheelRect.Left + barWidth,
                                              _wheelRect.Top + barWidth,
                                              _wheelRect.Width - 2 * barWidth,
                                              _wheelRect.Height - 2 * barWidth);

            // Center and radius of the inner circle are the reference for all wheel selector math
            // in RectToPolar and PolarToRect.
            _wheelCenter = new PointF(_wheelCircleRect.Left + _wheelCircleRect.Width / 2.0f,
                                     _wheelCircleRect.Top + _wheelCircleRect.Height / 2.0f);
            _wheelRadius = (float)Math.Min(_wheelCircleRect.Width / 2.0, _wheelCircleRect.Height / 2.0);


            // The cached wheel is rebuilt on every layout because its size follows the control
            // size; with no room it stays null and BlitColorWheel skips it.
            if (_colorWheel != null)
            {
                _colorWheel.Dispose();
                _colorWheel = null;
            }
            if (_wheelRect.Width > 0 && _wheelRect.Height > 0)
            {
                _colorWheel = new Bitmap(Math.Max(_wheelCircleRect.Width, 1), Math.Max(_wheelCircleRect.Height, 1));
                using (Graphics g = Graphics.FromImage(_colorWheel))
                {
                    PaintColorWheel(g);
                }
            }

            // The value region takes everything right of the wheel. Its bar matches the inner
            // circle vertically, so values 1 and 0 line up with the circle's top and bottom.
            _valueRect = new Rectangle(_wheelRect.Right,
                                       _wheelRect.Top,
                                       (newClientRect.Right - _wheelRect.Right),
                                       _wheelRect.Height);
            _valueBarRect = new Rectangle(_valueRect.Left + barWidth,
                                          _wheelCircleRect.Top,
                                          _valueRect.Width - 2 * barWidth,
                                          _wheelCircleRect.Height);

            // The alpha region takes everything below the wheel, and its bar matches the inner
            // circle horizontally.
            _alphaRect = new Rectangle(_wheelRect.Left,
                                        _wheelRect.Bottom,
                                        _wheelRect.Width,
                                        newClientRect.Bottom - _wheelRect.Bottom);
            _alphaBarRect = new Rectangle(_wheelCircleRect.Left,
                                        _alphaRect.Top + barWidth,
                                        _wheelCircleRect.Width,
                                        _alphaRect.Height - 2 * barWidth);

            // The preview sits in the corner right of the alpha region and below the value region,
            // inset by barWidth.
            _colorRect = new Rectangle(_wheelRect.Right + barWidth,
                                        _wheelRect.Bottom + barWidth,
                                        _valueRect.Width - 2 * barWidth,
                                        _alphaRect.Height - 2 * barWidth);

            // The dropper icon occupies the 16 by 16 top-left corner over the wheel rectangle;
            // OnMouseDown checks the dropper before the wheel.
            _dropperRect = new Rectangle(newClientRect.Left, newClientRect.Top, 16, 16);


            // Selectors are recomputed from the stored components because their pixel positions
            // depend on the new regions.
            UpdateWheelSelector(_currentHue, _currentSaturation);
            UpdateValueSelector(_currentValue);
            UpdateAlphaSelector(_currentAlpha);


            if (_painting != null)
            {
                _painting.Dispose();
                _painting = null;
            }
            // A new back buffer the size of the whole control, cleared to BackColor so any area no
            // painter fills shows the background.
            _painting = new Bitmap(Width, Height);
            using (Graphics g = Graphics.FromImage(_painting))
            {
                g.Clear(BackColor);
            }

            // Skipped while painting is suspended; ResumePaint invalidates instead.
            if (!_paintSuspended)
            {
                Invalidate();
            }

            base.OnLayout(levent);
        }

        protected override void OnLocationChanged(EventArgs e)
        {
            // A full repaint on move; this also redraws the border, which is painted only when the
            // clip covers the whole client area.
            Invalidate();
            base.OnLocationChanged(e);
        }

        /// <summary>
        /// Replaces the background brush, clears the back buffer to the new color and repaints
        /// everything, since every region's fill depends on it. During construction _painting is
        /// null, so only the brush is made.
        /// </summary>
        protected override void OnBackColorChanged(EventArgs e)
        {
            if (_backgroundBrush != null)
            {
                _backgroundBrush.Dispose();
                _backgroundBrush = null;
            }
            _backgroundBrush = new SolidBrush(BackColor);

            base.OnBackColorChanged(e);

            if (_painting != null)
            {
                using (Graphics g = Graphics.FromImage(_painting))
                {
                    g.Clear(BackColor);
                }

                Invalidate();
            }
        }

        protected override void OnForeColorChanged(EventArgs e)
        {
            if (_foregroundPen != null)
            {
                _foregroundPen.Dispose();
                _foregroundPen = null;
            }

            // The pen is made with the current border width, which is 0 when the constructor calls
            // this; PaintBorder uses only the pen's brush.
            _foregroundPen = new Pen(ForeColor, _borderWidth);

            base.OnForeColorChanged(e);
        }

        /// <summary>
        /// The single gate for ColorChanged: while changes are suspended during a dropper session
        /// every call is dropped, and ResumeColorChange raises at most one event afterwards.
        /// </summary>
        protected void OnColorChanged(EventArgs args)
        {
            if (_colorChangeSuspended)
            {
                return;
            }

            // raise the event
            if (ColorChanged != null)
            {
                ColorChanged(this, args);
            }
        }

        /// <summary>
        /// Handles each mouse event the MouseHook reports while the dropper runs. The magnifier is
        /// recentered on every event and its Color is read. Moves before any release preview that
        /// color, a left release keeps it, a right release marks a cancel, and an event with a
        /// nonzero click count after that shuts the dropper down.
        /// </summary>
        protected void OnDropperActivity(object sender, MouseEventArgs e)
        {
            // disable all to prevent crashes
            if (_magnifier == null)
            {
                // Without a magnifier there is no color source, so the hook is dropped and events
                // resume, keeping whatever color is current.
                if (_mouseHook != null)
                {
                    _mouseHook.Dispose();
                    _mouseHook = null;
                }
                Cursor = Cursors.Default;
                ResumeColorChange(false);

                return;
            }

            // The wheel delta reported by the hook drives the magnifier zoom.
            _magnifier.Zoom(e.Delta);
            _magnifier.Center = new Point(e.X, e.Y);
            Color lastColor = _magnifier.Color;

            // Mouse move: update the color
            if (e.Button == MouseButtons.None && !_dropperRelease)
            {
                // The SelectedColor setter raises no event here because color changes are
                // suspended, but the control still repaints with the preview color.
                if (SelectedColor != lastColor)
                {
                    SelectedColor = lastColor;
                    Invalidate();
                }
            }
            // Mouse release: fire color change event
            else if (e.Clicks == 0)
            {
                // After the first release, moves no longer change the color, because the first
                // branch requires _dropperRelease to be false.
                _dropperRelease = true;

                if (e.Button == MouseButtons.Left)
                {
                    if (SelectedColor != lastColor)
                    {
                        SelectedColor = lastColor;
                        Invalidate();
                    }
                    _dropperCancel = false;
                }
                else if (e.Button == MouseButtons.Right)
                {
                    // A right release only marks the cancel; the previewed color stays until
                    // shutdown restores the saved one.
                    _dropperCancel = true;
                }
            }
            // Mouse double-click: keep the last color and shut down
            else
            {
                // unhook
                if (_mouseHook != null)
                {
                    _mouseHook.Dispose();
                    _mouseHook = null;
                }

                // clean up
                if (_magnifier != null)
                {
                    _magnifier.Dispose();
                    _magnifier = null;
                }
                Cursor = Cursors.Default;

                // Clearing _dropperActive hands mouse handling back to the overrides.
                // ResumeColorChange then either restores the saved color with no event (cancel) or
                // raises one ColorChanged if the color differs from the one saved at activation.
                _dropperActive = false;
                _dropperRelease = false;
                ResumeColorChange(_dropperCancel);
                Focus();
            }
        }

        #endregion

        #region Optimized redraw override

        [SecurityPermissionAttribute(SecurityAction.LinkDemand, UnmanagedCode = true)]
        protected override void WndProc(ref Message m)
        {
            // Non-client paint can cover part of the client area, so the affected part is worked
            // out and invalidated for the control's own paint to redraw.
            if (m.Msg == 0x0085) // WM_NCPAINT
            {
                Rectangle updateRect;
                using (Graphics graphics = this.CreateGraphics())
                {
                    // A wParam of 1 means the whole frame; otherwise it is a region handle in
                    // screen coordinates, which is clipped to the client area in screen
                    // coordinates and mapped back to client coordinates.
                    if (m.WParam.ToInt32() == 1)
                    {
                        updateRect = this.ClientRectangle;
                    }
                    else
                    {
                        using (Region region = Region.FromHrgn(m.WParam))
                        {
                            region.Intersect(this.RectangleToScreen(this.ClientRectangle));
                            updateRect = this.RectangleToClient(Rectangle.Round(region.GetBounds(graphics)));
                        }
                    }
                    this.Invalidate(updateRect);
                }
            }

            // Always passed on so the frame itself is still painted.
            base.WndProc(ref m);
        }

        #endregion

        #region Public interface

        /// <summary>
        /// Suspends OnPaint and the invalidation at the end of OnLayout until ResumePaint is
        /// called.
        /// </summary>
        protected void SuspendPaint()
        {
            _paintSuspended = true;
        }

        /// <summary>
        /// Repaints only the given rectangle after resuming.
        /// </summary>
        protected void ResumePaint(Rectangle rect)
        {
            _paintSuspended = false;
            Invalidate(rect);
        }

        protected void ResumePaint()
        {
            ResumePaint(ClientRectangle);
        }

        /// <summary>
        /// Saves the color at the moment of suspension; ResumeColorChange compares against it or
        /// restores it.
        /// </summary>
        protected void SuspendColorChange()
        {
            _colorChangeSuspended = true;
            _savedColor = SelectedColor;
        }

        /// <summary>
        /// With restoreLastColor, the saved color is assigned while events are still suspended, so
        /// the restore raises no ColorChanged. Otherwise events resume, and one ColorChanged fires
        /// only if the color differs from the saved one.
        /// </summary>
        protected void ResumeColorChange(bool restoreLastColor)
        {
            if (restoreLastColor)
            {
                SelectedColor = _savedColor;
                _colorChangeSuspended = false;
            }
            else
            {
                _colorChangeSuspended = false;

                if (SelectedColor != _savedColor)
                {
                    OnColorChanged(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// One fully saturated, full-value hue per edge point; with _colorCount 360, entry 90 is
        /// hue 90, which is (127,255,0).
        /// </summary>
        private Color[] GetGradientEdgeColors()
        {
            Color[] edges = new Color[_colorCount];

            for (int i = 0; i < _colorCount; i++)
            {
                edges[i] = HSVtoColor(
                    (float)(i * 360) / (float)(_colorCount),
                    1.0f,
                    1.0f);
            }

            return edges;
        }

        /// <summary>
        /// Rim points on a circle of the given radius, one per hue step, in the same order as
        /// GetGradientEdgeColors. For example, radius 72.5 at angle 0 gives the center plus (72, 0)
        /// after flooring.
        /// </summary>
        private PointF[] GetGradientEdgePoints(float radius, PointF center)
        {
            PointF[] edges = new PointF[_colorCount];

            for (int i = 0; i < _colorCount; i++)
            {
                edges[i] = PolarToRect(radius, (float)(i * 360) / (float)(_colorCount), center);
            }

            return edges;
        }

        /// <summary>
        /// Angle is in degrees, counterclockwise from the positive X axis as seen on screen; Y is
        /// subtracted because screen Y grows downward. Offsets are floored to whole pixels, so
        /// radius 10 at angle 0 gives (cx + 10, cy).
        /// </summary>
        private PointF PolarToRect(float radius, float angle, PointF center)
        {
            float theta = angle / DEGREES_PER_RADIAN;

            return new PointF((float)(center.X + Math.Floor(radius * Math.Cos(theta))), (float)(center.Y - Math.Floor(radius * Math.Sin(theta))));
        }

        /// <summary>
        /// Inverse of PolarToRect: radius is the distance, and angle is in degrees in [0,360) with
        /// the same screen orientation. A point up and to the right, relative (10,-10), gives
        /// atan(-1) = -45, negated to 45. Axis cases are handled first to avoid dividing by zero;
        /// the exact center reports radius 0 and angle 90.
        /// </summary>
        private void RectToPolar(PointF point, PointF center, out float radius, out float angle)
        {
            PointF newRelative = new PointF(point.X - center.X, point.Y - center.Y);


            // Calculate the radius (Pythagorean theorem)
            radius = (float)Math.Sqrt(newRelative.X * newRelative.X + newRelative.Y * newRelative.Y);

            // avoid trouble in the Atan algorithm below
            angle = 0;
            if (newRelative.X == 0)
            {
                if (newRelative.Y > 0)
                {
                    angle = 270;
                }
                else
                {
                    angle = 90;
                }

                return;
            }

            if (newRelative.Y == 0)
            {
                if (newRelative.X > 0)
                {
                    angle = 0;
                }
                else
                {
                    angle = 180;
                }

                return;
            }


            // Calculate the angle (in the 0-360 degrees range)
            // taking into account the center and the mouse position
            angle = (float)(-Math.Atan(newRelative.Y / newRelative.X) * (180 / (double)(float)Math.PI));

            // Atan covers only -90..90, so points left of the center are shifted by 180: relative
            // (-10,10) gives 45 + 180 = 225, lower left. Any remaining negative angle wraps by
            // 360.
            if (newRelative.X < 0)
            {
                angle += 180;
            }
            if (angle < 0)
            {
                angle += 360;
            }
        }

        /// <summary>
        /// Clamps the inputs, then applies the six-sector HSV formula. For hue 90, saturation 1,
        /// value 1 the sector is 1 with f 0.5, so red 0.5, green 1 and blue 0, which truncate to
        /// (127,255,0). The result is always opaque; callers add their own alpha.
        /// </summary>
        private Color HSVtoColor(float hue, float saturation, float value)
        {
            if (hue > 360.0)
            {
                hue = 360;
            }
            else if (hue < 0.0)
            {
                hue = 0;
            }

            if (saturation > 1.0)
            {
                saturation = 1;
            }
            else if (saturation < 0.0)
            {
                saturation = 0;
            }

            if (value > 1.0)
            {
                value = 1;
            }
            else if (value < 0.0)
            {
                value = 0;
            }

            // Initialize values to zero
            double red = 0;
            double green = 0;
            double blue = 0;

            // Saturation 0 is a gray at the given value, whatever the hue.
            if (saturation == 0)
            {
                // Color is on black-and-white center line
                // Achromatic color: there is no hue
                red = value;
                green = value;
                blue = value;
            }
            else
            {
                // Chormatic color: there is a hue

                hue = hue / 60; // h is now in [0,6)

                int i;
                double o1, o2, o3, f;

                i = (int)Math.Floor(hue);       // nearest integer below h
                f = hue - i;

                o1 = value * (1 - saturation);
                o2 = value * (1 - saturation * f);
                o3 = value * (1 - saturation * (1 - f));

                switch (i)
                {
                    case 0:
                        red = value;
                        green = o3;
                        blue = o1;
                        break;
                    case 1:
                        red = o2;
                        green = value;
                        blue = o1;
                        break;
                    case 2:
                        red = o1;
                        green = value;
                        blue = o3;
                        break;
                    case 3:
                        red = o1;
                        green = o2;
                        blue = value;
                        break;
                    case 4:
                        red = o3;
                        green = o1;
                        blue = value;
                        break;
                    case 5:
                        red = value;
                        green = o1;
                        blue = o2;
                        break;
                }
            }
            return Color.FromArgb((int)(red * 255.0),
                                  (int)(green * 255.0),
                                  (int)(blue * 255.0));
        }

        /// <summary>
        /// Piecewise interpolation on a hue angle. rh is wrapped by one 360 step; below 60 it ramps
        /// from rm1 to rm2, up to 180 it gives rm2, up to 240 it ramps back, and beyond that it
        /// stays rm1. The result is scaled to a byte, so rm1 0, rm2 1 and rh 30 return 127.
        /// </summary>
        private byte ToRGB(float rm1, float rm2, float rh)
        {
            if (rh > 360.0f)
            {
                rh -= 360.0f;
            }
            else if (rh < 0.0f)
            {
                rh += 360.0f;
            }

            if (rh < 60.0f)
            {
                rm1 = rm1 + (rm2 - rm1) * rh / 60.0f;
            }
            else if (rh < 180.0f)
            {
                rm1 = rm2;
            }
            else if (rh < 240.0f)
            {
                rm1 = rm1 + (rm2 - rm1) * (240.0f - rh) / 60.0f;
            }

            return (byte)(rm1 * 255);
        }

        /// <summary>
        /// Value is the largest channel, saturation is the spread divided by the largest, and hue
        /// comes from which channel is largest. (255,128,0) gives value 1, saturation 1 and hue
        /// about 30; (255,0,128) gives a raw hue of about -30, wrapped to about 330. Grays and
        /// black give hue 0 and saturation 0, so no earlier hue survives them.
        /// </summary>
        private void ColortoHSV(Color color, out float hue, out float saturation, out float value)
        {
            float min, max, delta;

            float R = color.R / 255f;
            float G = color.G / 255f;
            float B = color.B / 255f;

            hue = 0;
            saturation = 0;
            value = 0;

            min = (float)Math.Min(Math.Min(R, G), B);
            max = (float)Math.Max(Math.Max(R, G), B);
            value = max;				// v

            delta = max - min;

            if (max == 0 || delta == 0)
            {
                // R, G, and B must be 0, or all the same.
                // In this case, S is 0, and H is undefined.
                // Using H = 0 is as good as any...
                saturation = 0;
                hue = 0;
            }
            else
            {
                saturation = delta / max;

                if (R == max)
                {
                    hue = (G - B) / delta;
                }
                else if (G == max)
                {
                    hue = 2 + (B - R) / delta;
                }
                else
                {
                    hue = 4 + (R - G) / delta;
                }
            }

            hue *= 60;
            if (hue < 0.0f)
            {
                hue += 360;
            }
        }

        /// <summary>
        /// Saturation scales the distance from the center and hue is the angle: saturation 0.5, hue
        /// 0 and radius 72.5 put the selector floor(36.25) = 36 pixels right of the center.
        /// </summary>
        private void UpdateWheelSelector(float hue, float saturation)
        {
            // Calculate the position of the selector
            float offsetRadius = saturation * _wheelRadius;
            UpdateWheelSelector(PolarToRect(offsetRadius, hue, _wheelCenter));
        }

        /// <summary>
        /// Points outside the wheel are projected onto the rim along the same angle, so dragging
        /// past the edge keeps the hue and pins saturation at 1.
        /// </summary>
        private void UpdateWheelSelector(PointF point)
        {
            // Is the wheel selector inside the color wheel area?
            float radius, angle;
            RectToPolar(point, _wheelCenter, out radius, out angle);

            if (radius > _wheelRadius)
            {
                // No: force it inside the circle
                _wheelSelectorCenter = PolarToRect(_wheelRadius,
                                                   angle,
                                                   _wheelCenter);
            }
            else
            {
                _wheelSelectorCenter = point;
            }

            // Get the new bounding square
            _wheelSelectorRect = new RectangleF(_wheelSelectorCenter.X - _wheelSelectorRadius,
                                                _wheelSelectorCenter.Y - _wheelSelectorRadius,
                                                2 * _wheelSelectorRadius,
                                                2 * _wheelSelectorRadius);
        }

        /// <summary>
        /// Maps value 1 to the bar's top and 0 to its bottom; with a 145-pixel bar running from 8
        /// to 153, value 0.5 lands at Y 80.5.
        /// </summary>
        private void UpdateValueSelector(float value)
        {
            if (value > 1)
            {
                value = 1.0f;
            }
            else if (value < 0)
            {
                value = 0;
            }
            UpdateValueSelctor(new PointF(0,
                                          _valueBarRect.Bottom - value * (float)_valueBarRect.Height));
        }

        /// <summary>
        /// Clamps Y to the bar and builds a marker 4 pixels high, starting 3 pixels above it, 2
        /// pixels wider than the bar on each side but kept 1 pixel inside the value region. Only Y
        /// matters; the point's X is ignored.
        /// </summary>
        private void UpdateValueSelctor(PointF point)
        {
            _valueSelectorY = point.Y;
            if (_valueSelectorY > _valueBarRect.Bottom)
            {
                // Move the selector to the bottom of the bar
                _valueSelectorY = _valueBarRect.Bottom;
            }
            else if (_valueSelectorY < _valueBarRect.Top)
            {
                // Move the selector to the top of the bar
                _valueSelectorY = _valueBarRect.Top;
            }

            _valueSelectorRect = new RectangleF(Math.Max(_valueBarRect.Left - 2, _valueRect.Left + 1),
                                                (int)Math.Max(_valueSelectorY - 3.0f, _valueRect.Top + 1),
                                                Math.Min(_valueBarRect.Width + 4, _valueRect.Width - 2),
                                                4);
        }

        /// <summary>
        /// Alpha 0 maps to the bar's left edge and 255 to its right edge; on a 145-pixel bar
        /// starting at 8, alpha 255 is X 153.
        /// </summary>
        private void UpdateAlphaSelector(byte alpha)
        {
            UpdateAlphaSelector(new PointF(_alphaBarRect.Left + (float)alpha / 0xFF * _alphaBarRect.Width, 0));
        }

        /// <summary>
        /// Horizontal twin of UpdateValueSelctor: X is clamped to the bar and the marker is 4
        /// pixels wide, 2 pixels taller than the bar at each end but kept inside the alpha region;
        /// the point's Y is ignored.
        /// </summary>
        private void UpdateAlphaSelector(PointF point)
        {
            _alphaSelectorX = point.X;
            if (_alphaSelectorX > _alphaBarRect.Right)
            {
                // Snap to right edge
                _alphaSelectorX = _alphaBarRect.Right;
            }
            else if (_alphaSelectorX < _alphaBarRect.Left)
            {
                // Snap to left edge
                _alphaSelectorX = _alphaBarRect.Left;
            }

            _alphaSelectorRect = new RectangleF((int)Math.Max(_alphaSelectorX - 3.0f, _alphaRect.Left + 1),
                                                Math.Max(_alphaBarRect.Top - 2, _alphaRect.Top + 1),
                                                4,
                                                Math.Min(_alphaBarRect.Height + 4, _alphaRect.Height - 2));
        }

        /// <summary>
        /// Reads hue and saturation back from the selector center, so they reflect the clamped and
        /// floored position rather than the raw mouse point. Returns whether either changed, so
        /// callers can skip redundant repaints and events.
        /// </summary>
        private bool GetHueSataturationFromWheelSelector(ref float hue, ref float saturation)
        {
            // Remember the original values
            float oldHue = hue;
            float oldSaturation = saturation;

            // Update the hue and saturation values
            RectToPolar(_wheelSelectorCenter, _wheelCenter, out saturation, out hue);
            // Distance divided by radius. The cap covers floored rim points, whose negative
            // offsets round outward and can leave them slightly past the radius.
            saturation = saturation / _wheelRadius;
            if (saturation > 1.0f)
            {
                saturation = 1.0f;
            }

            // Return true if they changed
            return hue != oldHue || saturation != oldSaturation;
        }

        /// <summary>
        /// Inverse of UpdateValueSelector: Y 80.5 on a bar from 8 to 153 gives (153 - 80.5) / 145 =
        /// 0.5.
        /// </summary>
        private bool GetValueFromValueSelector(ref float value)
        {
            float oldValue = value;

            value = (_valueBarRect.Bottom - _valueSelectorY) / (float)_valueBarRect.Height;
            if (value < 0)
            {
                value = 0;
            }
            else if (value > 1)
            {
                value = 1;
            }

            return value != oldValue;
        }

        /// <summary>
        /// Position divided by width, clamped, then truncated to a byte: X 80.5 on a bar starting
        /// at 8 and 145 wide gives 0.5, then 127.
        /// </summary>
        private bool GetAlphaFromAlphaSelector(ref byte alpha)
        {
            byte oldValue = alpha;

            float tempAlpha = (_alphaSelectorX - _alphaBarRect.Left) / (float)_alphaBarRect.Width;
            if (tempAlpha < 0)
            {
                tempAlpha = 0;
            }
            else if (tempAlpha > 1)
            {
                tempAlpha = 1;
            }

            alpha = (byte)(tempAlpha * 0xFF);

            return alpha != oldValue;
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Required method for Windows.Forms Class Composition Designer support -
        /// do not use the code editor to modify the contents of this method.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(ColorPicker));
            this.imgDropper = new System.Windows.Forms.ImageList(this.components);
            // 
            // imgDropper
            // 
            this.imgDropper.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit;
            this.imgDropper.ImageSize = new System.Drawing.Size(16, 16);
            this.imgDropper.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgDropper.ImageStream")));
            this.imgDropper.TransparentColor = System.Drawing.Color.Magenta;
        }
        #endregion

        #region Hide unwanted properties and events

        /// <summary>
        /// Gets the converter associated with this object.
        /// </summary>
        public TypeConverter GetConverter()
        {
            // The true argument makes TypeDescriptor use default reflection instead of calling
            // back into this ICustomTypeDescriptor, which would otherwise recurse.
            return TypeDescriptor.GetConverter(this, true);
        }
        /// <summary>
        /// Gets the events associated with this object, using the specified attributes as a filter.
        /// </summary>
        /// <param name="attributes"></param>
        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            // Events are gathered by reflection and passed through FilterEvents, so the names in
            // _hiddenEvents disappear from designers.
            EventDescriptorCollection events = TypeDescriptor.GetEvents(this, attributes, true);

            return FilterEvents(events);
        }
        /// <summary>
        /// Gets the events associated with this object.
        /// </summary>
        EventDescriptorCollection ICustomTypeDescriptor.GetEvents()
        {
            EventDescriptorCollection events = TypeDescriptor.GetEvents(this, true);

            return FilterEvents(events);

        }
        /// <summary>
        /// Gets the class name for this object, or null if the class does not have a name. 
        /// </summary>
        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this, true);
        }
        /// <summary>
        /// Gets the owner of the specified property. 
        /// </summary>
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // Every property descriptor reported here belongs to this control itself.
            return this;
        }
        /// <summary>
        /// Gets a collection of attributes for this object.
        /// </summary>
        public AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this, true);
        }
        /// <summary>
        /// Gets the properties for this object, using the specified attributes as a filter.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            // Properties are filtered the same way, against _hiddenProperties.
            PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(this, attributes, true);

            return FilterProperties(properties);

        }
        /// <summary>
        /// Gets the properties for this object.
        /// </summary>
        PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties()
        {
            PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(this, true);

            return FilterProperties(properties);
        }
        /// <summary>
        /// Gets the editor of the specified type.
        /// </summary>
        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }
        /// <summary>
        /// Gets the default property of this object.
        /// </summary>
        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }
        /// <summary>
        /// Gets the default event of this object.
        /// </summary>
        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this, true);
        }
        /// <summary>
        /// Gets the name of the class for this object. 
        /// </summary>
        public string GetClassName()
        {
            return TypeDescriptor.GetClassName(this, true);
        }


        /// <summary>
        /// Filters event members based on property name to allow calculated event hiding.
        /// </summary>
        /// <param name="events"></param>
        private EventDescriptorCollection FilterEvents(EventDescriptorCollection events)
        {
            // Matching uses DisplayName with ArrayList.Contains, so the comparison is exact and
            // case-sensitive, and a member whose display name differs from its code name is hidden
            // only if the display name is listed.
            ArrayList eventList = new ArrayList(_hiddenEvents);
            // A new collection is built instead of removing entries from the one TypeDescriptor
            // returned.
            EventDescriptorCollection showEvents = new EventDescriptorCollection(new EventDescriptor[0]);

            foreach (EventDescriptor eventDescriptor in events)
            {
                if (!eventList.Contains(eventDescriptor.DisplayName))
                {
                    showEvents.Add(eventDescriptor);
                }
            }

            return showEvents;
        }

        private PropertyDescriptorCollection FilterProperties(PropertyDescriptorCollection properties)
        {
            // Same filter as FilterEvents, applied to properties.
            ArrayList propList = new ArrayList(_hiddenProperties);
            PropertyDescriptorCollection showProps = new PropertyDescriptorCollection(new PropertyDescriptor[0]);

            foreach (PropertyDescriptor propertyDescriptor in properties)
            {
                if (!propList.Contains(propertyDescriptor.DisplayName))
                {
                    showProps.Add(propertyDescriptor);
                }
            }

            return showProps;
        }


        #endregion

        #region Drawing-related variables
        /// <summary>
        /// Whole wheel region, including the barWidth margin around the inner circle; used for clip
        /// tests and the background fill.
        /// </summary>
        private Rectangle _wheelRect = new Rectangle();
        /// <summary>
        /// Inner square occupied by the wheel disk and the _colorWheel bitmap.
        /// </summary>
        private Rectangle _wheelCircleRect = new Rectangle();
        private PointF _wheelCenter;
        /// <summary>
        /// Reference center and radius for the wheel math, set in OnLayout.
        /// </summary>
        private float _wheelRadius;
        private RectangleF _wheelSelectorRect;
        /// <summary>
        /// Selector center in control coordinates, inside or on the wheel circle once
        /// UpdateWheelSelector has run.
        /// </summary>
        private PointF _wheelSelectorCenter;
        private float _wheelSelectorRadius;
        /// <summary>
        /// Region right of the wheel; _valueBarRect is the gradient bar inside it.
        /// </summary>
        private Rectangle _valueRect = new Rectangle();
        private Rectangle _valueBarRect = new Rectangle();
        private RectangleF _valueSelectorRect;
        /// <summary>
        /// Clamped Y of the value marker; GetValueFromValueSelector reads the value from it.
        /// </summary>
        private float _valueSelectorY;
        private Rectangle _alphaRect = new Rectangle();
        private Rectangle _alphaBarRect = new Rectangle();
        private RectangleF _alphaSelectorRect;
        /// <summary>
        /// Clamped X of the alpha marker; GetAlphaFromAlphaSelector reads alpha from it.
        /// </summary>
        private float _alphaSelectorX;
        private Rectangle _colorRect = new Rectangle();
        private Rectangle _dropperRect = new Rectangle();

        /// <summary>
        /// Mouse state: at most one of the three selector flags is set per press, and the release
        /// clears it.
        /// </summary>
        private bool _mousePressed;
        private bool _wheelSelectorPressed;
        private bool _valueSelectorPressed;
        private bool _alphaSelectorPressed;
        private bool _dropperHover;
        /// <summary>
        /// Dropper lifecycle: hover and pressed arm it, active means the hook owns input, release
        /// marks the first button release, and cancel decides whether the saved color is restored.
        /// </summary>
        private bool _dropperPressed;
        private bool _dropperRelease;
        private bool _dropperActive;
        private bool _dropperCancel;
        private bool _paintSuspended;
        private bool _colorChangeSuspended;
        /// <summary>
        /// Color saved by SuspendColorChange.
        /// </summary>
        private Color _savedColor;
        #endregion

        #region Variables

        private CultureInfo _culture;

        // Border related values
        private int _borderWidth;
        private Rectangle[] _borderRects;

        // Color values
        private int _colorCount;
        /// <summary>
        /// Hue in degrees, in [0,360) when it comes from ColortoHSV or RectToPolar.
        /// </summary>
        private float _currentHue;
        private float _currentSaturation;   // [0..1]
        private float _currentValue;        // [0..1]
        private byte _currentAlpha;         // [0..255]

        // GDI variables
        private HatchBrush _alphaBrush;
        private SolidBrush _backgroundBrush;
        private Pen _foregroundPen;
        /// <summary>
        /// Back buffer the size of the control; OnPaint draws into it and copies the clip to the
        /// screen.
        /// </summary>
        private Bitmap _painting;
        /// <summary>
        /// Cached wheel image, rebuilt on every layout.
        /// </summary>
        private Bitmap _colorWheel;

        // Magnifier
        private ImageList imgDropper;
        private IContainer components;
        /// <summary>
        /// Supplies the picked color through its Color property during a dropper session; disposed
        /// and set to null when the session ends.
        /// </summary>
        private Magnifier _magnifier;
        /// <summary>
        /// Set only while a dropper session is running.
        /// </summary>
        private MouseHook _mouseHook;
        #endregion
    }
}
