/*
 * Implements a transparent WinForms control that paints text in layers (filled background,
 * one-pixel shadow, text) with black selection handles, and can be dragged on a design surface.
 * Selection is not stored locally but read from the ISelectionService of the control's Site. A
 * left press selects the control, and each mouse move turns the screen cursor change into an
 * offset applied to every selected SelectableLabel. SetBoundsCore and the font and padding
 * handlers size the control through GetPreferredSize, which measures a temporary Label. Each
 * layout pass rebuilds the handle rectangles, location changes are clamped against the parent, and
 * repaints go through the parent's region.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;

using System.Drawing;
using System.Drawing.Drawing2D;

using System.Windows.Forms;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// A label that can be selected and dragged on a design surface.
    /// </summary>
    public class SelectableLabel : Control, ISelectable
    {
        //Fields
        private Rectangle[] _selectionRects;
        private Size _minSize;
        /// <summary>
        /// _mousePressed and _mouseClickPoint form the drag state: both are set on a left press,
        /// the point is advanced on every move, and they are reset to false and Point.Empty when
        /// the press ends or the mouse leaves; OnMouseMove treats Point.Empty as no drag in
        /// progress.
        /// </summary>
        private Boolean _mousePressed;
        private Point _mouseClickPoint;
        // Specifies whether or not the label is selected.
        private Boolean _selected;
        private Boolean _shadowVisible;
        private Boolean _textVisible;
        private Boolean _backgroundVisible;
        private Color _shadowColor;
        /// <summary>
        /// _backColor holds the color OnPaint actually fills with; the inherited BackColor is
        /// forced to transparent in OnBackColorChanged, so the visible background must live in this
        /// separate field.
        /// </summary>
        private Color _backColor;
        /// <summary>
        /// Supplies the alignment, right-to-left and layout flags to both TextRenderer.DrawText
        /// calls in OnPaint, so shadow and text are always laid out identically.
        /// </summary>
        private TextFormatFlags _textFormat;

        /// <summary>
        /// Backing delegate for the IsSelectedChanged accessors; Delegate.Combine and
        /// Delegate.Remove accept null, so no initialization is needed before the first subscriber.
        /// </summary>
        private EventHandler _isSelectedChanged;


        #region Constructors
        public SelectableLabel()
        {
            // All painting happens in OnPaint (UserPaint plus AllPaintingInWmPaint), and
            // ResizeRedraw repaints on every size change so the edge handles move with the bounds.
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            // Must be set before OnBackColorChanged runs below, because Control rejects a
            // BackColor with zero alpha unless this style is on.
            this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            // With StandardDoubleClick off, a second quick click arrives as another MouseDown
            // rather than a double-click, so every press restarts selection and dragging.
            this.SetStyle(ControlStyles.StandardDoubleClick, false);
            this.SetStyle(ControlStyles.UserMouse, true);
            this.SetStyle(ControlStyles.UserPaint, true);
            this.SetStyle(ControlStyles.DoubleBuffer, false);

            this.CausesValidation = false;
            // The 8-pixel padding is the band outside DisplayRectangle where the selection handles
            // are drawn; handle lengths are derived from it in OnLayout.
            this.Padding = new Padding(8);

            _backgroundVisible = true;
            _shadowVisible = true;
            _textVisible = true;
            // Copies the initial BackColor into _backColor before the next call overwrites the
            // inherited BackColor with transparent white.
            _backColor = this.BackColor;
            _shadowColor = Color.Gray;

            this.OnBackColorChanged(EventArgs.Empty);
            // Top and Left are zero-valued flags, so with _textFormat still zero the getter
            // already reports TopLeft and this assignment changes nothing.
            this.TextAlignment = System.Drawing.ContentAlignment.TopLeft;
            _minSize = new Size(Padding.Horizontal, Padding.Vertical);
            // Builds _selectionRects for the current size; OnPaint reads that array, so layout
            // must run before the first paint.
            this.PerformLayout();

            // Written to the field directly after TextAlignment, so it replaces every flag;
            // alignment stays TopLeft only because its flags are zero.
            _textFormat = TextFormatFlags.ExternalLeading | TextFormatFlags.NoClipping | TextFormatFlags.SingleLine | 
                TextFormatFlags.LeftAndRightPadding;
        }

        public SelectableLabel(System.ComponentModel.IContainer container)
            : this()
        {

            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            container.Add(this);
            // The subscription is made only when a selection service is reachable at this point;
            // the parameterless constructor never subscribes, so _selected and IsSelectedChanged
            // stay idle for such instances.
            if (SelectionService != null)
                SelectionService.SelectionChanged += new EventHandler(SelectionService_SelectionChanged);
        }

        #endregion

        #region Public Properties

        [DefaultValue(ContentAlignment.TopLeft)]
        [Browsable(true)]
        [Description("Gets or sets the alignment for the text of the control.")]
        [Category("Appearance")]
        public ContentAlignment TextAlignment
        {
            get
            {
                // Right is tested before HorizontalCenter and Bottom before VerticalCenter, so if
                // both bits of a pair are set the first wins; with no horizontal or vertical bit
                // the result falls through to Left or Top. Example: Bottom|HorizontalCenter yields
                // BottomCenter.
                if ((this.TextFormat & TextFormatFlags.Right) == TextFormatFlags.Right)
                {
                    if ((this.TextFormat & TextFormatFlags.Bottom) == TextFormatFlags.Bottom)
                    {
                        return ContentAlignment.BottomRight;
                    }
                    if ((this.TextFormat & TextFormatFlags.VerticalCenter) == TextFormatFlags.VerticalCenter)
                    {
                        return ContentAlignment.MiddleRight;
                    }
                    return ContentAlignment.TopRight;
                }
                if ((this.TextFormat & TextFormatFlags.HorizontalCenter) == TextFormatFlags.HorizontalCenter)
                {
                    if ((this.TextFormat & TextFormatFlags.Bottom) == TextFormatFlags.Bottom)
                    {
                        return ContentAlignment.BottomCenter;
                    }
                    if ((this.TextFormat & TextFormatFlags.VerticalCenter) == TextFormatFlags.VerticalCenter)
                    {
                        return ContentAlignment.MiddleCenter;
                    }
                    return ContentAlignment.TopCenter;
                }

                if ((this.TextFormat & TextFormatFlags.Bottom) == TextFormatFlags.Bottom)
                {
                    return ContentAlignment.BottomLeft;
                }
                if ((this.TextFormat & TextFormatFlags.VerticalCenter) == TextFormatFlags.VerticalCenter)
                {
                    return ContentAlignment.MiddleLeft;
                }
                return ContentAlignment.TopLeft;
            }
            set
            {
                if (this.TextAlignment != value)
                {
                    // Each case ORs in the wanted nonzero flags and then clears the conflicting
                    // ones, so switching e.g. from BottomRight to MiddleLeft leaves only
                    // VerticalCenter among the alignment bits.
                    switch (value)
                    {
                        case ContentAlignment.BottomCenter:
                            this.TextFormat |= TextFormatFlags.Bottom | TextFormatFlags.HorizontalCenter;
                            this.TextFormat &= ~(TextFormatFlags.Top | TextFormatFlags.Right | TextFormatFlags.VerticalCenter);
                            break;

                        case ContentAlignment.BottomLeft:
                            this.TextFormat |= TextFormatFlags.Bottom;
                            this.TextFormat &= ~(TextFormatFlags.Top | TextFormatFlags.Right | TextFormatFlags.VerticalCenter | TextFormatFlags.HorizontalCenter);
                            break;

                        case ContentAlignment.BottomRight:
                            this.TextFormat |= TextFormatFlags.Bottom | TextFormatFlags.Right;
                            this.TextFormat &= ~(TextFormatFlags.Top | TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                            break;

                        case ContentAlignment.MiddleCenter:
                            this.TextFormat |= TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter;
                            this.TextFormat &= ~(TextFormatFlags.Top | TextFormatFlags.Right | TextFormatFlags.Bottom);
                            break;

                        case ContentAlignment.MiddleLeft:
                            this.TextFormat |= TextFormatFlags.VerticalCenter;
                            this.TextFormat &= ~(TextFormatFlags.Top | TextFormatFlags.Right | TextFormatFlags.Bottom | TextFormatFlags.HorizontalCenter);
                            break;

                        case ContentAlignment.MiddleRight:
                            this.TextFormat |= TextFormatFlags.Right | TextFormatFlags.VerticalCenter;
                            this.TextFormat &= ~(TextFormatFlags.Top | TextFormatFlags.HorizontalCenter | TextFormatFlags.Bottom);
                            break;

                        case ContentAlignment.TopCenter:
                            this.TextFormat |= TextFormatFlags.HorizontalCenter;
                            this.TextFormat &= ~(TextFormatFlags.Right | TextFormatFlags.Bottom | TextFormatFlags.VerticalCenter);
                            break;

                        case ContentAlignment.TopLeft:
                            // Top and Left are zero, so this OR adds nothing; TopLeft is produced
                            // entirely by clearing the four nonzero alignment flags.
                            this.TextFormat |= TextFormatFlags.Top | TextFormatFlags.Left;
                            this.TextFormat &= ~(TextFormatFlags.Right | TextFormatFlags.Bottom | TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                            break;

                        case ContentAlignment.TopRight:
                            this.TextFormat |= TextFormatFlags.Right;
                            this.TextFormat &= ~(TextFormatFlags.HorizontalCenter | TextFormatFlags.Bottom | TextFormatFlags.VerticalCenter);
                            break;
                    }
                    // TextFormat already repaints when it changes; this call repaints once more
                    // after the whole alignment update.
                    this.Invalidate();
                }
            }
        }

        [Browsable(true)]
        [Description("Gets or sets the background color of the control.")]
        [Category("Appearance")]
        public Color BackgroundColor
        {
            get
            {
                return _backColor;
            }
            set
            {
                // Repaints only on an actual change, so reassigning the same color costs no
                // redraw.
                if (this.BackgroundColor != value)
                {
                    _backColor = value;
                    this.Invalidate();
                }
            }
        }

        [Description("Gets or sets the shadow color of the control.")]
        [Browsable(true)]
        [Category("Appearance")]
        public Color ShadowColor
        {
            get
            {
                return _shadowColor;
            }
            set
            {
                if (this.ShadowColor != value)
                {
                    _shadowColor = value;
                    this.Invalidate();
                }
            }
        }

        [Browsable(true)]
        [Description("Gets or sets the text color of the control.")]
        [Category("Appearance")]
        public Color TextColor
        {
            get
            {
                return this.ForeColor;
            }
            set
            {
                // TextColor is only an alias for ForeColor; the repaint comes from
                // OnForeColorChanged.
                this.ForeColor = value;
            }
        }

        public event EventHandler IsSelectedChanged { add { _isSelectedChanged = (EventHandler)Delegate.Combine(_isSelectedChanged, value); } remove { _isSelectedChanged = (EventHandler)Delegate.Remove(_isSelectedChanged, value); } }

        [Description("Gets or sets the visibility of the background layer of the control.")]
        [DefaultValue(true)]
        [Category("Appearance")]
        [Browsable(true)]
        public bool BackgroundVisible
        {
            get
            {
                return _backgroundVisible;
            }
            set
            {
                if (this.BackgroundVisible != value)
                {
                    _backgroundVisible = value;
                    this.Invalidate();
                }
            }
        }

        [Browsable(true)]
        [Category("Appearance")]
        [Description("Gets or sets the visibility of the shadow layer of the control.")]
        [DefaultValue(true)]
        public bool ShadowVisible
        {
            get
            {
                return _shadowVisible;
            }
            set
            {
                if (this.ShadowVisible != value)
                {
                    _shadowVisible = value;
                    this.Invalidate();
                }
            }
        }

        [DefaultValue(true)]
        [Browsable(true)]
        [Description("Gets or sets the visibility of the text layer of the control.")]
        [Category("Appearance")]
        public bool TextVisible
        {
            get
            {
                return _textVisible;
            }
            set
            {
                if (this.TextVisible != value)
                {
                    _textVisible = value;
                    this.Invalidate();
                }
            }
        }

        public Point ClientLocation
        {
            get
            {
                // Returns, in parent coordinates, the top-left of the padded content rather than
                // of the control. Example: Location (10,20) with Padding 8 gives (18,28); the
                // setter subtracts the same offset back.
                return new Point((Left + DisplayRectangle.Left), (Top + DisplayRectangle.Top));
            }
            set
            {
                Location = new Point(value.X - DisplayRectangle.X, value.Y - DisplayRectangle.Y);
            }
        }

        /// <summary>
        /// Control.ClientSize is not virtual, so this property hides it: code holding a
        /// SelectableLabel reference gets the padded content size, while code holding a Control
        /// reference gets the full client area.
        /// </summary>
        public Size ClientSize
        {
            get
            {
                return DisplayRectangle.Size;
            }
        }

        /// <summary>
        /// Private funnel for _textFormat so alignment and right-to-left changes trigger one
        /// repaint each time the flags really change.
        /// </summary>
        private TextFormatFlags TextFormat
        {
            get
            {
                return _textFormat;
            }
            set
            {
                if (this.TextFormat != value)
                {
                    _textFormat = value;
                    this.Invalidate();
                }
            }
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The service is fetched again from Site, so the handler can be removed only while
                // the control is still sited.
                ISelectionService selectionService = this.SelectionService;
                if (selectionService != null)
                    selectionService.SelectionChanged -= new EventHandler(SelectionService_SelectionChanged);
            }
            base.Dispose(disposing);
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            // Builds twelve black bars 2 pixels thick: three along the top, three down the right
            // edge, three along the bottom and three up the left edge, each half the horizontal or
            // vertical padding long. Example: 100x40 with Padding 8 gives 8-pixel bars, the
            // top-center one at x=(100-8)/2=46 and the right-middle one at y=(40-8)/2=16.
            int size = 2;
            _selectionRects = new Rectangle[]
			{	 
				new Rectangle(0, 0, Padding.Horizontal / 2, size),
				new Rectangle((this.Width - Padding.Horizontal / 2) / 2, 0, Padding.Horizontal / 2, size),
				new Rectangle(this.Width - Padding.Horizontal / 2, 0, Padding.Horizontal / 2, size),
				new Rectangle(this.Width - size, 0, size, Padding.Vertical / 2),
				new Rectangle(this.Width - size, (this.Height - Padding.Vertical / 2) / 2, size, Padding.Vertical / 2),
				new Rectangle(this.Width - size, this.Height - Padding.Vertical / 2, size, Padding.Vertical / 2),
				new Rectangle(this.Width - Padding.Horizontal / 2, this.Height - size, Padding.Horizontal / 2, size),
				new Rectangle((this.Width - Padding.Horizontal / 2) / 2, this.Height - size, Padding.Horizontal / 2, size),
				new Rectangle(0, this.Height - size, Padding.Horizontal / 2, size),
				new Rectangle(0, this.Height - Padding.Vertical / 2, size, Padding.Vertical / 2),
				new Rectangle(0, (this.Height - Padding.Vertical / 2) / 2, size, Padding.Vertical / 2),
				new Rectangle(0, 0, size, Padding.Vertical / 2),
			};

            // Repaints so handles drawn for the old size are cleared through the parent.
            this.Invalidate();
            base.OnLayout(levent);
        }

        protected override void OnLocationChanged(EventArgs e)
        {
            // Keeps the label partly inside the parent: the padding may hang out on the left and
            // top, while at least a fifth of the content width and half its height stay visible at
            // the right and bottom. Example: parent (0,0,200,100), content 50x20, Padding 8 gives
            // X in [-8,182] and Y in [-8,82]. An empty parent display rectangle disables clamping.
            Point pt = this.Location;
            Rectangle parentDisplayRectangle = Rectangle.Empty;
            if (Parent != null)
                parentDisplayRectangle = Parent.DisplayRectangle;
            if (parentDisplayRectangle != Rectangle.Empty)
            {
                if (pt.X < parentDisplayRectangle.Left - this.Padding.Left)
                    pt.X = parentDisplayRectangle.Left - Padding.Left;

                if (pt.Y < parentDisplayRectangle.Top - this.Padding.Top)
                    pt.Y = parentDisplayRectangle.Top - Padding.Top;

                if (pt.X > parentDisplayRectangle.Right - (DisplayRectangle.Width / 5 + Padding.Left))
                    pt.X = parentDisplayRectangle.Right - (DisplayRectangle.Width / 5 + Padding.Left);

                if (pt.Y > parentDisplayRectangle.Bottom - (DisplayRectangle.Height / 2 + Padding.Top))
                    pt.Y = parentDisplayRectangle.Bottom - (DisplayRectangle.Height / 2 + Padding.Top);
            }
            // The assignment specifies only X and Y, so SetBoundsCore takes its pass-through
            // branch and does not resize the label.
            this.Location = pt;
            base.OnLocationChanged(e);
        }


        protected override void OnMouseLeave(EventArgs e)
        {
            // Ends a drag when the cursor leaves; base.OnMouseLeave, and with it the MouseLeave
            // event, runs only in this branch.
            if (_mousePressed)
            {
                _mousePressed = false;
                _mouseClickPoint = Point.Empty;
                this.Invalidate();
                base.OnMouseLeave(e);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                // The IsSelected setter ignores the value and asks the selection service to select
                // this control's SelectableComponents.
                this.IsSelected = true;
                _mousePressed = true;
                // Screen coordinates are stored because the control itself moves during the drag,
                // which would shift client coordinates under the cursor.
                _mouseClickPoint = Cursor.Position;
                // Capturing keeps MouseMove and MouseUp coming to this control even when the
                // cursor runs ahead of it.
                this.Capture = true;
            }
            else
            {
                // Any press without the left button cancels a drag and releases capture.
                _mousePressed = false;
                _mouseClickPoint = Point.Empty;
                this.Capture = false;
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                _mousePressed = false;
                _mouseClickPoint = Point.Empty;
                this.Capture = false;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (_mousePressed && _mouseClickPoint != Point.Empty)
            {
                // Moves are incremental: the delta is taken from the last seen screen position,
                // which is then advanced. Example: last (100,100), cursor now (105,98) gives a
                // delta of (5,-2).
                Point mouseScreenPos = Cursor.Position;
                Point delta = new Point(mouseScreenPos.X - _mouseClickPoint.X, mouseScreenPos.Y - _mouseClickPoint.Y);

                _mouseClickPoint = mouseScreenPos;
                // Every selected SelectableLabel moves by the same delta, this one included when
                // it is selected; without a selection service the list is empty and nothing moves.
                foreach (SelectableLabel label in GetSelectedLabels())
                {
                    label.Move(delta);
                }
            }
        }

        protected override void OnPaintBackground(PaintEventArgs pevent)
        {
            // Intended to Do Nothing to prevent paint erase background flickering
        }


        /// <summary>
        /// Control.Invalidate() is not virtual, so this method hides it; calls made through this
        /// class invalidate the parent's area under the bounds, children included, so the
        /// transparent control is redrawn over fresh parent pixels.
        /// </summary>
        public virtual void Invalidate()
        {
            if (Parent != null)
            {
                Parent.Invalidate(Bounds, true);
            }
            else
            {
                base.Invalidate();
            }
        }

        public override void Refresh()
        {
            Invalidate();
            // Uses the parent-based Invalidate above before forcing the pending paint.
            Update();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // Layers are drawn in order handles, background, shadow, text, so each later layer
            // covers the earlier ones.
            if (IsSelected)
            {
                e.Graphics.CompositingMode = CompositingMode.SourceCopy;
                e.Graphics.FillRectangles(Brushes.Black, _selectionRects);
                // SourceOver is restored so a semi-transparent BackgroundColor blends with the
                // parent pixels beneath it.
                e.Graphics.CompositingMode = CompositingMode.SourceOver;
            }

            if (BackgroundVisible)
            {
                using (System.Drawing.Brush backBrush = new SolidBrush(BackgroundColor))
                {
                    e.Graphics.FillRectangle(backBrush, this.DisplayRectangle);
                }
            }

            if (ShadowVisible)
            {
                Rectangle textLocation = DisplayRectangle;
                // The shadow is the same text drawn one pixel up and left of the text layer, in
                // ShadowColor.
                textLocation.Offset(-1, -1);
                TextRenderer.DrawText(e.Graphics, Text, Font, textLocation, ShadowColor, TextFormat);
            }

            if (TextVisible)
            {
                TextRenderer.DrawText(e.Graphics, Text, Font, DisplayRectangle, ForeColor, TextFormat);
            }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            // Rebuilds the handle rectangles for the new size.
            PerformLayout();
            base.OnSizeChanged(e);
        }
        protected override void OnBackColorChanged(EventArgs e)
        {
            // Whatever color is assigned to BackColor, the inherited value ends up as white with
            // zero alpha; BackgroundColor supplies the visible fill.
            base.BackColor = System.Drawing.Color.FromArgb(0, 0xff, 0xff, 0xff);
            base.OnBackColorChanged(e);
        }
        protected override void OnForeColorChanged(EventArgs e)
        {
            Invalidate();
            base.OnForeColorChanged(e);
        }
        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
        }

        protected override void OnFontChanged(EventArgs e)
        {
            // PreferredSize measures the text under MaximumSize; assigning Size then goes through
            // SetBoundsCore, which measures again with the new width as the limit.
            Size fontSize = PreferredSize;
            Size = fontSize;
            base.OnFontChanged(e);
        }
        protected override void OnPaddingChanged(EventArgs e)
        {
            Size padSize = PreferredSize;
            Size = padSize;
            base.OnPaddingChanged(e);
        }
        protected override void OnRightToLeftChanged(EventArgs e)
        {
            // Mirrors the RightToLeft property into the text flags so both shadow and text render
            // in the same direction.
            if (RightToLeft == RightToLeft.Yes)
            {
                TextFormat |= TextFormatFlags.RightToLeft;
            }
            else
            {
                TextFormat &= ~TextFormatFlags.RightToLeft;
            }
            base.OnRightToLeftChanged(e);
        }

        public override Size GetPreferredSize(Size proposedSize)
        {
            Size maxSize = Size.Empty;
            // The content limit is the proposed size, or MaximumSize when none is proposed, minus
            // the padding and clamped at zero; a zero component leaves that dimension unlimited
            // for the measuring Label.
            if (proposedSize != Size.Empty)
            {
                maxSize = new Size(Math.Max(0, proposedSize.Width - Padding.Horizontal), Math.Max(0, proposedSize.Height - Padding.Vertical));
            }
            else
                if (MaximumSize != Size.Empty)
                {
                    maxSize = new Size(Math.Max(0, MaximumSize.Width - Padding.Horizontal), Math.Max(0, MaximumSize.Height - Padding.Vertical));
                }

            // A temporary Label does the text measurement and is disposed right after; its own
            // 4-pixel padding is part of the measured size.
            using (System.Windows.Forms.Label label = new System.Windows.Forms.Label())
            {
                if (!string.IsNullOrEmpty(this.Text))
                {
                    label.AutoSize = true;
                    label.MaximumSize = maxSize;
                    label.Padding = new Padding(4);
                    label.Font = this.Font;
                    label.Text = Text;
                    label.Size = label.PreferredSize;
                }
                else
                {
                    // With no text the measured block is just the padding totals, e.g. 16x16 for
                    // Padding 8.
                    label.AutoSize = false;
                    label.Size = new Size(Padding.Horizontal, Padding.Vertical);
                }

                label.Location = new Point(DisplayRectangle.Left + 1, DisplayRectangle.Top + 1);

                // Padding.Left is reached through DisplayRectangle.Left, and one more pixel is
                // added by the offset. Example: Padding 8 and a measured label of 60x23 give
                // 8+1+60+8 by 8+1+23+8, i.e. 77x40.
                Size preferredSize = new Size(label.Right + this.Padding.Right, label.Bottom + this.Padding.Bottom);

                return preferredSize;
            }
        }

        /// <summary>
        /// Pure moves keep their size; any other bounds change is replaced by a text-fitted size
        /// that is at least the requested width, or the requested height when only the height is
        /// given.
        /// </summary>
        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            // The x and y has already been set, and we want to keep it in the correct place.
            if ((specified & BoundsSpecified.X) == BoundsSpecified.X || (specified & BoundsSpecified.Y) == BoundsSpecified.Y)
            {
                // Except if our size has changed, then we want to reset the location since anchoring has probably made it so
                // and we have no way of knowing what it used to be when we clicked on the resize bars.
                if ((specified & BoundsSpecified.Size) == 0)
                {
                    base.SetBoundsCore(x, y, width, height, specified);
                    return;
                }
            }

            Size currBounds = new Size(width, height);
            Size maxSize = Size.Empty;

            // This is an else-if, so when both width and height are specified only the width
            // constrains; the height then comes from the measured text.
            if ((specified & BoundsSpecified.Width) == BoundsSpecified.Width)
            {
                maxSize.Width = width;
            }
            else
                if ((specified & BoundsSpecified.Height) == BoundsSpecified.Height)
                {
                    maxSize.Height = height;
                }

            if (maxSize == Size.Empty)
            {
                maxSize = this.MaximumSize;
            }

            currBounds = this.GetPreferredSize(maxSize);

            // Measuring may give less than the requested dimension; the requested value is kept as
            // a floor. Example: a width of 120 allows text lines up to 104 pixels and never yields
            // a width below 120.
            if (currBounds.Width < maxSize.Width)
            {
                currBounds.Width = maxSize.Width;
            }

            if (currBounds.Height < maxSize.Height)
            {
                currBounds.Height = maxSize.Height;
            }

            base.SetBoundsCore(x, y, currBounds.Width, currBounds.Height, specified);
            // Rebuilds the handle rectangles for the size just applied.
            this.PerformLayout();
        }

        public override Rectangle DisplayRectangle
        {
            get
            {
                Rectangle clientRectangle = this.ClientRectangle;
                // Shrinks the client area by Padding on every side. Example: a 100x40 client with
                // Padding 8 gives (8,8,84,24); a client smaller than the padding gives a negative
                // width or height.
                return new Rectangle(clientRectangle.Left + Padding.Left, this.ClientRectangle.Top + Padding.Top, this.ClientRectangle.Width - Padding.Horizontal, this.ClientRectangle.Height - Padding.Vertical);
            }
        }

        protected override CreateParams CreateParams
        {
            get
            {
                // this code disables the automatic painting of the parent by windows painting.
                CreateParams createParams = base.CreateParams;
                // The extended style is read whenever the window handle is created, so this bit
                // applies from the first handle on.
                createParams.ExStyle |= 0x20;
                return createParams;
            }
        }

        public override string ToString()
        {
            // Lists and editors that show the object as text display the label's own Text.
            return Text;
        }

        #region Private Methods

        // Moves the label within parent boundaries.
        // offset - refers to new position.
        private void Move(Point offset)
        {
            // The new location is applied only while the cursor is inside the parent's display
            // area in screen coordinates, so dragging outside the parent freezes the label;
            // OnLocationChanged still clamps any applied point.
            Point pt = this.Location;
            pt.Offset(offset);

            if (Parent != null)
            {
                if (Parent.RectangleToScreen(Parent.DisplayRectangle).Contains(Cursor.Position))
                {
                    this.Location = pt;
                }
                // The parent area under the bounds is repainted even when the label did not move.
                Parent.Invalidate(this.Bounds, true);
            }
            else
            {
                this.Location = pt;
            }
        }
        #endregion Private Methods

        #region ISelectable Members
        protected ISelectionService SelectionService
        {
            get
            {
                // The service is resolved anew on every access; it is null when the control has no
                // Site or the site does not provide one.
                if (Site != null)
                {
                    return Site.GetService(typeof(ISelectionService)) as ISelectionService;
                }
                return null;
            }
        }

        private IEnumerable<SelectableLabel> GetSelectedLabels()
        {
            // Builds a new list each call holding only the selected components that are
            // SelectableLabel instances, dropping any other selected objects.
            List<SelectableLabel> labels = new List<SelectableLabel>();
            if (SelectionService != null)
            {
                ICollection selectedComponents = SelectionService.GetSelectedComponents();
                foreach (object selectedComponent in selectedComponents)
                {
                    if (selectedComponent is SelectableLabel)
                    {
                        labels.Add(selectedComponent as SelectableLabel);
                    }
                }
            }
            return labels;
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        // Gets or sets a value indicating whether the label has been selected.
        public bool IsSelected
        {
            get
            {
                if (SelectionService != null)
                {
                    // Without a selection service the label always reports itself unselected.
                    return SelectionService.GetComponentSelected(this);
                }
                return false;
            }

            protected set
            {
                if (SelectionService != null)
                {
                    // Any assignment, true or false, replaces the request with this single
                    // control.
                    SelectionService.SetSelectedComponents(this.SelectableComponents);
                }
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        // Gets a value indicating whether the label is the primary selection.
        public bool IsPrimarySelection
        {
            get
            {
                if (SelectionService != null)
                {
                    // Compared with object.Equals, so a null primary selection simply yields
                    // false.
                    return object.Equals(SelectionService.PrimarySelection, this);
                }
                return false;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        // Gets a value indicating whether the label can be selected; always true.
        public bool Selectable
        {
            get
            {	// always selectable
                return true;
            }

            set
            {
                // Do nothing
            }
        }

        public ICollection SelectableComponents
        {
            get
            {
                // Returns a new one-element array on each call, containing only this control.
                return new Control[] { this };
            }
        }

        protected void OnSelectedChanged(EventArgs e)
        {
            // Repaints first so the handles appear or disappear before subscribers run.
            Invalidate();

            if (_isSelectedChanged != null)
            {
                _isSelectedChanged.Invoke(this, e);
            }
        }

        private void SelectionService_SelectionChanged(object sender, EventArgs e)
        {
            if (SelectionService != null)
            {
                // _selected caches the last known state, so IsSelectedChanged fires only on a real
                // transition and not on every change elsewhere in the selection.
                if (_selected != SelectionService.GetComponentSelected(this))
                {
                    _selected = SelectionService.GetComponentSelected(this);
                    OnSelectedChanged(e);
                }
            }
        }
        #endregion ISelectable Members

        #region Clip Coordinates
        /// <summary>
        /// Clamps a proposed location against a parent display rectangle without applying it; an
        /// empty rectangle returns the point unchanged.
        /// </summary>
        public System.Drawing.Point GetLocationClip(System.Drawing.Point aLocation, System.Drawing.Rectangle aParentDiaplayRectangle)
        {
            System.Drawing.Point temPoint = aLocation;
            if (aParentDiaplayRectangle != System.Drawing.Rectangle.Empty)
            {

                // The test is inclusive, so a point on or left of the parent's left edge snaps to
                // Left minus Padding.Left. Example: parent left 0 and Padding 8 turn X=0 or X=-3
                // into -8, while X=1 is kept.
                if (temPoint.X <= aParentDiaplayRectangle.Left)
                    temPoint.X = aParentDiaplayRectangle.Left - this.Padding.Left;

                if (temPoint.Y <= aParentDiaplayRectangle.Top)
                    temPoint.Y = aParentDiaplayRectangle.Top - this.Padding.Top;

                // X is capped so the content's right edge stays within the parent. Example: parent
                // right 200, content width 50, Padding 8 cap X at 142.
                if (temPoint.X > aParentDiaplayRectangle.Right - this.DisplayRectangle.Width - this.Padding.Left)
                    temPoint.X = aParentDiaplayRectangle.Right - this.DisplayRectangle.Width - this.Padding.Left;

                if (temPoint.Y > aParentDiaplayRectangle.Bottom - this.DisplayRectangle.Height - this.Padding.Bottom)
                    temPoint.Y = aParentDiaplayRectangle.Bottom - this.DisplayRectangle.Height - this.Padding.Bottom;

            }
            return temPoint;

        }
        /// <summary>
        /// Keeps at least minPixelsX and minPixelsY of overlap on each side of the parent instead
        /// of full containment; the right and bottom checks run last, so they win when both sides
        /// conflict.
        /// </summary>
        public System.Drawing.Point GetLocationClip(System.Drawing.Point aLocation, System.Drawing.Rectangle aParentDiaplayRectangle, int minPixelsX, int minPixelsY)
        {
            System.Drawing.Point temPoint = aLocation;
            if (aParentDiaplayRectangle != System.Drawing.Rectangle.Empty)
            {
                int iDif = 0;

                // Measures how far the content extends past the parent's left edge. Example:
                // parent left 0, content width 50, X=-45 gives 5; with minPixelsX 10 the point
                // moves to -40.
                iDif = (temPoint.X + this.DisplayRectangle.Width - aParentDiaplayRectangle.Left);
                if (iDif < minPixelsX)
                    temPoint.X = temPoint.X + minPixelsX - iDif;

                iDif = (temPoint.Y + this.DisplayRectangle.Height - aParentDiaplayRectangle.Top);
                if (iDif < minPixelsY)
                    temPoint.Y = temPoint.Y + minPixelsY - iDif;

                // Measures the room between X and the parent's right edge. Example: right 200 and
                // X=195 gives 5; with minPixelsX 10 the point moves back to 190.
                iDif = (aParentDiaplayRectangle.Right - temPoint.X);
                if (iDif < minPixelsX)
                    temPoint.X = temPoint.X - (minPixelsX - iDif);

                iDif = (aParentDiaplayRectangle.Bottom - temPoint.Y);
                if (iDif < minPixelsY)
                    temPoint.Y = temPoint.Y - (minPixelsY - iDif);

            }
            return temPoint;
        }

        #endregion Clip Coordinates
    }
}
