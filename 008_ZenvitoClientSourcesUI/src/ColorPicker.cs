using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using System.Globalization;
using System.Threading;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Represents a simple windows forms control that allows a user to select the color using the mouse.
    /// </summary>
    [DefaultEvent("ColorChanged")]
    public class ColorPicker : System.Windows.Forms.Control, ICustomTypeDescriptor
    {
        #region Constants
        private const float DEGREES_PER_RADIAN = 360 / ((float)(2 * Math.PI));
        #endregion

        #region Fields
        #region Control Component Relative
        /// <summary>
        /// The wheel sensitive rectangle
        /// </summary>
        Rectangle _wheelRect;

        /// <summary>
        /// The rectangle residing the wheel
        /// </summary>
        Rectangle _wheelCircleRect;

        /// <summary>
        /// The point the center of the color wheel is located
        /// </summary>
        PointF _wheelCenter;

        /// <summary>
        /// The radius of the color wheel
        /// </summary>
        float _wheelRadius;

        /// <summary>
        /// The rectangle of the wheel selector
        /// </summary>
        RectangleF _wheelSelectorRect;

        /// <summary>
        /// The point the selector is located
        /// </summary>
        PointF _wheelSelectorCenter;

        /// <summary>
        /// The radius of the wheel selector
        /// </summary>
        float _wheelSelectorRadius;

        /// <summary>
        /// The rectangle for the Value bar
        /// </summary>
        Rectangle _valueRect;

        /// <summary>
        /// The rectangle for the Value bar gradient
        /// </summary>
        Rectangle _valueBarRect;

        /// <summary>
        /// The rectangle for the Value bar selector
        /// </summary>
        RectangleF _valueSelectorRect;

        /// <summary>
        /// The Y coordinate which the value selector is located at
        /// </summary>
        float _valueSelectorY;

        /// <summary>
        /// The rectangle for the alpha bar
        /// </summary>
        Rectangle _alphaRect;

        /// <summary>
        /// The rectangle for the alpha bar gradient
        /// </summary>
        Rectangle _alphaBarRect;

        /// <summary>
        /// The rectangle for the alpha bar selector
        /// </summary>
        RectangleF _alphaSelectorRect;

        /// <summary>
        /// The X coordinate which the alpha selector is located at
        /// </summary>
        float _alphaSelectorX;

        /// <summary>
        /// The rectangle for the selected Color
        /// </summary>
        Rectangle _colorRect;

        /// <summary>
        /// The rectangle in which the dropper button resides
        /// </summary>
        Rectangle _dropperRect;

        /// <summary>
        /// True when the mouse button is pressed
        /// </summary>
        bool _mousePressed;

        /// <summary>
        /// True when wheel selector is pressed
        /// </summary>
        bool _wheelSelectorPressed;

        /// <summary>
        /// True when Value selector is pressed
        /// </summary>
        bool _valueSelectorPressed;

        /// <summary>
        /// True when Alpah selector is pressed
        /// </summary>
        bool _alphaSelectorPressed;

        /// <summary>
        /// True while the mouse is hover the dropper
        /// </summary>
        bool _dropperHover;
        
        /// <summary>
        /// True when the dropper is pressed
        /// </summary>
        bool _dropperPressed;

        /// <summary>
        /// True when the dropper has been released
        /// </summary>
        bool _dropperRelease;

        /// <summary>
        /// True when the dropper is active
        /// </summary>
        bool _dropperActive;

        /// <summary>
        /// True when the current selection for dropper should be canceled
        /// </summary>
        bool _dropperCancel;
        #endregion

        /// <summary>
        /// True when the paint operation is suspended
        /// </summary>
        bool _paintSuspended;

        /// <summary>
        /// True when the color change notification is suspended
        /// </summary>
        bool _colorChangeSuspended;

        /// <summary>
        /// Color that is saved while notification is suspended
        /// </summary>
        Color _savedColor;

        /// <summary>
        /// The culture info for current control
        /// </summary>
        System.Globalization.CultureInfo _culture;

        /// <summary>
        /// The width of the border of the control
        /// </summary>
        int _borderWidth;

        /// <summary>
        /// The number of colors
        /// </summary>
        int _colorCount;

        /// <summary>
        /// The current hue of the color
        /// </summary>
        float _currentHue;

        /// <summary>
        /// The current saturation of the color
        /// </summary>
        float _currentSaturation;

        /// <summary>
        /// The current value of the color
        /// </summary>
        float _currentValue;

        /// <summary>
        /// The current alpha value of the color
        /// </summary>
        byte _currentAlpha;

        /// <summary>
        /// The border rectangles
        /// </summary>
        Rectangle[] _borderRects;

        /// <summary>
        /// The brush used for drawing the background of a transparent color
        /// </summary>
        HatchBrush _alphaBrush;

        /// <summary>
        /// The pen used for drawing the border of the control
        /// </summary>
        Pen _foregroundPen;

        /// <summary>
        /// The wheel of color
        /// </summary>
        Image _colorWheel;

        /// <summary>
        /// The magnifier
        /// </summary>
        Magnifier _magnifier ;

        private System.Windows.Forms.ImageList imgDropper;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The proprieties to hide from the properties window
        /// </summary>
        string[] _hiddenProperties = new string[] { 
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
			"Visible" };

        /// <summary>
        /// The events to hide from the properties window
        /// </summary>
        string[] _hiddenEvents = new string[] {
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
			"Validating" };
     #endregion

        #region Constructors
        public ColorPicker()
		{
            this.InitializeComponent();

            //Set style of the control to optimize drawing
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            // No child controls are hosted; the control draws and hit-tests each part itself.
            this.SetStyle(ControlStyles.ContainerControl, false);
            this.SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            this.SetStyle(ControlStyles.Selectable, true);
            this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            this.SetStyle(ControlStyles.StandardDoubleClick, false);
            this.SetStyle(ControlStyles.UserMouse, true);
            this.SetStyle(ControlStyles.UserPaint, true);

            //We handle all the mouse stuff
            this.CausesValidation = false;

            //Set the default colors
            this._alphaBrush = new HatchBrush(HatchStyle.LargeCheckerBoard, Color.FromArgb(128, 128, 128), Color.FromArgb(207, 207, 207));
            // Runs these handlers once so the foreground pen exists before layout or painting use
            // it.
            this.OnBackColorChanged(EventArgs.Empty);
            this.OnForeColorChanged(EventArgs.Empty);

            //Set the size constraints
            this.MinimumSize = new Size(1, 1);

            //Set the picker initial proprieties
            this._colorCount = 360;
            this._currentHue = 0.0f;
            this._currentSaturation = 0.0f;
            this._currentValue = 1.0f;
            this._currentAlpha = 255;
            this._wheelSelectorRadius = 3.5f;

            // Layout has to run before the first paint, because every rectangle, the wheel bitmap
            // and the selector positions are built in OnLayout.
            this.PerformLayout();

            _magnifier = new Magnifier();
		}
		#endregion

		#region Public Interface

		#region Properties
			
		/// <summary>
		/// Gets or sets the CurltureInfo for the control
		/// </summary>
		[
		Category("Localization"),
		Description("Gets or sets the CurltureInfo for the control"),
		Browsable(false)
		]
		public CultureInfo Culture
	    {
		    get
			{
				if (_culture == null)
				    return CultureInfo.CurrentCulture; 

				return _culture;
			}
		    set
			{
				_culture = value;

				// A neutral culture cannot be assigned to a thread's CurrentCulture, so only
				// specific cultures are pushed to the thread. Setting this changes the whole UI
				// thread's culture, not only this control. A null value throws here.
				if (!_culture.IsNeutralCulture)
				{
					Thread.CurrentThread.CurrentCulture = _culture;
					Thread.CurrentThread.CurrentUICulture = _culture;
				}
			}
	    }

	    /// <summary>
		/// Gets or sets the width of the boder of the control <para />
		/// Any number less than 0 will clip to 0, setting the border to none
		/// </summary>
		[
		Category("Appearance"),
		DefaultValue(0),
		Browsable(true),
		Description(
			"Gets or sets the width of the boder of the control (set to 0 for no border)")
		]
		public int BorderWidth
		{
			get
			{
				return this._borderWidth;
			}
			set
			{
				// A negative width is stored as 0 and returns without a layout pass, so the border
				// rectangles from the last layout stay in place but are not painted.
				if (value < 0)
				{
					this._borderWidth = 0;
					return;
				}

				this._borderWidth = value;
				this.PerformLayout();
			}
		}

		/// <summary>
		/// Gets or sets the radius of the selector for the color wheel.<para />
		/// Value less than 1.0f will be clipped to 1.0f
		/// </summary>
		[
		Category("Appearance"),
		DefaultValue(3.5),
		Browsable(true),
		Description("Gets or sets the radius of the selector for the color wheel.")
		]
		public float ColorSelectorRadius
		{
			get
			{
				return this._wheelSelectorRadius;
			}
			set
			{
				// Radii below 1 are raised to 1 so the selector stays visible and clickable.
				if (value < 1.0f)
					this._wheelSelectorRadius = 1.0f;
				else
					this._wheelSelectorRadius = value;

				// The selector rectangle is rebuilt only by the next UpdateWheelSelector call, so
				// a new radius shows once the selector moves or layout runs.
				this.Invalidate(this._wheelRect);
			}
		}

		/// <summary>
		/// Gets or sets the current color of the control.
		/// </summary>
		[
		Category("Data"),
		Description("Gets or sets the current color of the control."),
		Browsable(true)
		]
		public System.Drawing.Color SelectedColor
		{
			get
			{
				return Color.FromArgb(this.CurrentAlpha,
					this.HSVtoColor(this._currentHue, this._currentSaturation, this._currentValue));
			}
			set
			{
                bool colorChange = false;
                // Alpha is applied first, so the SelectedColor read below already carries the new
                // alpha, and only RGB is compared.
                if (this.CurrentAlpha != value.A)
                {
                    this.CurrentAlpha = value.A;
                    colorChange = true;
                }

                Color current = this.SelectedColor;

				// Only a real RGB change reconverts to HSV, so a repeated set keeps the current
				// hue even for greys, where ColortoHSV gives hue 0.
				if (current.R != value.R ||
					current.G != value.G ||
					current.B != value.B)
				{
					//Get the new HSV values, update the selectors, and
					//request the entire control to be repainted
					this.ColortoHSV(value, out this._currentHue, out this._currentSaturation, out this._currentValue);
                    this.UpdateWheelSelector(this._currentHue, this._currentSaturation);
                    this.UpdateValueSelector(this._currentValue);
					this.Invalidate();
                    colorChange = true;
				}

                // The event is raised once even when both alpha and RGB change.
                if (colorChange)
                    OnColorChanged(EventArgs.Empty);
			}
		}
		
		/// <summary>
		/// Gets the default size of the control
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				return new Size(100, 100);
			}
		}

		/// <summary>
		/// Gets the current alpha value of the selected color
		/// </summary>
		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		byte CurrentAlpha
		{ 
			get
			{
				return this._currentAlpha;
			}
			set 
			{
				// Only repaints on a real change. This property raises no event itself;
				// SelectedColor raises it.
				if (this._currentAlpha != value)
				{
                    this._currentAlpha = value;
					this.UpdateAlphaSelector(value);
					this.Invalidate(this._alphaRect);//Paint only the alpha bar
					this.Invalidate(this._colorRect);//Paint the selected color
				}
			}
		}
		#endregion

		#region Events

		/// <summary>
		/// Occurs when the selected color changes
		/// </summary>
		public event EventHandler ColorChanged;

		#region Overridden Event Handlers
		/// <seealso cref="System.Windows.Forms.Control">Control.OnMouseEnter</seealso>
		protected override void OnMouseEnter(EventArgs e)
		{
			// While the eyedropper runs, the global mouse hook drives everything, so the control's
			// own mouse handlers are bypassed and do not touch the selector state.
			if (this._dropperActive)
				return;

			base.OnMouseEnter(e);
		}

		/// <seealso cref="System.Windows.Forms.Control">Control.OnMouseLeave</seealso>
		protected override void OnMouseLeave(EventArgs e)
		{
			if (this._dropperActive)
				return;

            // Leaving the control cancels the pressed state used by the dropper hover logic; with
            // Capture set this fires only once capture is released.
            this._mousePressed = false;
            this._dropperHover = false;
            this.Invalidate();
			base.OnMouseLeave(e);
		}

		/// <seealso cref="System.Windows.Forms.Control">Control.OnMouseDown</seealso>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			if (this._dropperActive)
				return;

            PointF pt = new PointF((float)e.X, (float)e.Y);

            //Process left clicks
			if (e.Button == MouseButtons.Left)
			{
                this._mousePressed = true;
                // Capture keeps mouse moves coming when a drag leaves the control, so a selector
                // can be dragged past its bar and is clamped there.
                this.Capture = true;

                //Check if the dropper was pushed
                if (this._dropperHover)
                {
                    this._dropperPressed = true;
                    this.Invalidate(this._dropperRect);
                }
                else
                {
                     //Check to see if the user clicked on the wheel selector
                    float r;
                    float ang;

                    //Start by checking if we are on the selector
                    this.RectToPolar(pt, this._wheelSelectorCenter, out r, out ang);

                    if (r <= this._wheelSelectorRadius)
                    {
                        this._wheelSelectorPressed = true;
                    }
                    else
                    {
                        //Now check to see if we are on the wheel
                        this.RectToPolar(pt, this._wheelCenter, out r, out ang);

                        if (r <= this._wheelRadius)
                        {
                            this._wheelSelectorPressed = true;
                        }
                        //Check if we are within the value selector
                        else if (this._valueSelectorRect.Contains(pt))
                        {
                            this._valueSelectorPressed = true;
                        }
                        else if (this._valueBarRect.Contains(e.X, e.Y))
                        {
                            this._valueSelectorPressed = true;
                        }
                        //Check if we are within the alpha selector
                        else if (_alphaSelectorRect.Contains(pt))
                        {
                            this._alphaSelectorPressed = true;
                        }
                        else if (this._alphaBarRect.Contains(e.X, e.Y))
                        {
                            this._alphaSelectorPressed = true;
                        }
                    }
                    
                    //Update the selectors
                    if (this._wheelSelectorPressed || this._valueSelectorPressed || this._alphaSelectorPressed)
                        this.OnMouseMove(e);
                }
			}
            
			base.OnMouseDown(e);
		}

		/// <seealso cref="System.Windows.Forms.Control">Control.OnMouseUp</seealso>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			if (this._dropperActive)
				return;

			//If the left button was raised
			if (e.Button == MouseButtons.Left)
			{
                //Reset the mouse capture if the mouse was pressed
                if (this._mousePressed)
                {
                    this._mousePressed = false;
                    this.Capture = false;
                }

                //Check if the dropper was pushed
                if (this._dropperPressed && this._dropperHover)
                {
                    //Reset dropper and activate it, hook the mouse devices and set prefs
                    this._dropperHover = false;
                    this._dropperPressed = false;
                    this._dropperActive = true;
                    this._dropperRelease = false;
                    this._dropperCancel = false;
                    // Events are held back while hovering samples colours. The colour from before
                    // is saved, so a cancel can restore it.
                    this.SuspendColorChange();
                    // The hook reports global mouse activity to OnDropperActivity until it is
                    // uninstalled there or in Dispose.
                    NativeMethods.InstallMouseHook(new MouseEventHandler(this.OnDropperActivity));

                    //Setup the magnifier
                    if (_magnifier == null || _magnifier.IsDisposed)
                        _magnifier = new Magnifier();

                    // e.X and e.Y are client coordinates; the hook sends its own coordinates on
                    // later calls.
                    _magnifier.Center = new Point(e.X, e.Y);
                    _magnifier.Show();

                    this.Invalidate(this._dropperRect);
                }
                else if (this._wheelSelectorPressed)
                {
                    //Reset wheel selector
                    this._wheelSelectorPressed = false;
                    this.Invalidate(this._wheelRect);
                }
                else if (this._valueSelectorPressed)
                {
                    //Reset value selector
                    this._valueSelectorPressed = false;
                    this.Invalidate(this._valueRect);
                }
                else if (this._alphaSelectorPressed)
                {
                    //Reset alpha selector
                    this._alphaSelectorPressed = false;
                    this.Invalidate(this._alphaRect);
                }
			}
            
			base.OnMouseUp(e);
		}

		/// <seealso cref="System.Windows.Forms.Control">Control.OnMouseMove</seealso>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			if (this._dropperActive)
				return;

            PointF pt = new PointF((float)e.X, (float)e.Y);

			//If the wheel selector was pressed
			if (this._wheelSelectorPressed)
			{
                //Relocate the selector to the mouse position within the color wheel,
                //update the hue and saturation
                this.UpdateWheelSelector(pt);
				// The wheel repaints fully, because the value and alpha bars and the swatch all
				// depend on hue and saturation.
				if (this.GetHueSataturationFromWheelSelector(ref this._currentHue, ref this._currentSaturation))
				{
					//Update and inform the hue and saturation has changed
					this.Invalidate();
                    OnColorChanged(EventArgs.Empty);
				}
			}
			//Otherwise check the value selector
			else if (this._valueSelectorPressed)
			{
                //Update the brightness based on the current location of the selector
                this.UpdateValueSelctor(pt);
				if (this.GetValueFromValueSelector(ref this._currentValue))
				{
					this.Invalidate(this._valueRect);
					this.Invalidate(this._alphaRect);
					this.Invalidate(this._colorRect);
                    OnColorChanged(EventArgs.Empty);
				}
			}
			//Otherwise check the alpha selector
			else if (this._alphaSelectorPressed)
			{
                this.UpdateAlphaSelector(pt);
				if (this.GetAlphaFromAlphaSelector(ref this._currentAlpha))
				{
					this.Invalidate(this._alphaRect);
					this.Invalidate(this._colorRect);
                    OnColorChanged(EventArgs.Empty);
				}
			}
            // Otherwise check the if the dropper is being hovered
            else if (this._dropperRect.Contains(e.X, e.Y))
            {
                if (!this._dropperHover)
                {
                    this._dropperHover = true;
                    this.Invalidate(this._dropperRect);
                }
            }
            // Otherwise check if the dropper is not being hovered anymore
            else if (this._dropperHover)
            {
                this._dropperHover = false;
                this.Invalidate(this._dropperRect);
            }
            
            base.OnMouseMove(e);
		}

		/// <seealso cref="System.Windows.Forms.Control">Control.OnPaint</seealso>
		protected override void OnPaint(PaintEventArgs e)
		{
			if (this._paintSuspended) 
				return;

			//If the background color is transparent
			if (this.BackColor.A < 255)
			{
				// DrawParentBackground can throw when no theme part is available; the catch then
				// paints a white base and blends the translucent BackColor over it.
				try 
				{
					//Check for visual styles are enabled, if so the Painting will be done
					//with an appropriate visual renderer
					if(VisualStyleInformation.IsEnabledByUser && VisualStyleInformation.IsSupportedByOS) 
					{
						((VisualStyleRenderer)new VisualStyleRenderer(
							VisualStyleElement.Tab.Body.Normal)).DrawParentBackground( 
							e.Graphics, 
							this.ClientRectangle, 
							this);
					}
				} 
				catch (Exception)
				{
					//Otherwise, fill the control with white
					e.Graphics.Clear(Color.White);
					using(SolidBrush backBrush = new SolidBrush(this.BackColor))
						e.Graphics.FillRectangle(backBrush, this.ClientRectangle);
				}
			}
			else
				e.Graphics.Clear(this.BackColor);

            //Paint stuff
            this.BlitColorWheel(e.Graphics);
            this.PaintColorWheelSelector(e.Graphics);
            this.PaintValueBar(e.Graphics, this.SelectedColor);
            this.PaintValueBarSelector(e.Graphics);
            this.PaintAlphaBar(e.Graphics, this.SelectedColor);
            this.PaintAlphaBarSelector(e.Graphics);
            this.PaintSelectedColor(e.Graphics);
            this.PaintDropper(e.Graphics);
            this.PaintBorder(e.Graphics);
		}
		#endregion
		#endregion

		#region Painting
		/// <summary>
		/// Draws in image of the color wheel on the graphics object
		/// </summary>
		/// <param name="g">The graphics object to draw the color wheel</param>
		private void BlitColorWheel(Graphics g)
		{
			//If necessary, blit the wheel on the graphics object
			if (this._colorWheel != null)
			{
				g.DrawImageUnscaled(this._colorWheel, this._wheelCircleRect);
			}
		}

		/// <summary>
		/// Renders the color wheel on the graphcis object
		/// </summary>
		/// <param name="g">The graphics object to paint the wheel on</param>
		private void PaintColorWheel(Graphics g)
		{
            // Gives up on an empty layout, because the gradient brush cannot be built with a zero
            // radius.
            if (this._wheelRect.Width <= 0 || this._wheelRect.Height <= 0)
                return;

			//Translate the center of the color wheel in sensitive coordinates to colorwheel coordinates
			PointF ptWheelCenter = new PointF(this._wheelCenter.X - this._wheelCircleRect.Left,
				this._wheelCenter.Y - this._wheelCircleRect.Top);

			//Render the color wheel
			using (PathGradientBrush br = new PathGradientBrush(this.GetGradientEdgePoints(this._wheelRadius, ptWheelCenter)))
			{
				br.CenterColor = Color.White;
				br.CenterPoint = ptWheelCenter;
				br.SurroundColors = this.GetGradientEdgeColors();

				g.FillEllipse(br, 0, 0 , this._wheelCircleRect.Width, this._wheelCircleRect.Height);
			}
		}

		/// <summary>
		/// Renders the value bar onto the graphics object <para />
		/// This uses the specified color to determine the hue and saturation of the bar, 
		/// while ingoring the value of it
		/// </summary>
		/// <param name="g">The graphics object to paint the value bar on</param>
		/// <param name="c">The color value to paint the value bar with</param>
		private void PaintValueBar(Graphics g, Color c)
		{
			float Hue, Saturation, Value;
			this.ColortoHSV(c, out Hue, out Saturation, out Value);
			// The bar runs from this full-brightness colour at the top down to black, whatever the
			// current value is.
			Value = 1.0f;
			Color BarMax = this.HSVtoColor(Hue, Saturation, Value);

			using (LinearGradientBrush br = new LinearGradientBrush(
					   this._valueBarRect,
					   BarMax,
					   Color.Black,
					   LinearGradientMode.Vertical))
				g.FillRectangle(br, this._valueBarRect);
		}

		/// <summary>
		/// Renders the alpha bar on the graphics object <para />
		/// This uses the specified color to use to draw it's gradient edges
		/// </summary>
		/// <param name="g">The graphics object to paint the value bar on</param>
		/// <param name="c">The color value to paint the alpha bar with</param>
		private void PaintAlphaBar(Graphics g, Color c)
		{
			// SourceCopy replaces the pixels under the checkerboard so a translucent BackColor
			// does not show through behind the alpha preview.
			g.CompositingMode = CompositingMode.SourceCopy;		//So it overwrites the transparent color
			g.FillRectangle(this._alphaBrush, this._alphaBarRect);
			g.CompositingMode = CompositingMode.SourceOver;		//Back to normal

			using (LinearGradientBrush br = new LinearGradientBrush(
					   this._alphaBarRect, 
					   Color.FromArgb(0, c), 
					   Color.FromArgb(255, c),
					   LinearGradientMode.Horizontal)
				   )
				g.FillRectangle(br, this._alphaBarRect);
		}

		/// <summary>
        /// Paints the Color wheel selector
		/// </summary>
		/// <param name="g">The graphics object to draw the selector onto</param>
        private void PaintColorWheelSelector(Graphics g)
		{
			g.DrawEllipse(this._foregroundPen, this._wheelSelectorRect);
		}

		/// <summary>
		/// Paints the value bar selector
		/// </summary>
		/// <param name="g">The graphics object to draw the selector onto</param>
		private void PaintValueBarSelector(Graphics g)
		{
			g.DrawRectangle(this._foregroundPen, Rectangle.Round(this._valueSelectorRect));
		}

		/// <summary>
		/// Paints the alpha bar selector
		/// </summary>
		/// <param name="g">The graphics object to draw the selector onto</param>
		private void PaintAlphaBarSelector(Graphics g)
		{
			g.DrawRectangle(this._foregroundPen, Rectangle.Round(this._alphaSelectorRect));
		}

		/// <summary>
		/// Paints the color that is selected onto the graphics canvas
		/// </summary>
		/// <param name="g">The graphics object to draw the current color on</param>
		private void PaintSelectedColor(Graphics g)
		{
			g.CompositingMode = CompositingMode.SourceCopy;		//So it overwrites the transparent color
			g.FillRectangle(this._alphaBrush, this._colorRect);
			g.CompositingMode = CompositingMode.SourceOver;		//Back to normal

			using (SolidBrush br = new SolidBrush(this.SelectedColor))
				g.FillRectangle(br, this._colorRect);
		}

		/// <summary>
		/// Paints the dropper onto the graphics object
		/// </summary>
		/// <param name="g">The graphics object to paint the dropper</param>
		private void PaintDropper(Graphics g)
		{
			// Image 1 is the hover image and image 0 the normal one; the ImageList must hold at
			// least two images.
			if (this._dropperHover)
				g.DrawImageUnscaled(imgDropper.Images[1], this._dropperRect);
			else
				g.DrawImageUnscaled(imgDropper.Images[0], this._dropperRect);
		}

		/// <summary>
		/// Paints the border of the control
		/// </summary>
		/// <param name="g">The graphics object to paint the border</param>
		private void PaintBorder(Graphics g)
		{
            if (this._borderWidth > 0)
            {
                g.FillRectangles(this._foregroundPen.Brush,  this._borderRects);
            }
		}
		#endregion

		#region Overridden Methods
		/// <seealso cref="System.Windows.Forms.Control">Control.Dispose</seealso>
		protected override void Dispose(bool disposing)
		{
			if(disposing) 
			{
				if (this._foregroundPen != null)
				{
					this._foregroundPen.Dispose();
					this._foregroundPen = null;
				}
				if (this._alphaBrush != null)
				{
					this._alphaBrush.Dispose();
					this._alphaBrush = null;
				}
				if (this._colorWheel != null)
				{
					this._colorWheel.Dispose();
					this._colorWheel = null;
				}
				if (this._magnifier != null)
				{
					this._magnifier.Dispose();
					this._magnifier = null;
				}

				this._borderRects = null;
				this._hiddenProperties = null;
				this._hiddenEvents = null;
				this._culture = null;
			}
            // Kept outside the disposing check so the global hook is also removed when the control
            // is finalised during an active sample.
            if (this._dropperActive)
            {
                NativeMethods.UnistallMouseHook();
            }

			base.Dispose (disposing);
		}

		/// <seealso cref="System.Windows.Forms.Control">Control.OnLayout</seealso>
		protected override void OnLayout(LayoutEventArgs levent)
		{
            //Determine the display rectangle
			Rectangle displayRect = this.DisplayRectangle;           
            
            //Recalculate the location of the border, if visible
			if (this._borderWidth > 0)
			{
				//Compute the border rectangles
				Rectangle r1 = new Rectangle(0, 0, this.Width, this._borderWidth);
				// The four strips overlap at the corners. This only matters for a translucent
				// ForeColor, where the corners are painted twice.
				Rectangle r2 = new Rectangle(0, this.Height - this._borderWidth, this.Width, this._borderWidth);
				Rectangle r3 = new Rectangle(0, 0, this._borderWidth, this.Height);
				Rectangle r4 = new Rectangle(this.Width - this._borderWidth, 0, this._borderWidth, this.Height);
				this._borderRects = new Rectangle[] {r1, r2, r3, r4};

                //Recompute the display region
                displayRect = new Rectangle(this._borderWidth, this._borderWidth,
                                this.Width - 2 * this._borderWidth,
                                this.Height - 2 * this._borderWidth);
			}
            
            //How much padding to use
			int Padding = 2;
            
            //Compute layout constants
			int MinSize = Math.Min(this.Width, this.Height);
			// Integer division runs before the Ceiling, so the Ceiling has no effect. Example: a
			// 160-pixel control gives (160 - 100) / 6 = 10, which is clamped down to 6 below.
			int BarSize = (int) Math.Ceiling((double) ((MinSize - 100) / 6));
            byte maxBarSize = 6, minBarSize = 2;
			
            // BarSize is the margin around each bar and the wheel, kept within 2..6 pixels. Below
            // 112 pixels the formula gives less than 2, or goes negative, and is raised to 2.
            if (BarSize > maxBarSize)
				BarSize = maxBarSize;
			else if (BarSize < minBarSize)
				BarSize = minBarSize;

            //Compute the layout information
            #region Calculate layout
            //Apply padding to the display rect
			displayRect = new Rectangle(displayRect.Left + Padding, 
				displayRect.Top + Padding, 
				displayRect.Width - 2 * Padding, 
				displayRect.Height - 2 * Padding);

            //Calculate the biggest square possible with the equal proportion of space allocated for all top bars
			int RectWidth = (int)Math.Round(displayRect.Width * 0.8f, 0);
			// The wheel square takes about 80 percent of the smaller side. The rest holds the
			// value bar on the right and the alpha bar below.
			int RectHeight = (int)Math.Round(displayRect.Height * 0.8f, 0);
			int MinRect = Math.Min(RectWidth, RectHeight);

            //Force it to fit on the control
			MinRect = Math.Min(MinRect, displayRect.Width - (10 + 2 * BarSize));//This accounts for 10 px padding

			//Set the wheel rect
			this._wheelRect = new Rectangle(
				displayRect.Left,
				displayRect.Top,
				MinRect,
				MinRect);

			//Set the wheel circle rect
			this._wheelCircleRect = new Rectangle(
				this._wheelRect.Left + BarSize,
				this._wheelRect.Top + BarSize,
				this._wheelRect.Width - 2 * BarSize,
				this._wheelRect.Height - 2 * BarSize);

			//Set the center of the wheel
			this._wheelCenter = new PointF(
				this._wheelCircleRect.Left + (this._wheelCircleRect.Width / 2f),
				this._wheelCircleRect.Top + (this._wheelCircleRect.Height / 2f));


			//Set the radius of the wheel
			this._wheelRadius = (float)Math.Min(this._wheelCircleRect.Width / 2.0, this._wheelCircleRect.Height / 2.0);

            //Refresh the color wheel if dimensions have changed
            if (this._colorWheel != null)
            {
                // The cached wheel bitmap matches the old size, so it is disposed and rebuilt
                // here. OnPaint only blits it, so any change to the wheel has to go through
                // layout.
                this._colorWheel.Dispose();
                this._colorWheel = null;
            }

            if (this._wheelRect.Width > 0 && this._wheelRect.Height > 0)
            {
                // Each side is at least 1 pixel, because Bitmap throws on a zero size. This can
                // happen when the BarSize margins use up the whole wheel rectangle.
                this._colorWheel = new Bitmap(
                    Math.Max(this._wheelCircleRect.Width, 1),
                    Math.Max(this._wheelCircleRect.Height, 1));

                // The wheel is drawn once into the cached bitmap, not on every paint, because 360
                // gradient points are costly to render.
                using (Graphics g = Graphics.FromImage(this._colorWheel))
                {
                    this.PaintColorWheel(g);
                }
            }

			//Set the Value rectangle
			this._valueRect = new Rectangle(
				this._wheelRect.Right,
				this._wheelRect.Top,
				displayRect.Right - this._wheelRect.Right,
				this._wheelRect.Height);

			//Set the Value bar rect
			this._valueBarRect = new Rectangle(
				this._valueRect.Left + BarSize,
				this._wheelCircleRect.Top,
				this._valueRect.Width - 2 * BarSize,
				this._wheelCircleRect.Height);

			//Set the alpha rect
			this._alphaRect = new Rectangle(
				this._wheelRect.Left,
				this._wheelRect.Bottom,
				this._wheelRect.Width,//Same width as the wheel
				displayRect.Bottom - this._wheelRect.Bottom);

			//Set the alpha bar rect
			this._alphaBarRect = new Rectangle(
                this._wheelCircleRect.Left,
				this._alphaRect.Top + BarSize,
				this._wheelCircleRect.Width,//Same width as the wheel circle
				this._alphaRect.Height - 2 * BarSize);

			//Set the color rect
			this._colorRect = new Rectangle(
				this._wheelRect.Right + BarSize,
				this._wheelRect.Bottom + BarSize,
				this._valueRect.Width  - 2 * BarSize,
				this._alphaRect.Height - 2 * BarSize);

            //Define the dropper rectangle as a small 16 by 16 square in the top left corner
            this._dropperRect = new Rectangle(displayRect.Left, displayRect.Top, 16, 16);

            #endregion
            
            //Recalculate the selectors
			this.UpdateWheelSelector(this._currentHue, this._currentSaturation);
			// The selectors depend on the new rectangles, so they must be recomputed after them,
			// or they stay at their old pixel positions.
			this.UpdateValueSelector(this._currentValue);
			this.UpdateAlphaSelector(this._currentAlpha);

            //Invalidate the control to request a redraw if necessary
			if (!this._paintSuspended)
				this.Invalidate();

			base.OnLayout (levent);
		}

		/// <seealso cref="System.Windows.Forms.Control">Control.OnBackColorChanged</seealso>
		protected override void OnBackColorChanged(EventArgs e)
		{
			this.Invalidate();
			base.OnBackColorChanged (e);
		}

		/// <seealso cref="System.Windows.Forms.Control">Control.OnForeColorChanged</seealso>
		protected override void OnForeColorChanged(EventArgs e)
		{
            if (this._foregroundPen != null)
            {
                this._foregroundPen.Dispose();
                this._foregroundPen = null;
            }

            // The pen width follows _borderWidth at the moment of creation. A later BorderWidth
            // change does not rebuild it, so selector outlines keep the old width until ForeColor
            // changes.
            this._foregroundPen = new Pen(this.ForeColor, this._borderWidth);
			this.Invalidate();
			base.OnForeColorChanged(e);
		}

		/// <summary>
		/// Raises the color changed event thgouh the OnColorChanged delegate method
		/// </summary>
		/// <param name="args"></param>		
		protected void OnColorChanged(EventArgs args)
		{
            // While the dropper is active, every colour change from hovering is held back here;
            // ResumeColorChange decides what is raised at the end.
            if (this._colorChangeSuspended)
                return;

            if (this.ColorChanged != null)
				this.ColorChanged(this, args);
		}

        /// <summary>
        /// Handles an dropper activity event when the dropper is active
        /// </summary>
        /// <param name="sender">The sender object</param>
        /// <param name="e">The MouseEventArgs sent by the mouse hook</param>
        protected void OnDropperActivity(object sender, MouseEventArgs e)
        {
            //If the magnifier was disposed for any reason, just cancel the magnifier action
            if (_magnifier == null)
            {
                NativeMethods.UnistallMouseHook();
                this.Cursor = Cursors.Default;
                ResumeColorChange(false);
                return;
            }

            // Zoom gets the wheel delta on every hook call, including calls with no wheel
            // movement.
            _magnifier.Zoom(e.Delta);//Update the zoom if a scroll wheel was used
            _magnifier.Center = new Point(e.X, e.Y);//Update the magnifier
            Color color = _magnifier.Color;
            
            //Process hot tracking actions
            if (e.Button == MouseButtons.None && !_dropperRelease)
            {
                if (this.SelectedColor != color)
                {
                    this.SelectedColor = color;
                    this.Invalidate();
                    return;
                }
            }
            //Check for action decisions
            else if (e.Clicks == 0)
            {
                _dropperRelease = true;

                //Check for a left mouse button click confirmation
                if (e.Button == MouseButtons.Left)
                {
                    if (this.SelectedColor != color)
                    {
                        //Update color
                        this.SelectedColor = color;
                        this.Invalidate();
                    }
                    _dropperCancel = false;
                    return;
                }
                //Check for a right mouse button click cancelation
                else if (e.Button == MouseButtons.Right)
                {
                    _dropperCancel = true;
                    return;
                }
            }
            // Terminate dropper activity
            else
            {
                //Uninstall the mouse hook
                NativeMethods.UnistallMouseHook();

                _magnifier.Dispose();
                _magnifier = null;
                this.Cursor = Cursors.Default;

                _dropperActive = false;
                _dropperRelease = false;
                // A cancel restores the colour from before sampling; a confirm raises one
                // ColorChanged if the colour differs from that saved colour.
                ResumeColorChange(_dropperCancel);
                this.Focus();
            }
        }
		#endregion

		protected void SuspendPaint()
		{
			this._paintSuspended = true;
		}

		protected void ResumePaint(Rectangle rect)
		{
			this._paintSuspended = false;
			this.Invalidate(rect);
		}

		protected void ResumePaint()
		{
			this.ResumePaint(this.ClientRectangle);
		}

        protected void SuspendColorChange()
		{
			this._colorChangeSuspended = true;
            // Saves the colour when suspending so ResumeColorChange can restore it or compare
            // against it.
            this._savedColor = this.SelectedColor;
		}

        protected void ResumeColorChange(bool restoreLastColor)
		{
            // The restore runs while notifications are still suspended, so a cancelled sample
            // raises no ColorChanged.
            if (restoreLastColor)
            {
                this.SelectedColor = this._savedColor;
                this._colorChangeSuspended = false;
            }
            else
            {
                this._colorChangeSuspended = false;
                if (this.SelectedColor != this._savedColor)
                    this.OnColorChanged(EventArgs.Empty);
            }
		}
		#endregion

		#region Internal Mechanisms
        /// <summary>
        /// Gets a new array of colors representing a hue gradient around a circle
        /// </summary>
        private Color[] GetGradientEdgeColors()
        {
            // The array length must equal the point array from GetGradientEdgePoints, because
            // PathGradientBrush pairs surround colours with path points by index.
            Color[] colors = new Color[this._colorCount];
            for (var i = 0; i < this._colorCount; i++)
            {
                // Edge colours and edge points use the same i * 360 / _colorCount angle, so
                // colours[i] lines up with points[i]. With 360 colours each step is 1 degree at
                // full saturation and value.
                colors[i] = this.HSVtoColor((float)(i * 360) / this._colorCount, 1, 1);
            }
            return colors;
        }

        /// <summary>
        /// Gets a new array of point representing the edges of a circle with a defined center and radius
        /// </summary>
        private PointF[] GetGradientEdgePoints(float radius, PointF center)
        {
            PointF[] points = new PointF[this._colorCount];
            for (var i = 0; i < this._colorCount; i++)
            {
                points[i] = this.PolarToRect(radius, (float)(i * 360) / this._colorCount, center);
            }
            return points;
        }

        /// <summary>
        /// Converts a PointF in Polar coordinates to a PointF in Rectangular coordinates
        /// </summary>
        private PointF PolarToRect(float radius, float angle, PointF center)
        {
            // DEGREES_PER_RADIAN is 360 / 2pi, about 57.2958, so dividing by it turns degrees into
            // radians. Example: 90 degrees gives about 1.5708.
            float angleRad = angle / DEGREES_PER_RADIAN;

            // Y is subtracted because screen Y grows downward; hue 90 lands above the centre,
            // matching RectToPolar. Floor snaps each offset to whole pixels, so the selector can
            // sit up to one pixel off the exact polar point.
            return new PointF(
                (float)(center.X + Math.Floor(radius * Math.Cos(angleRad))),
                (float)(center.Y - Math.Floor(radius * Math.Sin(angleRad))));
        }

        /// <summary>
        /// Converts a PointF in Rectangular coordinates to a PointF in Polar coordinates
        /// </summary>
        private void RectToPolar(PointF point, PointF center, out float radius, out float angle)
        {
            PointF newPoint = new PointF(point.X - center.X, point.Y - center.Y);
            radius = (float)Math.Sqrt(newPoint.X * newPoint.X + newPoint.Y * newPoint.Y);
            angle = 0.0f;

            // A zero X would divide by zero in the Atan branch, so straight up and down are set by
            // hand; positive Y is below the centre, hence 270.
            if (newPoint.X == 0)
            {
                // At the exact centre both offsets are zero and this branch gives 90, but the
                // radius is zero, so the saturation is zero and the hue has no visible effect.
                if (newPoint.Y > 0)
                {
                    angle = 270;
                }
                else
                {
                    angle = 90;
                }
            }
            else if (newPoint.Y == 0)
            {
                if (newPoint.X > 0)
                {
                    angle = 0;
                }
                else
                {
                    angle = 180;
                }
            }
            else
            {
                // Y grows downward on screen, so the angle is negated to run counter-clockwise
                // like PolarToRect. Example: offset (10, -10) gives -atan(-1) = 45 degrees, up and
                // to the right.
                angle = (float)(-Math.Atan(newPoint.Y / newPoint.X) * 57.29577791868205);
                // Atan only covers -90..90, so points left of the centre are shifted by 180 into
                // the opposite half-plane. Example: offset (-10, -10) gives -45 + 180 = 135.
                if (newPoint.X < 0)
                {
                    angle = angle + 180;
                }

                // Angles below the positive X axis come out negative here; adding 360 keeps hue in
                // [0..360). Example: offset (10, 10) gives -45, stored as 315.
                if (angle < 0)
                {
                    angle = angle + 360;
                }
            }
        }

		/// <summary>
		/// Converts a color from HSV to RGB data format
		/// </summary>
		/// <param name="hue">Hue value of the HSV data [0..360] degrees</param>
		/// <param name="saturation">Saturation value of the HSV data [0..1] percentage</param>
		/// <param name="value">Value value of the HSV data [0..1] percentage</param>
		/// <returns>The color in RGB that the HSV data respresents</returns>
		private Color HSVtoColor(float hue, float saturation, float value)
		{
			//Do not go over the limits
			if (hue > 360)
				hue = 360;
			else if (hue < 0)
				hue = 0;

			if (saturation > 1)
				saturation = 1;
			else if (saturation < 0)
				saturation = 0;

			if (value > 1)
				value = 1;
			else if (value < 0)
				value = 0;

			//Declare some variables
			double red = 0, green = 0, blue = 0;

			//Check if this is a gray color
			if (saturation == 0)
			{
				red = value;
				green = value;
				blue = value;
			}
			//Otherwise continue
			else
			{
				double p, q, t, fractionalPart;
				int segment;

				//We place the Hue in the range [0..5]
				double normHue = hue / 60.0f;
				// A hue of exactly 360 gives segment 6, which no case handles, so red, green and
				// blue stay 0 and the result is black. Hues from RectToPolar stay below 360.
				segment = (int)Math.Floor(normHue);
				// Example: hue 90 gives normHue 1.5, segment 1, fraction 0.5; with S = V = 1, q =
				// 0.5, so the colour is (127, 255, 0).
				fractionalPart = normHue - segment;

				// p is the lowest channel, q falls and t rises across a 60-degree segment; each
				// case picks which channel gets V, p, q or t.
				p = value * (1 - saturation);
				q = value * (1 - (saturation * fractionalPart));
				t = value * (1 - (saturation * (1 - fractionalPart)));

				switch (segment)
				{
					case 0:
						red = value;
						green = t;
						blue = p;
						break;
					case 1:
						red = q;
						green = value;
						blue = p;
						break;
					case 2:
						red = p;
						green = value;
						blue = t;
						break;
					case 3:
						red = p;
						green = q;
						blue = value;
						break;
					case 4:
						red = t;
						green = p;
						blue = value;
						break;
					case 5:
						red = value;
						green = p;
						blue = q;
						break;
				}
			}

			// The cast truncates instead of rounding, so a round trip through ColortoHSV can move
			// a channel down by one. Example: 0.5 * 255 = 127.5 becomes 127.
			return Color.FromArgb((int)(red * 255), (int)(green * 255), (int)(blue * 255));
		}

		/// <summary>
		/// Takes two channel bounds and a hue in degrees and returns one byte channel. The hue is
		/// wrapped once into 0..360; at or past 240 rm1 is kept as it is.
		/// </summary>
		private byte ToRGB(float rm1, float rm2, float rh)
		{
			if (rh > 360)
				rh -= 360;
			else if (rh < 0)
				rh += 360;

			if (rh < 60)
				rm1 = rm1 + (rm2 - rm1) * rh / 60;
			else if (rh < 180)
				rm1 = rm2;
			else if (rh < 240)
				rm1 = rm1 + (rm2 - rm1) * (240 - rh) / 60;

			return (byte)(rm1 * 255);
		}

        /// <summary>
        /// Converts a color from RGB to HSV data format
        /// </summary>
        /// <param name="color">The color that should be converted to HSV</param>
        /// <param name="hue">Hue value of the HSV data [0..360] degrees</param>
        /// <param name="saturation">Saturation value of the HSV data [0..1] percentage</param>
        /// <param name="value">Value value of the HSV data [0..1] percentage</param>		
		private void ColortoHSV(Color color, out float hue, out float saturation, out float value)
		{
			float min, max, delta; 
			float r = color.R / 255.0f; 
			float g = color.G / 255.0f; 
			float b = color.B / 255.0f; 
			hue = 0; 
			saturation = 0; 
			value = 0; 

			min = (float) Math.Min(Math.Min(r, g), b); 
			max = (float) Math.Max(Math.Max(r, g), b);
			value = max;// es el valor in HSV 
			delta = max - min; 

			// Black (max 0) or any grey (delta 0) has no defined hue; both are set to 0, so a grey
			// drives the wheel selector to the centre whatever hue was shown before.
			if (max == 0 || delta == 0) 
			{ 
				// Gray color,
				// S and H are undefined
				saturation = 0; 
				hue = 0;
			} 
			else 
			{ 
				saturation = delta / max; // es la Saturation 
				if (r == max) 
				{ 
					hue = 0 + (g - b) / delta; //  H between  yellow (between red 0xFF0000 and green 0x00FF00) and magenta
				} 
				else if (g == max) 
				{ 
					hue = 2 + (b - r) / delta; //  H between green (between cyan 0x0000FF and yellow 0xFF00 00)
				} 
				else 
				{
					hue = 4 + (r - g) / delta; //  H between magenta (0x00FF00 between blue 0x0000FF)
				}
			} 

			// The sector offsets 0, 2 and 4 mark red, green and blue; times 60 this gives degrees.
			// Example: pure green (0, 1, 0) gives (2 + 0) * 60 = 120.
			hue  = hue * 60;

			// The red branch gives a negative hue when blue is greater than green. Example: (1, 0,
			// 0.5) gives -0.5 * 60 = -30, stored as 330.
			if (hue < 0) 
			{ 
				hue = hue + 360;
			}
		}

		/// <summary>
		/// Calculates the new selector postion and width based upon the saturation and hue
		/// </summary>
		/// <param name="hue">Hue value of the HSV data [0..360] degrees</param>
		/// <param name="saturation">Saturation value of the HSV data</param>
		private void UpdateWheelSelector(float hue, float saturation)
		{
			//Update the selector
			float pointRadius = saturation * this._wheelRadius;
			this.UpdateWheelSelector(this.PolarToRect(pointRadius, hue, this._wheelCenter));
		}

		/// <summary>
		/// Updates the selector position for color wheel and invalidates the locations surrounding
		/// the color wheel
		/// </summary>
		/// <param name="point">The coordinates of the point that the attempt to relocate the color</param>
		private void UpdateWheelSelector(PointF point)
		{
			//Translate their mouse coords to polar
			float radius, ang;
			this.RectToPolar(point, this._wheelCenter, out radius, out ang);

			//Correct the point within the bounds of the color wheel
			if (radius > this._wheelRadius)
			{
				this._wheelSelectorCenter = this.PolarToRect(this._wheelRadius, ang, this._wheelCenter);
			}
			else
			{
				//We are exactly where the user wants to go
				this._wheelSelectorCenter = point;
			}

			//Set the selector
			this._wheelSelectorRect = new RectangleF(this._wheelSelectorCenter.X - this._wheelSelectorRadius, 
				this._wheelSelectorCenter.Y - this._wheelSelectorRadius,
				2 * this._wheelSelectorRadius,
				2 * this._wheelSelectorRadius);
		}

		/// <summary>
		/// Calculates the new Y location of the bar slider based upon the brightness
		/// </summary>
		/// <param name="value">Brightness value of the HSV data</param>
		private void UpdateValueSelector(float value)
		{
			//Keep within the limits
			if (value > 1)
				value = 1.0f;
			else if (value < 0)
				value = 0.0f;

			//Update the Y location of the rectangle
			this.UpdateValueSelctor(new PointF(0, this._valueBarRect.Bottom - value * this._valueBarRect.Height));
		}

		/// <summary>
		/// Updates the Y coordinate position of the brightness/value slider as well as 
		/// the segment which needs updating
		/// </summary>
		/// <param name="point">The point to which you wish to relocate the selector, only the Y value is used</param>
		private void UpdateValueSelctor(PointF point)
		{
			//Set the new selector coordinates
			this._valueSelectorY = point.Y;

			//Correct the point within the limits of the value bar
			if (this._valueSelectorY > this._valueBarRect.Bottom)
				this._valueSelectorY = this._valueBarRect.Bottom;
			else if (this._valueSelectorY < this._valueBarRect.Top)
				this._valueSelectorY = this._valueBarRect.Top;

			//Update the bar selector
			this._valueSelectorRect = new RectangleF(
				Math.Max(this._valueBarRect.Left - 2, this._valueRect.Left + 1),
				(int)Math.Max(this._valueSelectorY - 3, this._valueRect.Top + 1),
				Math.Min(this._valueBarRect.Width + 4, this._valueRect.Width - 2),
				4);//The height of the selector should be 4px
		}

		/// <summary>
		/// Calculates the new X location of the bar slider based upon the alpha value
		/// </summary>
		/// <param name="alpha">Alpha value of the RGBA data</param>
		private void UpdateAlphaSelector(byte alpha)
		{
			//Update the X location of the rectangle
			this.UpdateAlphaSelector(new PointF(this._alphaBarRect.Left + (alpha / 255.0f) * this._alphaBarRect.Width, 0));
		}

		/// <summary>
		/// Updates the X coordinate position of the alpha slider as well as 
		/// the segment which needs updating
		/// </summary>
		/// <param name="point">The point to which you wish to relocate the selector, only the X value is used</param>
		private void UpdateAlphaSelector(PointF point)
		{
			//Set the new selector coordinates
			this._alphaSelectorX = point.X;

			//Correct the point within the limits of the value bar
			if (this._alphaSelectorX > this._alphaBarRect.Right)
				this._alphaSelectorX = this._alphaBarRect.Right;
			else if (this._alphaSelectorX < this._alphaBarRect.Left)
				this._alphaSelectorX = this._alphaBarRect.Left;

			//Update the bar selector
			this._alphaSelectorRect = new RectangleF(
				(int)Math.Max(this._alphaSelectorX - 3, this._alphaRect.Left + 1),
				Math.Max(this._alphaBarRect.Top - 2, this._alphaRect.Top + 1),
				4,//The width of the selector should be 4px
				Math.Min(this._alphaBarRect.Height + 4, this._alphaRect.Height - 2));
		}


		/// <summary>
		/// Gets the hue and saturation from the color selector position
		/// </summary>
		/// <param name="hue">The hue to update</param>
		/// <param name="saturation">The saturation to update</param>
		/// <returns>True if the hue and saturation is modified</returns>
		private bool GetHueSataturationFromWheelSelector(ref float hue, ref float saturation)
		{
			float oldHue  = hue;
			float oldSat  = saturation;

			//Set the Hue
			this.RectToPolar(this._wheelSelectorCenter, this._wheelCenter, out saturation, out hue);

			//Set the saturation
			saturation = saturation / this._wheelRadius;
			if (saturation > 1)
				saturation = 1;

			// Returns false when the point maps to the same hue and saturation, so no repaint and
			// no event are issued.
			return (hue != oldHue || saturation != oldSat);
		}

		/// <summary>
		/// Gets the value/brightness from the value slider position
		/// </summary>
		/// <param name="value">The value/brightness to update</param>
		/// <returns>True when the value/brightness is modified</returns>
		private bool GetValueFromValueSelector(ref float value)
		{
			float oldValue = value;
			//Set the value
			value = ((this._valueBarRect.Bottom - this._valueSelectorY) / this._valueBarRect.Height);

			if (value < 0)
				value = 0.0f;
			else if (value > 1)
				value = 1.0f;

			return (value != oldValue);
		}

		/// <summary>
		/// Gets the alpha from the alpha slider position
		/// </summary>
		/// <param name="alpha">The alpha to update</param>
		/// <returns>True when the alpha is modified</returns>
		private bool GetAlphaFromAlphaSelector(ref byte alpha)
		{
			byte oldAlpha = alpha;
			//Set the value
			float ratio = ((this._alphaSelectorX - this._alphaBarRect.Left) / this._alphaBarRect.Width);

			if (ratio < 0)
				ratio = 0.0f;
			else if (ratio > 1)
				ratio = 1.0f;

			// The cast truncates: a ratio of 0.5 gives 127, and only exactly 1 reaches 255.
			alpha = (byte)(ratio * 255.0f);

			return (alpha != oldAlpha);
		}

		#endregion

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ColorPicker));
			this.imgDropper = new System.Windows.Forms.ImageList(this.components);
			this.SuspendLayout();
			// 
			// imgDropper
			// 
			this.imgDropper.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgDropper.ImageStream")));
			this.imgDropper.TransparentColor = System.Drawing.Color.Magenta;
			this.imgDropper.Images.SetKeyName(0, "");
			this.imgDropper.Images.SetKeyName(1, "");
			this.ResumeLayout(false);

		}

		
		#region ICustomTypeDescriptor Implementation

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetConverter</seealso>
		public TypeConverter GetConverter()
		{
			return TypeDescriptor.GetConverter(this, true);
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetEvents(Attribute[])</seealso>
		public EventDescriptorCollection GetEvents(Attribute[] attributes)
		{
			EventDescriptorCollection events = TypeDescriptor.GetEvents(this, attributes, true);
			return this.FilterEvents(events);	
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetEvents()</seealso>
		EventDescriptorCollection ICustomTypeDescriptor.GetEvents()
		{
			EventDescriptorCollection events = TypeDescriptor.GetEvents(this, true);
			return this.FilterEvents(events);	
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetComponentName</seealso>
		public string GetComponentName()
		{
			return TypeDescriptor.GetComponentName(this, true);
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetPropertyOwner</seealso>
		public object GetPropertyOwner(PropertyDescriptor pd)
		{
			return this;
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetAttributes</seealso>
		public AttributeCollection GetAttributes()
		{
			return TypeDescriptor.GetAttributes(this, true);
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetProperties(Attribute[])</seealso>
		public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
		{
			PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(this, attributes, true);
			return this.FilterProperties(properties);
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetProperties</seealso>
		PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties()
		{
			PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(this, true);
			return this.FilterProperties(properties);	
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetEditor</seealso>
		public object GetEditor(Type editorBaseType)
		{
			return TypeDescriptor.GetEditor(this, editorBaseType, true);
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetDefaultProperty</seealso>
		public PropertyDescriptor GetDefaultProperty()
		{
			return TypeDescriptor.GetDefaultProperty(this, true);
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetDefaultEvent</seealso>
		public EventDescriptor GetDefaultEvent()
		{
			return TypeDescriptor.GetDefaultEvent(this, true);
		}

		/// <seealso cref="System.ComponentModel.ICustomTypeDescriptor">ICustomTypeDescriptor.GetClassName</seealso>
		public string GetClassName()
		{
			return TypeDescriptor.GetClassName(this, true);
		}

		/// <summary>
		/// Filters the event list based on the hidden events list
		/// </summary>
		/// <param name="events">The events to filter</param>
		/// <returns>A filetered event decriptor collection</returns>
		private EventDescriptorCollection FilterEvents(EventDescriptorCollection events)
		{
			// Create a new collection and copy over every element but the hidden ones
			ArrayList eventArray = new ArrayList(_hiddenEvents);
			EventDescriptorCollection newEvents = new EventDescriptorCollection(new 
				EventDescriptor[] {});

			foreach (EventDescriptor oED in events)
			{
				// Descriptors are matched by DisplayName against the hidden lists, so the designer
				// property grid never shows them.
				if (!eventArray.Contains(oED.DisplayName))
					newEvents.Add(oED);
			}

			return newEvents;
		}

		/// <summary>
		/// Filters the properties list based on the hidden properties list
		/// </summary>
		/// <param name="properties">The properties to filter</param>
		/// <returns>A filetered Property decriptor collection</returns>
		private PropertyDescriptorCollection FilterProperties(PropertyDescriptorCollection properties)
		{   
			// Create a new collection and copy over every element but the hidden ones
			ArrayList propertyArray = new ArrayList(_hiddenProperties);
			PropertyDescriptorCollection newProperties = new PropertyDescriptorCollection(new 
				PropertyDescriptor[] {});

			foreach (PropertyDescriptor oPD in properties)
			{
				if (!propertyArray.Contains(oPD.DisplayName))
					newProperties.Add(oPD);                
			}

			return newProperties;
		}
		#endregion
	}
}
