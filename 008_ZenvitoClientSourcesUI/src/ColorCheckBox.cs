/*
 * Paints a Windows Forms checkbox as a color swatch. The constructor sizes the swatch from the
 * themed checkbox part and prerenders two bitmaps: a checkerboard background and a bordered
 * highlight. OnLayout places the swatch rectangle according to CheckAlign. OnPaint then draws over
 * the base checkbox: the highlight when checked, the checkerboard when the color is translucent,
 * and finally a fill with the color brush. The Value setter swaps that brush and repaints, and
 * Dispose releases the brush and both bitmaps; _chkRect is shared state whose size is fixed here
 * and whose location changes on every layout pass.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms.VisualStyles;
using ContentAlignment = System.Drawing.ContentAlignment;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Represents a special checkbox which can be used to select a color value.  The checkbox displays the
    /// color it represents, and a standard check image is shown when the checkbox is checked.
    /// </summary>
    public class ColorCheckBox : CheckBox
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ColorCheckBox"/> class.
        /// </summary>
        public ColorCheckBox()
        {
            // While no brush exists the getter reports Black, so this different value creates the
            // first brush that OnPaint fills with; its alpha of 100 also makes the checkerboard
            // show through.
            this.Value = Color.FromArgb(100, Color.Red);
            // OnPaint draws up to three layers over the base checkbox on each paint, and double
            // buffering keeps those steps from appearing one by one.
            this.SetStyle(ControlStyles.OptimizedDoubleBuffer, true);

            // determine the dimensions of the checkbox and the region of the checkbox
            try
            {
                // VisualStyleRenderer throws when visual styles are unavailable; the catch then
                // falls back to a 16 by 16 swatch with no margin.
                using (Graphics g = CreateGraphics())
                {
                    VisualStyleRenderer r = new VisualStyleRenderer(VisualStyleElement.Button.CheckBox.UncheckedNormal);
                    _chkRect.Size = r.GetPartSize(g, ThemeSizeType.Draw);
                    // OnLayout adds this margin to the swatch position along the edges it aligns
                    // to.
                    _chkMargin = new Padding(0, 2, 1, 1);
                }
            }
            catch (Exception)
            {
                _chkRect.Size = new Size(16, 16);
                _chkMargin = Padding.Empty;
            }

            // generate a checkbox bitmap
            _backImage = new Bitmap(_chkRect.Width, _chkRect.Height);
            // The background matches the swatch size: a grey checkerboard overlaid with a diagonal
            // gradient from transparent to white, so translucent colors drawn on it look
            // see-through.
            using (Graphics g = Graphics.FromImage(_backImage))
            {
                using (HatchBrush hb = new HatchBrush(HatchStyle.SmallCheckerBoard, Color.FromArgb(0x80, 0x80, 0x80), Color.FromArgb(0xCF, 0xCF, 0xCF)))
                    g.FillRectangle(hb, _chkRect);
                using (LinearGradientBrush lb = new LinearGradientBrush(_chkRect, Color.Transparent, Color.White, -45))
                    g.FillRectangle(lb, _chkRect);
            }

            // generate a selected ring bitmap
            _chkImage = new Bitmap(_chkRect.Width + 6, _chkRect.Height + 6);
            // The highlight bitmap is 6 pixels larger in each dimension, so OnPaint can center it
            // to leave a 3-pixel band around the swatch.
            using (Graphics g = Graphics.FromImage(_chkImage))
            {
                // A translucent light blue fill forms the band; the swatch fill later covers the
                // center.
                g.Clear(Color.FromArgb(200, 198, 214, 239));
                using (Pen p = new Pen(Color.FromArgb(49, 106, 197), 1.0f))
                {
                    Rectangle gr = new Rectangle(Point.Empty, _chkImage.Size);
                    p.Alignment = PenAlignment.Center;
                    // Right and Bottom are one past the last pixel, so the border lines use Right
                    // - 1 and Bottom - 1; for a 16 by 16 swatch the bitmap is 22 by 22 and the
                    // right edge is drawn at x = 21.
                    g.DrawLine(p, gr.Left, gr.Top, gr.Right - 1, gr.Top);
                    g.DrawLine(p, gr.Right - 1, gr.Top, gr.Right - 1, gr.Bottom - 1);
                    g.DrawLine(p, gr.Left, gr.Bottom - 1, gr.Right - 1, gr.Bottom - 1);
                    g.DrawLine(p, gr.Left, gr.Top, gr.Left, gr.Bottom - 1);
                }
            }
        }

        /// <summary>
        /// Gets or sets the color value represented by this control.
        /// </summary>
        public Color Value
        {
            // The brush is null only before the first assignment in the constructor and after
            // Dispose.
            get { return _foreBrush == null ? Color.Black : _foreBrush.Color; }
            set
            {
                // Assigning the current color again keeps the existing brush and skips the
                // repaint.
                if (Value != value)
                {
                    if (_foreBrush != null)
                    {
                        // The control owns the brush, so the old one is disposed before being
                        // replaced.
                        _foreBrush.Dispose();
                        _foreBrush = null;
                    }
                    _foreBrush = new SolidBrush(value);
                    Invalidate();
                }
            }
        }

        /// <summary>
        /// Gets or sets the alignment of the check image.
        /// </summary>
        public new ContentAlignment CheckAlign
        {
            get { return base.CheckAlign; }
            set
            {
                // PerformLayout runs OnLayout, which recomputes the swatch location for the new
                // alignment; without it the swatch would stay where it was until the next layout
                // pass.
                if (CheckAlign != value)
                {
                    base.CheckAlign = value;
                    this.PerformLayout();
                }
            }
        }

        /// <summary>
        /// Releases managed and unmanaged resources used by this instance.
        /// </summary>
        /// <param name="disposing"><see langword="true"/> to release both managed and unmanaged resources; <see langword="false"/> to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Brush and bitmaps are released only on an explicit dispose; nulling them makes the
            // Value getter fall back to Black afterwards.
            if (disposing)
            {
                if (_backImage != null)
                {
                    _backImage.Dispose();
                    _backImage = null;
                }

                if (_foreBrush != null)
                {
                    _foreBrush.Dispose();
                    _foreBrush = null;
                }

                if (_chkImage != null)
                {
                    _chkImage.Dispose();
                    _chkImage = null;
                }
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Occurs when the checkbox is ready to paint.
        /// </summary>
        /// <param name="e">A <see cref="PaintEventArgs"/> object containing the event data.</param>
        protected override void OnPaint(PaintEventArgs e)
        {
            // The base checkbox and its text are painted first; every layer below is drawn on top
            // of them at _chkRect.
            base.OnPaint(e);

            if (Checked)
            {
                Point p = _chkRect.Location;
                // The offset is half the size difference, -3 on each axis, so with the swatch at
                // (4, 4) the highlight is drawn from (1, 1) and surrounds it evenly.
                p.Offset((_backImage.Width - _chkImage.Width) / 2, (_backImage.Height - _chkImage.Height) / 2);
                e.Graphics.DrawImageUnscaled(_chkImage, p);
            }

            // An opaque fill would hide the checkerboard completely, so it is drawn only when the
            // color has some transparency.
            if (Value.A < 255)
                e.Graphics.DrawImageUnscaled(_backImage, _chkRect.Location);

            // The color fill comes last so it tints the checkerboard and sits inside the highlight
            // band.
            e.Graphics.FillRectangle(_foreBrush, _chkRect);
        }

        /// <summary>
        /// Places the swatch rectangle for the current CheckAlign inside DisplayRectangle, offset
        /// by the control's Padding and the swatch margin; the swatch size is left unchanged.
        /// </summary>
        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout (e);

            switch (this.CheckAlign)
            {
                case ContentAlignment.TopLeft:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Left + _chkMargin.Left + Padding.Left,
                        DisplayRectangle.Top + _chkMargin.Top + Padding.Top);
                    break;
                // Centered cases split the remaining width evenly and subtract the right margin
                // instead of applying Padding; for a 100-wide display area and the 16-wide
                // fallback swatch with no margin, x is (100 - 16) / 2 = 42.
                case ContentAlignment.TopCenter:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Left + ((DisplayRectangle.Width - _chkRect.Width) / 2) - _chkMargin.Right,
                        DisplayRectangle.Top + _chkMargin.Top + Padding.Top);
                    break;
                case ContentAlignment.TopRight:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Right - _chkRect.Width - _chkMargin.Right - Padding.Right,
                        DisplayRectangle.Top + _chkMargin.Top + Padding.Top);
                    break;
                // Middle cases center vertically and then shift by Padding.Top - Padding.Bottom;
                // with a 20-high display area, a 16-high swatch and no padding, y is (20 - 16) / 2
                // = 2.
                case ContentAlignment.MiddleRight:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Right - _chkRect.Width - _chkMargin.Right - Padding.Right,
                        DisplayRectangle.Top + ((DisplayRectangle.Height - _chkRect.Height) / 2) - Padding.Bottom + Padding.Top);
                    break;
                case ContentAlignment.BottomRight:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Right - _chkRect.Width - _chkMargin.Right - Padding.Right,
                        DisplayRectangle.Bottom - _chkRect.Height - _chkMargin.Bottom - Padding.Bottom);
                    break;
                case ContentAlignment.BottomCenter:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Left + ((DisplayRectangle.Width - _chkRect.Width) / 2) - _chkMargin.Right,
                        DisplayRectangle.Bottom - _chkRect.Height - _chkMargin.Bottom - Padding.Bottom);
                    break;
                case ContentAlignment.BottomLeft:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Left + _chkMargin.Left + Padding.Left,
                        DisplayRectangle.Bottom - _chkRect.Height - _chkMargin.Bottom - Padding.Bottom);
                    break;
                case ContentAlignment.MiddleLeft:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Left + _chkMargin.Left + Padding.Left,
                        DisplayRectangle.Top + ((DisplayRectangle.Height - _chkRect.Height) / 2) - Padding.Bottom + Padding.Top);
                    break;
                case ContentAlignment.MiddleCenter:
                    _chkRect.Location = new Point(
                        DisplayRectangle.Left + ((DisplayRectangle.Width - _chkRect.Width) / 2) - _chkMargin.Right,
                        DisplayRectangle.Top + ((DisplayRectangle.Height - _chkRect.Height) / 2) - Padding.Bottom + Padding.Top);
                    break;
            }

            // OnPaint reads _chkRect directly, so a repaint is requested to show the new location.
            Invalidate();
        }

        private Image _backImage;
        private Image _chkImage;
        private SolidBrush _foreBrush;
        /// <summary>
        /// Swatch bounds used by OnPaint; Size is fixed by the constructor and Location is set by
        /// OnLayout.
        /// </summary>
        private Rectangle _chkRect;
        private Padding _chkMargin;
    }
}
