namespace Zenvito.Client.UI.Windows {
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Windows.Forms.VisualStyles;
	
	
	/// <summary>
	/// Owner-drawn button showing a glyph, a larger command caption and a smaller explanation below
	/// it. With AutoSize on, it resizes itself to fit the text whenever bounds, text, explanation
	/// or glyph flag change.
	/// </summary>
	public class CommandLinkButton : ButtonBase, IButtonControl {
		
		/// <summary>
		/// System.ComponentModel.IContainer object that contains the CommandLink control and all
		/// associated child controls and components. Use the Add method of this object to add
		/// child controls and components. Use the Dispose method of this object to dispose of
		/// the CommandLink and all child controls and resources.
		/// </summary>
		private IContainer components;
		
		private Boolean _autoSize = true;

		private Size _manualSize;
		
		private Boolean _hot;
		
		private Boolean _pressed;
		
		private Font _commandFont;
		
		private StringFormat _format;

		private String _id;

		private String _explanation;

		private Boolean _noGlyph;

		private Rectangle _glyphRect;

		private Rectangle _commandRect;

		private Rectangle _explanationRect;
		
		/// <summary>
		/// Creates a new instance of a CommandLink class with default property values.
		/// </summary>
		public CommandLinkButton() {
			// The id defaults to the localized OK caption, not the "OK" id, and Tag is only set
			// when Id is assigned through its setter.
			this._id = global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_OK;
			// Kept in step with DefaultSize.
			this._manualSize = this.DefaultSize;
			this.InitializeComponent();
			// Enable flicker free animation
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.CacheText, true);
			// Opaque plus UserPaint means OnPaint must fill the whole client area itself, which
			// PaintBackground does.
			this.SetStyle(ControlStyles.Opaque, true);
			this.SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.Selectable, true);
			this.SetStyle(ControlStyles.StandardClick, true);
			this.SetStyle(ControlStyles.UserPaint, true);
		}
		
		/// <summary>
		/// Creates a new instance of a CommandLink class that represents a specified CommandLink.
		/// </summary>
		/// <param name="command">The CommandLink from which to build this control.</param>
		public CommandLinkButton(CommandLink command) : 
				this() {
			this.Text = command.Command;
			this._explanation = command.Explanation;
			// Assigned to the field directly, so Tag is not set and IdChanged is not raised for
			// this id.
			this._id = command.Id;
			this._noGlyph = command.NoGlyph;
		}
		
		/// <summary>
		/// Gets or sets the primary text displayed by this CommandLink control.
		/// </summary>
		public String Command {
			get {
				return this.Text;
			}
			set {
				if ((this.Command != value)) {
					this.Text = value;
					this.OnCommandChanged(EventArgs.Empty);
				}
			}
		}
		
		/// <summary>
		/// Gets or sets the secondary, or explanation text displayed by this CommandLink control.
		/// </summary>
		public String Explanation {
			get {
				return this._explanation;
			}
			set {
				if ((this.Explanation != value)) {
					this._explanation = value;
					this.OnExplanationChanged(EventArgs.Empty);
				}
			}
		}
		
		public String Id {
			get {
				return this._id;
			}
			set {
				if ((this.Id != value)) {
					this._id = value;
					// Tag is overwritten each time the id changes so the pressed button can be
					// mapped back to its CommandButton id.
					this.Tag = (CommandButton.CommandButtonTagPrefix + value);
					this.OnIdChanged(EventArgs.Empty);
				}
			}
		}
		
		public Boolean NoGlyph {
			get {
				return this._noGlyph;
			}
			set {
				if ((this.NoGlyph != value)) {
					this._noGlyph = value;
					this.OnNoGlyphChanged(EventArgs.Empty);
				}
			}
		}
		
		[DefaultValue(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[Browsable(true)]
		public override Boolean AutoSize {
			get {
				return this._autoSize;
			}
			set {
				if ((this.AutoSize != value)) {
					this._autoSize = value;
					// Turning AutoSize on resizes right away; turning it off keeps the current
					// size.
					if (this.AutoSize) {
						this.Size = this.GetPreferredSize(this.Size);
					}
				}
			}
		}
		
		public Font CommandFont {
			get {
				// The command font is created lazily by OnFontChanged, which also raises
				// FontChanged, so the first read can fire that event.
				if ((this._commandFont == null)) {
					this.OnFontChanged(EventArgs.Empty);
				}
				return this._commandFont;
			}
		}
		
		/// <summary>
		/// Only present to fulfill the IButtonControl contract.
		/// </summary>
		public DialogResult DialogResult {
			get {
				// Always None, and the setter is ignored, so this button never closes a form by
				// itself; callers must handle Click.
				return DialogResult.None;
			}
			set {
			}
		}
		
		protected override Padding DefaultPadding {
			get {
				return new Padding(8);
			}
		}
		
		protected override Size DefaultSize {
			get {
				return new Size(75, 23);
			}
		}
		
		protected virtual TextFormatFlags FormatFlags {
			get {
				// WordBreak lets long captions wrap within the rectangles computed in OnLayout.
				TextFormatFlags tff = TextFormatFlags.Default;
				tff = (tff | TextFormatFlags.WordBreak);
				if ((this.RightToLeft == RightToLeft.Yes)) {
					tff = (tff | TextFormatFlags.RightToLeft);
				}
				return tff;
			}
		}
		
		public event EventHandler CommandChanged;
		
		public event EventHandler ExplanationChanged;

		/// <summary>
		/// Occurs when the Id of this CommandLink has been changed.
		/// </summary>
		public event EventHandler IdChanged;

		public event EventHandler NoGlyphChanged;

		/// <summary>
		/// Occurs when the Default value of this CommandLink has been changed.
		/// </summary>
		public event EventHandler DefaultChanged;
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(Boolean disposing) {
			if (disposing) {
				if (this.components != null) {
					this.components.Dispose();
					this.components = null;
				}
				if (this._commandFont != null) {
					this._commandFont.Dispose();
					this._commandFont = null;
				}
				if (this._format != null) {
					this._format.Dispose();
					this._format = null;
				}
			}
			base.Dispose(disposing);
		}
		
		/// <summary>
		/// Raises the FontChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnFontChanged(EventArgs e) {
			// The command caption is two points larger than the control font, e.g. 8.25pt Tahoma
			// gives 10.25pt. The previous command font is replaced without being disposed here.
			this._commandFont = new System.Drawing.Font(this.Font.FontFamily, (this.Font.SizeInPoints + 2F), System.Drawing.GraphicsUnit.Point);
			base.OnFontChanged(e);
		}
		
		/// <summary>
		/// Raises the MouseEnter event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnMouseEnter(EventArgs e) {
			if (this.Enabled) {
				this._hot = true;
				this.Invalidate();
			}
			base.OnMouseEnter(e);
		}
		
		/// <summary>
		/// Raises the MouseDown event.
		/// </summary>
		/// <param name="e">A System.Windows.Forms.MouseEventArgs that contains the event data.</param>
		protected override void OnMouseDown(MouseEventArgs e) {
			if (this.Enabled) {
				this._pressed = true;
				this.Invalidate();
			}
			base.OnMouseDown(e);
		}
		
		/// <summary>
		/// Raises the MouseUp event.
		/// </summary>
		/// <param name="e">A System.Windows.Forms.MouseEventArgs that contains the event data.</param>
		protected override void OnMouseUp(MouseEventArgs e) {
			if (this.Enabled) {
				this._pressed = false;
				this.Invalidate();
			}
			base.OnMouseUp(e);
		}
		
		/// <summary>
		/// Raises the MouseLeave event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnMouseLeave(EventArgs e) {
			if (this.Enabled) {
				this._hot = false;
				this.Invalidate();
			}
			base.OnMouseLeave(e);
		}
		
		/// <summary>
		/// Raises the SizeChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnSizeChanged(EventArgs e) {
			// Layout rectangles depend on Width and Padding, so both changes must rerun OnLayout.
			this.PerformLayout();
			base.OnSizeChanged(e);
		}
		
		/// <summary>
		/// Raises the PaddingChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnPaddingChanged(EventArgs e) {
			this.PerformLayout();
			base.OnPaddingChanged(e);
		}

		/// <summary>
		/// Raises the CommandChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected virtual void OnCommandChanged(EventArgs e) {
			EventHandler h = this.CommandChanged;
			if ((h != null)) {
				h.Invoke(this, e);
			}
			// Passing BoundsSpecified.None skips the position-only shortcut in SetBoundsCore, so
			// AutoSize recomputes the size for the new text.
			this.SetBoundsCore(this.Left, this.Top, this.Width, this.Height, System.Windows.Forms.BoundsSpecified.None);
		}
		
		/// <summary>
		/// Raises the ExplanationChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected virtual void OnExplanationChanged(EventArgs e) {
			EventHandler h = this.ExplanationChanged;
			if ((h != null)) {
				h.Invoke(this, e);
			}
			this.SetBoundsCore(this.Left, this.Top, this.Width, this.Height, System.Windows.Forms.BoundsSpecified.None);
		}
		
		/// <summary>
		/// Raises the IdChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected virtual void OnIdChanged(EventArgs e) {
			EventHandler h = this.IdChanged;
			if ((h != null)) {
				h.Invoke(this, e);
			}
			// The id is not drawn, so no resize is needed; this only relays out and repaints.
			this.PerformLayout();
		}
		
		/// <summary>
		/// Raises the NoGlyphChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected virtual void OnNoGlyphChanged(EventArgs e) {
			EventHandler h = this.NoGlyphChanged;
			if ((h != null)) {
				h.Invoke(this, e);
			}
			this.SetBoundsCore(this.Left, this.Top, this.Width, this.Height, System.Windows.Forms.BoundsSpecified.None);
		}
		
		/// <summary>
		/// Raises the DefaultChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected virtual void OnDefaultChanged(EventArgs e) {
			EventHandler h = this.DefaultChanged;
			if ((h != null)) {
				h.Invoke(this, e);
			}
			this.Invalidate();
		}
		
		/// <summary>
		/// Raises the RightToLeftChanged event.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnRightToLeftChanged(EventArgs e) {
			this.PerformLayout();
			base.OnRightToLeftChanged(e);
		}
		
		/// <summary>
		/// Raises the Layout event.
		/// </summary>
		/// <param name="e">A System.Windows.Forms.LayoutEventArgs that contains the event data.</param>
		protected override void OnLayout(LayoutEventArgs e) {
			Size normalSize = Zenvito.Client.UI.Windows.Properties.Resources.CommandLinkGlyph_Normal.Size;
			// Five extra pixels of gap between glyph and command text; GetPreferredSize uses the
			// same 5 as picture padding and both must match.
			this._glyphRect = new System.Drawing.Rectangle(this.Padding.Left, this.Padding.Top, normalSize.Width+5, normalSize.Height);
			if (this.NoGlyph) {
				this._glyphRect.Width = 0;
				this._glyphRect.Height = 0;
			}
			// A throwaway Label is used only to measure wrapped text size.
			Label label = new Label();
			if (!String.IsNullOrEmpty(this.Text)) {
				label.AutoSize = true;
				// Text wraps to the width left after the glyph and right padding, never below
				// zero.
				label.MaximumSize = new System.Drawing.Size(Math.Max(0, (this.Width - this._glyphRect.Right - this.Padding.Right)), this.MaximumSize.Height);
				label.Font = this.CommandFont;
				label.Text = this.Text;
				this._commandRect.Size = label.PreferredSize;
			}
			else {
				this._commandRect.Size = Size.Empty;
			}
			if (!String.IsNullOrEmpty(this.Explanation)) {
				label.AutoSize = true;
				// One pixel narrower because the explanation is drawn one pixel further right.
				label.MaximumSize = new System.Drawing.Size(Math.Max(0, (this.Width - this._glyphRect.Right - this.Padding.Right - 1)), this.MaximumSize.Height);
				label.Font = this.Font;
				label.Text = this.Explanation;
				this._explanationRect.Size = label.PreferredSize;
			}
			else {
				this._explanationRect.Size = Size.Empty;
			}
			this._commandRect.Location = new System.Drawing.Point(this._glyphRect.Right, this._glyphRect.Top);
			this._explanationRect.Location = new System.Drawing.Point((this._glyphRect.Right + 1), this._commandRect.Bottom);
			// vertical center
			Int32 off = ((this.Height - this.Padding.Bottom) - Math.Max(this._glyphRect.Bottom, this._explanationRect.Bottom)) / 2;
			if (off > 0) {
				this._glyphRect.Offset(0, off);
				this._commandRect.Offset(0, off);
				this._explanationRect.Offset(0, off);
			}
			this.Invalidate();
			base.OnLayout(e);
		}
		
		/// <summary>
		/// Raises the Paint event.
		/// </summary>
		/// <param name="e">A System.Windows.Forms.PaintEventArgs that contains the event data.</param>
		protected override void OnPaint(PaintEventArgs e) {
			this.PaintBackground(e.Graphics);
			this.PaintGlyph(e.Graphics, this._glyphRect);
			this.PaintCommand(e.Graphics, this._commandRect);
			this.PaintExplanation(e.Graphics, this._explanationRect);
		}
		
		/// <summary>
		/// Handles painting the background of this CommandLink.
		/// </summary>
		/// <param name="g">The Graphics used for painting.</param>
		protected virtual void PaintBackground(Graphics g) {
			VisualStyleElement vse = null;
			ButtonState bs = ButtonState.Normal;
			if (!this.Enabled) {
				vse = VisualStyleElement.Button.PushButton.Disabled;
				bs = ButtonState.Inactive;
			}
			else if (_pressed) {
				vse = VisualStyleElement.Button.PushButton.Pressed;
				bs = ButtonState.Pushed;
			}
			else if (_hot) {
				vse = VisualStyleElement.ToolBar.Button.Hot;
				bs = ButtonState.Normal;
			}
			else if (this.IsDefault) {
				vse = VisualStyleElement.Button.PushButton.Default;
				bs = ButtonState.Normal;
			}
			else {
				vse = VisualStyleElement.Button.PushButton.Normal;
				bs = ButtonState.Normal;
			}
			// Themed drawing is used only when visual styles are on and the element exists;
			// otherwise the classic button is drawn.
			if ((VisualStyleInformation.IsSupportedByOS && (VisualStyleInformation.IsEnabledByUser && VisualStyleRenderer.IsElementDefined(vse)))) {
				VisualStyleRenderer renderer = new System.Windows.Forms.VisualStyles.VisualStyleRenderer(vse);
				renderer.DrawParentBackground(g, this.ClientRectangle, this);
				// At rest the themed face is not drawn, so the control looks flat against its
				// background until hovered or pressed.
				if ((this._hot || this._pressed)) {
					renderer.DrawBackground(g, this.ClientRectangle);
				}
				else {
					g.Clear(this.BackColor);
				}
				if (this.IsDefault) {
					ControlPaint.DrawFocusRectangle(g, this.ClientRectangle);
				}
				return;
			}
			ControlPaint.DrawButton(g, this.ClientRectangle, bs);
		}
		
		/// <summary>
		/// Handles painting of this Command Link's glyph.
		/// </summary>
		/// <param name="g">The Graphics used for painting.</param>
		/// <param name="rect">A Rectangle that specifies the coordinates of the function.</param>
		protected virtual void PaintGlyph(Graphics g, Rectangle rect) {
			// Nothing is drawn when the glyph is hidden or OnLayout gave it an empty rectangle.
			if (((rect.Width > 0) && ((rect.Height > 0) && !this.NoGlyph))) {
				Image glyph = null;
				if (this.Enabled) {
					if (this._pressed) {
						glyph = Properties.Resources.CommandLinkGlyph_Pressed;
					}
					else if (this._hot) {
						glyph = Properties.Resources.CommandLinkGlyph_Hot;
					}
					else {
						glyph = Properties.Resources.CommandLinkGlyph_Normal;
					}
				}
				else {
					glyph = Properties.Resources.CommandLinkGlyph_Disabled;
				}
				if (glyph != null) {
					// Drawn unscaled, so glyph images must match the Normal size measured in
					// OnLayout.
					g.DrawImageUnscaled(glyph, rect.Location);
				}
			}
		}
		
		/// <summary>
		/// Handles painting of this Command Link's command text.
		/// </summary>
		/// <param name="g">The Graphics used for painting.</param>
		/// <param name="rect">A Rectangle that specifies the coordinates of the function.</param>
		protected virtual void PaintCommand(Graphics g, Rectangle rect) {
			if (!String.IsNullOrEmpty(this.Command)) {
				if (this.Enabled) {
					TextRenderer.DrawText(g, this.Command, this.CommandFont, rect, this.ForeColor, this.FormatFlags);
				}
				else {
					// A disabled caption is drawn italic in a light color; the temporary font is
					// disposed after drawing.
					using (Font font = new System.Drawing.Font(this.CommandFont, System.Drawing.FontStyle.Italic)) {
						TextRenderer.DrawText(g, this.Command, font, rect, ControlPaint.LightLight(this.ForeColor), this.FormatFlags);
					}
				}
			}
		}
		
		/// <summary>
		/// Handles painting of this Command Link's explanation text.
		/// </summary>
		/// <param name="g">The Graphics used for painting.</param>
		/// <param name="rect">A Rectangle that specifies the coordinates of the function.</param>
		protected virtual void PaintExplanation(Graphics g, Rectangle rect) {
			if (!String.IsNullOrEmpty(this.Explanation)) {
				if (this.Enabled) {
					TextRenderer.DrawText(g, this.Explanation, this.Font, rect, this.ForeColor, this.FormatFlags);
				}
				else {
					using (Font font = new System.Drawing.Font(this.Font, System.Drawing.FontStyle.Italic)) {
						TextRenderer.DrawText(g, this.Explanation, font, rect, ControlPaint.LightLight(this.ForeColor), this.FormatFlags);
					}
				}
			}
		}
		
		/// <summary>
		/// Retrieves the size of a rectangular area into which a control can be snapped.
		/// </summary>
		/// <param name="proposedSize">The custom-sized area for a control.</param>
		public override Size GetPreferredSize(Size proposedSize) {
			// Builds throwaway controls to measure the glyph and labels, mirroring OnLayout. If
			// proposedSize and MaximumSize are both empty, text is measured without wrapping.
			PictureBox picture = new System.Windows.Forms.PictureBox();
			picture.Padding = new System.Windows.Forms.Padding(this.Padding.Left, this.Padding.Top, 5, 0);
			if (this.NoGlyph) {
				picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal;
				picture.Size = new System.Drawing.Size(this.Padding.Left, 0);
			}
			else {
				picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
				picture.Image = Properties.Resources.CommandLinkGlyph_Normal;
				picture.Size = picture.PreferredSize;
			}
			Size innerPropose = Size.Empty;
			if (proposedSize != Size.Empty) {
				innerPropose = new System.Drawing.Size(Math.Max(0, (proposedSize.Width - picture.Width - this.Padding.Right)), Math.Max(0, (proposedSize.Height - this.Padding.Vertical)));
			}
			else if (this.MaximumSize != Size.Empty) {
				innerPropose = new System.Drawing.Size(Math.Max(0, (this.MaximumSize.Width - picture.Width - this.Padding.Right)), Math.Max(0, (this.MaximumSize.Height - this.Padding.Vertical)));
			}
			Label commandLabel = new Label();
			if (!String.IsNullOrEmpty(this.Text)) {
				commandLabel.AutoSize = true;
				commandLabel.MaximumSize = innerPropose;
				commandLabel.Font = this.CommandFont;
				commandLabel.Text = this.Text;
				commandLabel.Size = commandLabel.PreferredSize;
			}
			else {
				commandLabel.AutoSize = false;
				// With no text, padding sized placeholders keep a minimum size.
				commandLabel.Size = new System.Drawing.Size(this.Padding.Right, this.Padding.Top);
			}
			Label explanationLabel = new Label();
			if (!String.IsNullOrEmpty(this.Explanation)) {
				explanationLabel.AutoSize = true;
				// Width - 1 matches the one pixel offset of the explanation in OnLayout. With an
				// empty proposal this becomes -1 wide.
				explanationLabel.MaximumSize = new System.Drawing.Size((innerPropose.Width - 1), innerPropose.Height);
				explanationLabel.Font = this.Font;
				explanationLabel.Text = this.Explanation;
				explanationLabel.Size = explanationLabel.PreferredSize;
			}
			else {
				explanationLabel.AutoSize = false;
				explanationLabel.Size = new System.Drawing.Size(this.Padding.Right, this.Padding.Bottom);
			}
			picture.Location = new System.Drawing.Point(0, 0);
			commandLabel.Location = new System.Drawing.Point(picture.Right, this.Padding.Top);
			explanationLabel.Location = new System.Drawing.Point(picture.Right, commandLabel.Bottom);
			// Height is the taller of glyph and text plus bottom padding; bottom padding is
			// counted twice on the glyph side.
			Size t = new Size((Math.Max(commandLabel.Right, explanationLabel.Right) + this.Padding.Right), (Math.Max((picture.Bottom + this.Padding.Bottom), explanationLabel.Bottom) + this.Padding.Bottom));
			return t;
		}
		
		/// <summary>
		/// Performs the work of setting the specified bounds of this control.
		/// </summary>
		/// <param name="x">The new Left property value of the control.</param>
		/// <param name="y">The new Top property value of the control.</param>
		/// <param name="width">The new Width property value of the control.</param>
		/// <param name="height">The new Height property value of the control.</param>
		/// <param name="specified">A bitwise combination of the System.Windows.Forms.BoundsSpecified values.</param>
		protected override void SetBoundsCore(Int32 x, Int32 y, Int32 width, Int32 height, BoundsSpecified specified) {
			// A pure move keeps the current size and skips the autosize computation.
			if (((specified & BoundsSpecified.X) == BoundsSpecified.X) || ((specified & BoundsSpecified.Y) == BoundsSpecified.Y)) {
				if ((specified & BoundsSpecified.Size) == 0) {
					base.SetBoundsCore(x, y, width, height, specified);
					return;
				}
			}
			Size computedBounds = new System.Drawing.Size(width, height);
			if (this.AutoSize) {
				Size propose = Size.Empty;
				// Undocked, a specified width is the wrap limit and height grows to fit; a
				// specified height is used only when width was not.
				if (this.Dock == DockStyle.None) {
					if ((specified & System.Windows.Forms.BoundsSpecified.Width) == BoundsSpecified.Width) {
						propose.Width = width;
					}
					else if ((specified & System.Windows.Forms.BoundsSpecified.Height) == BoundsSpecified.Height) {
						propose.Height = height;
					}
				}
				else {
					// Docked edges fix the width (Top, Bottom, Fill) or height (Left, Right, Fill)
					// that the text must fit.
					if (((this.Dock == DockStyle.Top) || ((this.Dock == DockStyle.Bottom) || (this.Dock == DockStyle.Fill)))) {
						if ((width > 0)) {
							propose.Width = width;
						}
					}
					if (((this.Dock == DockStyle.Left) || ((this.Dock == DockStyle.Right) || (this.Dock == DockStyle.Fill)))) {
						if ((height > 0)) {
							propose.Height = height;
						}
					}
				}
				// With no constraint from bounds or docking, MaximumSize sets the wrap limit.
				if ((propose == Size.Empty)) {
					propose = this.MaximumSize;
				}
				computedBounds = this.GetPreferredSize(propose);
				// The result is never smaller than the proposal, so a given width or height is
				// kept even if the text needs less.
				if ((computedBounds.Width < propose.Width)) {
					computedBounds.Width = propose.Width;
				}
				if ((computedBounds.Height < propose.Height)) {
					computedBounds.Height = propose.Height;
				}
				if ((computedBounds.Width > propose.Width)) {
					this.ToString();
				}
			}
			base.SetBoundsCore(x, y, computedBounds.Width, computedBounds.Height, specified);
			// Relayout so the rectangles match the final size.
			this.PerformLayout();
		}
		
		/// <summary>
		/// Only present to fulfill the IButtonControl contract.
		/// </summary>
		/// <param name="value">True to specify that this control is the default button, otherwise False.</param>
		public void NotifyDefault(Boolean value) {
			if ((this.IsDefault != value)) {
				// IsDefault comes from ButtonBase; the background draws the default look and a
				// focus rectangle from it.
				this.IsDefault = value;
				this.Invalidate();
			}
		}
		
		/// <summary>
		/// Only present to fulfill the IButtonControl contract.
		/// </summary>
		public void PerformClick() {
			// Calls OnClick directly, but only while the button is enabled, as a real mouse click would.
			if (this.Enabled) {
				this.OnClick(EventArgs.Empty);
			}
		}
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			this.SuspendLayout();
			this.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.ResumeLayout(false);
		}
	}
}
