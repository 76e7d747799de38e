using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Resources;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Zenvito.Client.UI.Windows {
	/// <summary>
	/// A control that mimics a menu where each menu item is a label limited to text only.
	/// </summary>
	public class LabelMenu : Panel {
		private System.ComponentModel.Container components;

		#region Instance Variables

			/// <summary>
			/// Stores the value of the Arrangable property.
			/// </summary>
			private bool _arrangable;
			/// <summary>
			/// Stores the Icon for this control.
			/// </summary>
			private Icon _icon;
			/// <summary>
			/// Stores the name of the menu.
			/// </summary>
			private string _menuName;
			/// <summary>
			/// Stores the value of the LinkBehavior property.
			/// </summary>
			private LinkBehavior _linkBehavior;
			/// <summary>
			/// A CollectionObject storing the labels that are in this instance of this control.
			/// </summary>
			private LabelCollection _menuItems;
			/// <summary>
			/// Stores the spacer used to fill blank spaces between labels.
			/// </summary>
			private Image _spacer;
			/// <summary>
			/// Stores the rectangle used to draw the <see cref="Icon"/>.
			/// </summary>
			private Rectangle _iconRect;
			/// <summary>
			/// Stores the rectange used to draw the <see cref="MenuName"/>.
			/// </summary>
			private Rectangle _menuNameRect;
			/// <summary>
			/// Stores the brush used to draw the <see cref="MenuName"/>.
			/// </summary>
			private Brush _menuNameBrush;
			/// <summary>
			/// Stores the underline font when you hover over a label.
			/// </summary>
			private Font _underlineFont;
			/// <summary>
			/// Stores which label is currently being hovered over.
			/// </summary>
			private Label _hoverMenuItem;
			/// <summary>
			/// Stores which label is depressed down.
			/// </summary>
			private Label _pressedMenuItem;
			/// <summary>
			/// Stores which label a dragged label was last dropped on.
			/// </summary>
			private Label _droppedMenuItem;
			/// <summary>
			/// Stores which label a dragged label was last deleted.
			/// </summary>
			private Label _deletedMenuItem;
			/// <summary>
			/// Stores the rectangle that the cursor will be dragging in.
			/// </summary>
			private Rectangle _dragRect;
			/// <summary>
			/// Stores the default menu name color.
			/// </summary>
			private readonly Color _defaultMenuNameColor = Color.FromArgb(0, 110, 18);
			/// <summary>
			/// Stores the default menu item color.
			/// </summary>
			private readonly Color _defaultMenuItemColor = Color.FromArgb(0, 2, 98);
			/// <summary>
			/// Stores the default hover menu item color.
			/// </summary>
			private readonly Color _defaultMenuHoverItemColor = Color.FromArgb(0, 5, 225);
			/// <summary>
			/// Stores the default disabled menu item color.
			/// </summary>
			private readonly Color _defaultMenuDisabledItemColor = SystemColors.GrayText;
			/// <summary>
			/// Stores the current <see cref="MenuName"/> color.
			/// </summary>
			private Color _menuNameColor = Color.FromArgb(0, 110, 18);
			/// <summary>
			/// Stores the current <see cref="MenuItems"/> color.
			/// </summary>
			private Color _menuItemColor = Color.FromArgb(0, 2, 98);
			/// <summary>
			/// Stores the current hover <see cref="MenuItems"/> color.
			/// </summary>
			private Color _menuHoverItemColor = Color.FromArgb(0, 5, 225);
			/// <summary>
			/// Stores the current disabled <see cref="MenuItems"/> color.
			/// </summary>
			private Color _menuDisabledItemColor = SystemColors.GrayText;

		#endregion Instance Variables

		/// <summary>
		/// Default constructor for this control.
		/// </summary>
		public LabelMenu()
			: base() {

			this.InitializeComponent();

			// Set 'sane' defaults

			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.CacheText, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.Opaque, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.Selectable, true);
			this.SetStyle(ControlStyles.UserPaint, true);

			_menuItems = new LabelCollection();
			MenuItems.IndexChanged += new IndexChangedEventHandler(MenuItem_IndexChanged);

		} // LabelMenu()

		#region Properties

		/// <summary>
		/// Gets or sets a value indicating if the items in the menu are arrangable by the user.
		/// </summary>
		[Category("Behavior")]
		[Description("Gets or sets a value indicating if the items in the menu are arrangable by the user.")]
		[DefaultValue(false)] 
		[Browsable(true)]
		public bool Arrangable
		{
			get { return _arrangable; }
			set
			{
				// Handlers are rebuilt on every label because drag handlers and AllowDrop are
				// attached only when Arrangable is true at the time of hooking.
				if( Arrangable != value ) {
					_arrangable = value;

					foreach( Label item in MenuItems ) {
						// Removing first keeps a label from getting each handler twice.
						// Unsubscribing a handler that was never added does nothing.
						RemoveEventHandlers(item);
						AddEventHandlers(item);
					} // foreach (item)
				} // if
			} // set
		} // Arrangable

		/// <summary>
		/// Gets or sets the icon to be displayed on the menu.
		/// </summary>
		[DefaultValue(null)]
		[Description("Gets or sets the icon to be displayed on the menu.")]
		[Browsable(true)]
		[Category("Appearance")]
		public Icon Icon
		{
			get { return _icon; }
			set
			{
				if( !ReferenceEquals(Icon, value) ) {
					_icon = value;
					Invalidate();
				} // if
			} // set
		} // Icon

		/// <summary>
		/// Gets or set the name of the menu.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("Gets or set the name of the menu.")]
		[DefaultValue(null)]
		public string MenuName
		{
			get { return _menuName; }
			set
			{
				if( string.Compare(MenuName, value) != 0 ) {
					_menuName = value;
					Invalidate();
				} // if
			} // set
		} // MenuName

		/// <summary>
		/// Gets or sets the color of the text representing the name of the menu.
		/// </summary>
		[Category("Appearance")]
		[Browsable(true)]
		[Description("Gets or sets the color of the text representing the name of the menu.")]
		public Color MenuNameColor
		{
			get { return _menuNameColor; }
			set
			{
				if( !Equals(MenuNameColor, value) ) {
					_menuNameColor = value;
					// The cached brush still holds the old colour. Disposing and clearing it makes
					// MenuNameBrush create a new one.
					if( _menuNameBrush != null ) {
						_menuNameBrush.Dispose();
						_menuNameBrush = null;
					} // if
				} // if
			} // set
		} // MenuNameColor

		/// <summary>
		/// Gets or sets the color of each menu item.
		/// </summary>
		[Category("Appearance")]
		[Description("Gets or sets the color of each menu item.")]
		[Browsable(true)]
		public Color MenuItemColor
		{
			get { return _menuItemColor; }
			set
			{
				if( !Equals(MenuItemColor, value) ) {
					_menuItemColor = value;
					SetAppearance();
				} // if
			} // set
		} // MenuItemColor

		/// <summary>
		/// Gets or sets the color of each menu item when the mouse hovers over it.
		/// </summary>
		[Browsable(true)]
		[Category("Appearance")]
		[Description("Gets or sets the color of each menu item when the mouse hovers over it.")]
		public Color MenuHoverItemColor
		{
			get { return _menuHoverItemColor; }
			set
			{
				if( !Equals(MenuHoverItemColor, value) ) {
					_menuHoverItemColor = value;
					SetAppearance();
				} // if
			} // set
		} // MenuHoverItemColor

		/// <summary>
		/// Gets or sets the color of each menu item that is disabled.
		/// </summary>
		[Category("Appearance")]
		[Browsable(true)]
		[Description("Gets or sets the color of each menu item that is disabled.")]
		public Color MenuDisabledItemColor
		{
			get { return _menuDisabledItemColor; }
			set
			{
				if( !Equals(MenuDisabledItemColor, value) ) {
					_menuDisabledItemColor = value;
					SetAppearance();
				} // if
			} // set
		} // MenuDisabledItemColor

		/// <summary>
		/// Gets or sets the behavior of the menu items.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(LinkBehavior.HoverUnderline)]
		[Category("Appearance")]
		[Description("Gets or sets the behavior of the menu items.")]
		public LinkBehavior LinkBehavior
		{
			get { return _linkBehavior; }
			set
			{
				if( LinkBehavior != value ) {
					_linkBehavior = value;
					SetAppearance();
					if( _hoverMenuItem != null ) {
						_hoverMenuItem.Invalidate();
					} // if
				} // if
			} // set
		} // LinkBehavior

		/// <summary>
		/// Gets the menu items for the menu.
		/// </summary>
		[Category("Appearance")]
		[Browsable(true)]
		[Description("Gets the menu items for the menu.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public LabelCollection MenuItems
		{
			get { return _menuItems; }
		} // MenuItems

		/// <summary>
		/// Resets <see cref="MenuNameColor"/> back to the default.
		/// </summary>
		public void ResetMenuNameColor() {
			MenuNameColor = _defaultMenuNameColor;
		} // ResetMenuNameColor()

		/// <summary>
		/// Returns whether <see cref="MenuNameColor"/> should be serialized.
		/// </summary>
		/// <returns>True if the property should be serialized.</returns>
		public bool ShouldSerializeMenuNameColor() {
			// The designer finds ShouldSerialize and Reset methods by name, so these keep default
			// colours out of generated code.
			return !Equals(MenuNameColor, _defaultMenuNameColor);
		} // ShouldSerializeMenuNameColor()

		/// <summary>
		/// Resets <see cref="MenuItemColor"/> back to the default.
		/// </summary>
		public void ResetMenuItemColor() {
			MenuItemColor = _defaultMenuItemColor;
		} // ResetMenuItemColor

		/// <summary>
		/// Returns whether <see cref="MenuItemColor"/> should be serialized.
		/// </summary>
		/// <returns>True if the property should be serialized.</returns>
		public bool ShouldSerializeMenuItemColor() {
			return !Equals(MenuItemColor, _defaultMenuItemColor);
		} // ShouldSerializeMenuItemColor

		/// <summary>
		/// Resets <see cref="MenuHoverItemColor"/> back to the default.
		/// </summary>
		public void ResetMenuHoverItemColor() {
			MenuHoverItemColor = _defaultMenuHoverItemColor;
		} // ResetMenuHoverItemColor

		/// <summary>
		/// Returns whether <see cref="MenuHoverItemColor"/> should be serialized.
		/// </summary>
		/// <returns>True if the property should be serialized.</returns>
		public bool ShouldSerializeMenuHoverItemColor() {
			return !Equals(MenuHoverItemColor, _defaultMenuHoverItemColor);
		} // ShouldSerializeMenuHoverItemColor

		/// <summary>
		/// Resets <see cref="MenuDisabledItemColor"/> back to the default.
		/// </summary>
		public void ResetMenuDisabledItemColor() {
			MenuDisabledItemColor = _defaultMenuDisabledItemColor;
		} // ResetMenuDisabledItemColor

		/// <summary>
		/// Returns whether <see cref="MenuDisabledItemColor"/> should be serialized.
		/// </summary>
		/// <returns>True if the property should be serialized.</returns>
		public bool ShouldSerializeMenuDisabledItemColor() {
			return !Equals(MenuDisabledItemColor, _defaultMenuDisabledItemColor);
		} // ShouldSerializeMenuDisabledItemColor

		/// <summary>
		/// Gets the spacer to be used.
		/// </summary>
		protected virtual Image Spacer
		{
			get
			{
				if( _spacer == null ) {
					try {
						_spacer = Zenvito.Client.UI.Windows.Properties.Resources.Spacer;
					} // try
					catch( Exception ex ) {
						Trace.WriteLine(string.Format("{0}", ex));
						// The fallback bitmap is not stored, so the resource load is tried again
						// on the next access.
						return new Bitmap(2, 15);
					} // catch
				} // if

				return _spacer;
			} // get
		} // Spacer

		/// <summary>
		/// Gets the brush used to draw the <see cref="MenuName"/>.
		/// </summary>
		private Brush MenuNameBrush
		{
			get
			{
				// Built lazily. The MenuNameColor setter disposes it so it is rebuilt in the new
				// colour.
				if( _menuNameBrush == null ) {
					_menuNameBrush = new SolidBrush(MenuNameColor);
				} // if

				return _menuNameBrush;
			} // get
		} // MenuNameBrush

		/// <summary>
		/// Gets the underline font used for the <see cref="LinkBehavior"/> of the menu items.
		/// </summary>
		private Font UnderlineFont
		{
			get
			{
				if( _underlineFont == null ) {
					_underlineFont = new Font(Font.FontFamily, Font.SizeInPoints, FontStyle.Underline);
				} // if

				return _underlineFont;
			} // get
		} // UnderlineFont

		#endregion Properties

		/// <summary>
		/// Cleans up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) {
			// The cached GDI objects are released on both disposing and finalizing paths.
			if( disposing && components != null ) {
				components.Dispose();
			} // if

			if( _spacer != null ) {
				_spacer.Dispose();
				_spacer = null;
			} // if

			if( _underlineFont != null ) {
				_underlineFont.Dispose();
				_underlineFont = null;
			} // if

			if( _menuNameBrush != null ) {
				_menuNameBrush.Dispose();
				_menuNameBrush = null;
			} // if

			base.Dispose(disposing);
		} // Dispose()

		/// <summary>
		/// Called when the the control is redrawn.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e) {
			// The control is styled Opaque, so no background is erased for it. Clearing here
			// prevents stale pixels.
			e.Graphics.Clear(BackColor);

			if( Icon != null ) {
				e.Graphics.DrawIcon(Icon, _iconRect);
			} // if

			e.Graphics.PixelOffsetMode = PixelOffsetMode.HighQuality;
			e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
			e.Graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit;
			e.Graphics.TextContrast = 12;

			if( MenuName != null ) {

				// An empty rectangle means layout has not run yet, so it is computed on demand
				// before drawing the name.
				if( _menuNameRect == Rectangle.Empty ) {
					CalculateLayoutRectangles();
				} // if

				e.Graphics.TranslateTransform(_menuNameRect.Left, _menuNameRect.Top);

				var drawLocation = Point.Empty;

				var strSize = e.Graphics.MeasureString(MenuName, Font);

				// The name is scaled to fill the rectangle height. Example: a 32-pixel rectangle
				// and 16-pixel measured text give a scale of 2.
				float scale = _menuNameRect.Height / strSize.Height;

				e.Graphics.ScaleTransform(scale, scale);

				e.Graphics.DrawString(MenuName, Font, MenuNameBrush, drawLocation);
				// The transform is reset before the spacers are drawn, so they are not shifted or
				// scaled.
				e.Graphics.ResetTransform();
			} // if

			if( Spacer != null ) {
				foreach( Label lbl in MenuItems ) {
					// A label at the left edge of the name rectangle starts the first row and has
					// no spacer before it.
					if( lbl.Left > _menuNameRect.Left ) {
						var spacerLoc = new System.Drawing.Point(lbl.Left - Spacer.Width, lbl.Top);
						e.Graphics.DrawImageUnscaled(Spacer, spacerLoc);
					} // if
				} // foreach( Label )
			} // if

			base.OnPaint(e);
		} // OnPaint()

		/// <summary>
		/// Called to lay out this control.
		/// </summary>
		protected override void OnLayout(LayoutEventArgs e) {
			// The rectangles are recomputed first because the item layout starts below the menu
			// name rectangle.
			CalculateLayoutRectangles();

			SuspendLayout();

			// All children are cleared and re-added in collection order, so the child list always
			// matches MenuItems, including after removals and reorders.
			Controls.Clear();

			var drawLocation = new System.Drawing.Point(_menuNameRect.Left, _menuNameRect.Bottom);
			var spacerWidth = 2;
			int labelWidth;

			if( Spacer != null ) {
				spacerWidth = Spacer.Width;
			} // if

			foreach( Label lbl in MenuItems ) {
				// Each slot is the label width plus one spacer, which is the gap the spacer image
				// fills in OnPaint.
				labelWidth = lbl.Width + spacerWidth;
				// Wraps when the slot would pass the right edge. Example: right edge 100, spacer
				// 2, labels 50 wide. Slots start at 0 and 52; the next would end at 156, so it
				// wraps. A label wider than the control still sits alone on its own row.
				if( (drawLocation.X + labelWidth) > ClientRectangle.Right ) {
					// Wrapped rows start one spacer in, so the spacer drawn left of the first
					// label stays inside the control. The row height is taken from the label that
					// wraps.
					drawLocation = new System.Drawing.Point(_menuNameRect.Left + spacerWidth, drawLocation.Y + lbl.Height);
				} // if

				lbl.Location = drawLocation;
				drawLocation.Offset(labelWidth, 0);
				Controls.Add(lbl);
			} // foreach (lbl)

			Label lastLabel;
			if( MenuItems.Count > 0 ) {
				lastLabel = MenuItems[MenuItems.Count - 1];
				// The height grows to fit the last row. With no items it shrinks to the name
				// rectangle, which is 0 when there is no name.
				Height = lastLabel.Bottom - _menuNameRect.Top;
			} // if
			else {
				Height = _menuNameRect.Height;
			} // else

			ResumeLayout();
			Invalidate();

			base.OnLayout(e);
		} // OnLayout()

		/// <summary>
		/// Called when the size of the control changes.
		/// </summary>
		protected override void OnSizeChanged(EventArgs e) {
			PerformLayout();
			base.OnSizeChanged(e);
		} // OnSizeChanged()

		/// <summary>
		/// Called when the value of the font is changed.
		/// </summary>
		protected override void OnFontChanged(EventArgs e) {

			Font oldUnderlineFont = _underlineFont;
			// Rebuilt now so the underlined font matches the new family and size before labels are
			// styled again.
			_underlineFont = new Font(Font.FontFamily, Font.Size, FontStyle.Underline);
			if( oldUnderlineFont != null && oldUnderlineFont.Equals(_underlineFont) ) {
				// Labels keep an equal font they already hold, so the old one stays in use.
				_underlineFont.Dispose();
				_underlineFont = oldUnderlineFont;
				oldUnderlineFont = null;
			} // if
			SetAppearance();

			if( oldUnderlineFont != null ) {
				oldUnderlineFont.Dispose();
			} // if

			base.OnFontChanged(e);
		} // OnFontChanged()

		/// <summary>
		/// Called when the mouse is moved over the control.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e) {
			Label oldHoverItem = _hoverMenuItem;
			_hoverMenuItem = GetMenuItemAtPoint(e.X, e.Y);

			if( !ReferenceEquals(oldHoverItem, _hoverMenuItem) ) {
				Invalidate();
			} // if

			base.OnMouseMove(e);
		} // OnMouseMove()

		/// <summary>
		/// Called when the mouse button is pressed down on the control.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e) {

			// A press on empty menu space hits no label, so this usually stores null.
			if( (e.Button & MouseButtons.Left) == MouseButtons.Left ) {
				_pressedMenuItem = GetMenuItemAtPoint(e.X, e.Y);
			} // if

			base.OnMouseDown(e);
		} // OnMouseDown()

		/// <summary>
		/// Called when the mouse button is pressed up on the control.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e) {

			if( (e.Button & MouseButtons.Left) == MouseButtons.Left ) {
				_pressedMenuItem = null;
				_dragRect = Rectangle.Empty;
			} // if

			base.OnMouseUp(e);
		} // OnMouseUp()

		/// <summary>
		/// Called when the mouse cursor enters the control.
		/// </summary>
		protected override void OnMouseEnter(EventArgs e) {
			// Entering or leaving the control drops any pending press, so a drag cannot start from
			// a stale press.
			_pressedMenuItem = null;
			_dragRect = Rectangle.Empty;

			base.OnMouseEnter(e);
		} // OnMouseEnter()

		/// <summary>
		/// Called when the mouse cursor leaves the control.
		/// </summary>
		protected override void OnMouseLeave(EventArgs e) {
			_pressedMenuItem = null;
			_dragRect = Rectangle.Empty;

			base.OnMouseLeave(e);
		} // OnMouseLeave()

		/// <summary>
		/// Called when a dragged label is dropped to determine whether 
		/// the label is 40 pixels beyond the controls bounding box for
		/// deletion.
		/// </summary>
		protected override void OnQueryContinueDrag(QueryContinueDragEventArgs e) {

			Rectangle deleteRect = ClientRectangle;
			// Inflate grows each side by 40 pixels. Offset then shifts the box up and left by 20.
			// The result reaches 60 pixels past the left and top edges but only 20 past the right
			// and bottom. Example: a 200x100 client area gives (-60,-60,280,180).
			deleteRect.Inflate(40, 40);
			deleteRect.Offset(-20, -20);

			// Releasing or moving the cursor outside that box cancels the drag. DoDragDrop then
			// returns without a Move effect, so MenuItem_MouseMove takes the delete branch using
			// _deletedMenuItem.
			if( !deleteRect.Contains(PointToClient(MousePosition)) ) {
				_deletedMenuItem = _pressedMenuItem;
				// _droppedMenuItem is cleared as well, so a drop target seen earlier in the same
				// drag cannot turn the deletion into a move.
				_pressedMenuItem = null;
				_droppedMenuItem = null;
				e.Action = DragAction.Cancel;
			} // if

			base.OnQueryContinueDrag(e);
		} // OnQueryContinueDrag()

		/// <summary>
		/// Called when the menu is changed by adding or removing labels.
		/// </summary>
		private void MenuItem_IndexChanged(object sender, IndexChangedEventArgs e) {
			// The -1 markers come from LabelCollection. NewIndex -1 is a removal, OldIndex -1 an
			// addition, and anything else a reorder that only needs layout.
			if( e.NewIndex == -1 ) {
				RemoveEventHandlers(e.Object as Label);
			} // if
			else if( e.OldIndex == -1 ) {
				AddEventHandlers(e.Object as Label);
				SetAppearance(e.Object as Label);
			} // else if

			PerformLayout();
		} // MenuItem_IndexChanged()

		/// <summary>
		/// Called when a mouse button is pressed on a label.
		/// </summary>
		private void MenuItem_MouseDown(object sender, MouseEventArgs e) {

			if( (e.Button & MouseButtons.Left) == MouseButtons.Left ) {
				_pressedMenuItem = sender as Label;
				if( Arrangable ) {
					Size dragSize = SystemInformation.DragSize;
					// The box is centred on the press point in label coordinates and sized by the
					// system drag threshold. Example: a 4x4 threshold and a press at (10,7) give
					// (8,5,4,4).
					_dragRect = new Rectangle((e.X - (dragSize.Width / 2)), (e.Y - (dragSize.Height / 2)), dragSize.Width, dragSize.Height);
				} // if
				else {
					// An empty box means no drag can start, so a non-arrangeable menu only tracks
					// the press.
					_dragRect = Rectangle.Empty;
				} // else
			} // if
			else {
				_pressedMenuItem = null;
				_dragRect = Rectangle.Empty;
			} // else
		} // MenuItem_MouseDown()

		/// <summary>
		/// Called when the mouse cursor if moved over a label.
		/// </summary>
		private void MenuItem_MouseMove(object sender, MouseEventArgs e) {
			// A drag starts only after a left press on an arrangeable label, once the cursor
			// leaves the small drag box around the press point.
			if( _dragRect != Rectangle.Empty && !_dragRect.Contains(e.X, e.Y) ) {
				// The box is cleared before DoDragDrop because that call runs its own message loop
				// until the drop. Mouse moves arriving meanwhile must not start a second drag.
				_dragRect = Rectangle.Empty;
				// While this call blocks, MenuItem_DragDrop on the target label sets
				// _droppedMenuItem, and OnQueryContinueDrag may set _deletedMenuItem. Both are
				// read only after the call returns.
				DragDropEffects dropEffect = DoDragDrop(_pressedMenuItem, DragDropEffects.Move);
				if( ((dropEffect & DragDropEffects.Move) == DragDropEffects.Move) && (_droppedMenuItem != null) ) {
					// The pressed label takes the target's current index. Because SetIndexOf
					// removes first, moving right places it after the target and moving left
					// places it before.
					int newIndex = MenuItems.IndexOf(_droppedMenuItem);
					MenuItems.SetIndexOf(_pressedMenuItem, newIndex);
					_droppedMenuItem = null;
					_pressedMenuItem = null;
					PerformLayout();
				} // if
				else {
					if( _deletedMenuItem != null ) {
						MenuItems.Remove(_deletedMenuItem);
						_deletedMenuItem = null;
						PerformLayout();
					} // if
				} // else
			} // if
		} // MenuItem_MouseMove()

		/// <summary>
		/// Called when the mouse is released over a label.
		/// </summary>
		private void MenuItem_MouseUp(object sender, MouseEventArgs e) {
			if( (e.Button & MouseButtons.Left) == MouseButtons.Left ) {
				_pressedMenuItem = null;
				_dragRect = Rectangle.Empty;
			} // if
		} // MenuItem_MouseUp()

		/// <summary>
		/// Called when the mouse cursor enters a label.
		/// </summary>
		private void MenuItem_MouseEnter(object sender, EventArgs e) {
			_hoverMenuItem = sender as Label;
			SetAppearance(sender as Label);
		} // MenuItem_MouseEnter()

		/// <summary>
		/// Called when the mouse cursor leaves a label.
		/// </summary>
		private void MenuItem_MouseLeave(object sender, EventArgs e) {
			_hoverMenuItem = null;
			SetAppearance(sender as Label);
		} // MenuItem_MouseLeave()

		/// <summary>
		/// Called when a label is dragged onto this label.
		/// </summary>
		private void MenuItem_DragEnter(object sender, DragEventArgs e) {
			// DragEnter reuses the DragOver rules so the effect is set as soon as the cursor
			// enters.
			MenuItem_DragOver(sender, e);
		} // MenuItem_DragEnter()

		/// <summary>
		/// Called when a label is dragged over this label.
		/// </summary>
		private void MenuItem_DragOver(object sender, DragEventArgs e) {
			// Only a Label in the drag data is accepted. A drop onto the dragged label itself is
			// refused, so no self-move happens.
			Label other = e.Data.GetData(typeof(Label)) as Label;
			if( other == null ) {
				e.Effect = DragDropEffects.None;
				return;
			} // if

			if( ReferenceEquals(sender, other) ) {
				e.Effect = DragDropEffects.None;
				return;
			} // if

			e.Effect = DragDropEffects.Move;
		} // MenuItem_DragOver()

		/// <summary>
		/// Called when an item is dropped over this label.
		/// </summary>
		private void MenuItem_DragDrop(object sender, DragEventArgs e) {
			// Only the target is recorded here. The move itself is done by the code that called
			// DoDragDrop, once that call returns.
			_droppedMenuItem = sender as Label;
		} // MenuItem_DragDrop()


		/// <summary>
		/// Gets the menu item at the specific point.
		/// </summary>
		/// <param name="x">The x coordinate to test against.</param>
		/// <param name="y">The y coordinate to test against.</param>
		/// <returns>Returns the label at that coordinate, if any exists.</returns>
		protected Label GetMenuItemAtPoint(int x, int y) {
			// GetChildAtPoint returns null where no child is hit, and only Label children count.
			Control result = GetChildAtPoint(new System.Drawing.Point(x, y));
			if( result is Label ) {
				return result as Label;
			} // if

			return null;
		} // GetMenuItemAtPoint()

		/// <summary>
		/// Sets the labels appearance to the current state.
		/// </summary>
		protected void SetAppearance() {
			foreach( Label lbl in MenuItems ) {
				SetAppearance(lbl);
			} // foreach (lbl)
		} // SetAppearance()

		/// <summary>
		/// Sets the labels appearance to the current state.
		/// </summary>
		/// <param name="lbl">The label whose appearance is set.</param>
		protected virtual void SetAppearance(Label lbl) {
			if( lbl == null ) {
				return;
			} // if

			// Disabled labels ignore hover and underline settings and always use the plain font.
			if( lbl.Enabled ) {
				if( ReferenceEquals(lbl, _hoverMenuItem) ) {
					lbl.ForeColor = MenuHoverItemColor;

					// While hovered, only NeverUnderline keeps the plain font. When not hovered,
					// only AlwaysUnderline underlines.
					if( LinkBehavior == LinkBehavior.NeverUnderline ) {
						lbl.Font = Font;
					} // if
					else {
						lbl.Font = UnderlineFont;
					} // else
				} // if
				else {
					lbl.ForeColor = MenuItemColor;

					if( LinkBehavior == LinkBehavior.AlwaysUnderline ) {
						lbl.Font = UnderlineFont;
					} // if
					else {
						lbl.Font = Font;
					} // else
				} // else
			} // if
			else {
				lbl.ForeColor = MenuDisabledItemColor;
				lbl.Font = Font;
			} // else

			lbl.TextAlign = ContentAlignment.MiddleCenter;
			lbl.BorderStyle = BorderStyle.None;
			// AutoSize makes the width follow the text and font, and layout reads that width, so
			// styling must happen before layout.
			lbl.AutoSize = true;
			lbl.Invalidate();
		} // SetAppearance()

		/// <summary>
		/// Adds all the appropriate event handlers to the label being added.
		/// </summary>
		/// <param name="lbl">The label to add the handlers to.</param>
		protected virtual void AddEventHandlers(Label lbl) {
			lbl.MouseDown += new MouseEventHandler(MenuItem_MouseDown);
			lbl.MouseMove += new MouseEventHandler(MenuItem_MouseMove);
			lbl.MouseUp += new MouseEventHandler(MenuItem_MouseUp);
			lbl.MouseEnter += new EventHandler(MenuItem_MouseEnter);
			lbl.MouseLeave += new EventHandler(MenuItem_MouseLeave);
			if( Arrangable ) {
				lbl.AllowDrop = true;
				lbl.DragEnter += new DragEventHandler(MenuItem_DragEnter);
				lbl.DragOver += new DragEventHandler(MenuItem_DragOver);
				lbl.DragDrop += new DragEventHandler(MenuItem_DragDrop);
			} // if
		} // AddEventHandlers()

		/// <summary>
		/// Removes all the appropriate event handlers to the label being removed.
		/// </summary>
		/// <param name="lbl">The label to remove the handlers from.</param>
		protected virtual void RemoveEventHandlers(Label lbl) {
			// A new delegate with the same target and method compares equal to the one added, so
			// these removals detach the originals.
			lbl.MouseDown -= new MouseEventHandler(MenuItem_MouseDown);
			lbl.MouseMove -= new MouseEventHandler(MenuItem_MouseMove);
			lbl.MouseUp -= new MouseEventHandler(MenuItem_MouseUp);
			lbl.MouseEnter -= new EventHandler(MenuItem_MouseEnter);
			lbl.MouseLeave -= new EventHandler(MenuItem_MouseLeave);
			lbl.DragEnter -= new DragEventHandler(MenuItem_DragEnter);
			lbl.DragOver -= new DragEventHandler(MenuItem_DragOver);
			lbl.DragDrop -= new DragEventHandler(MenuItem_DragDrop);
			// Drop is switched off here. AddEventHandlers turns it back on only for arrangeable
			// menus.
			lbl.AllowDrop = false;
		} // RemoveEventHandlers()

		/// <summary>
		/// Calculates and sets the layout rectangles for the draw positions
		/// of the various elements to be drawn on the control.
		/// </summary>
		private void CalculateLayoutRectangles() {
			if( Icon == null ) {
				_iconRect = Rectangle.Empty;
			} // if
			else {
				_iconRect = new Rectangle(ClientRectangle.Location, Icon.Size);
			} // else

			if( MenuName == null || MenuName == string.Empty ) {
				_menuNameRect = Rectangle.Empty;
			} // if
			else {
				// The name fills the space right of the icon, at the icon height, or 32 pixels
				// when there is no icon.
				_menuNameRect = new Rectangle(_iconRect.Right, _iconRect.Top, ClientRectangle.Width - _iconRect.Right, (_iconRect.Height > 0 ? _iconRect.Height : 32));
			} // else
		} // CalculateLayoutRectangles()

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			this.AllowDrop = true;
		} // InitializeComponent()

		/// <summary>
		/// A CollectionObject storing the labels that are in this instance of this control.
		/// </summary>
		[Serializable]
		public class LabelCollection : CollectionBase {

		#region Events

		/// <summary>
		/// Raised when the index of an entity in the collection is changed.
		/// </summary>
		public event IndexChangedEventHandler IndexChanged;

		#endregion Events

		#region Constructors

			/// <summary>
			/// Constructs a new collection object.
			/// </summary>
			public LabelCollection()
				: base() { }

			/// <summary>
			/// Constructs a new collection object which contains the 
			/// same elements as the existing collection object.
			/// </summary>
			public LabelCollection(LabelCollection lbl)
				: this() {
				// Items are added one by one through Add, so each one raises IndexChanged. A null
				// argument throws.
				AddRange(lbl);
			} // LabelCollection()

			/// <summary>
			/// Constructs a new collection object which contains the array
			/// of elements specified.
			/// </summary>
			public LabelCollection(Label[] lbl)
				: this() {
				// Items are added one by one through Add, so each one raises IndexChanged. A null
				// argument throws.
				AddRange(lbl);
			} // LabelCollection()

			#endregion Constructors

			#region Protected Methods

			/// <summary>
			/// Raises the indexChanged event.
			/// </summary>
			protected virtual void OnIndexChanged(IndexChangedEventArgs args) {
				// The handler is checked first because IndexChanged has no subscriber until the
				// owning menu attaches one.
				if( IndexChanged != null ) {
					this.IndexChanged(this, args);
				} // if
			} // OnIndexChanged()

			#endregion Protected Methods

			#region Properties

			/// <summary>
			/// Gets or sets the element at the specified index.
			/// </summary>
			public Label this[int index] {
				get { return ((Label)(List[index])); }
				// The indexer setter raises no IndexChanged, so a label put in this way gets no
				// handlers or styling from the menu.
				set { List[index] = value; }
			} // this

			#endregion Properties

			#region Methods

			/// <summary>
			/// Adds an instance of type Label to the end of this LabelCollection.
			/// </summary>
			/// <param name="lbl">The item to be added to the end of this LabelCollection.</param>
			/// <returns>The index position of the newly added item.</returns>
			public int Add(Label lbl) {
				int index = List.Add(lbl);
				// OldIndex -1 marks an addition. The menu then hooks the label's events and styles
				// it.
				OnIndexChanged(new IndexChangedEventArgs(-1, index, lbl));
				return index;
			} // Add()

			/// <summary>
			/// adds the elements of an array of type Label to the end of this LabelCollection.
			/// </summary>
			/// <param name="lbl">The array of Label to be added to the end of this LabelCollection.</param>
			public void AddRange(Label[] lbl) {
				for( int i = 0; i < lbl.Length; i++ ) {
					Add(lbl[i]);
				} // for (i)
			} // AddRange()

			/// <summary>
			/// Adds the contents of another LabelCollection to the end of this LabelCollection.
			/// </summary>
			/// <param name="lbl">The LabelCollection to be added to the end of this LabelCollection.</param>
			public void AddRange(LabelCollection lbl) {
				for( int i = 0; i < lbl.Count; i++ ) {
					Add(lbl[i]);
				} // for (i)
			} // AddRange()

			/// <summary>
			/// Gets a value indicating whether the LabelCollection contains the specified Label.
			/// </summary>
			/// <param name="lbl">The Label to locate in the this LabelCollection.</param>
			/// <returns>True if the Label is contained in the this LabelCollection; otherwise, false.</returns>
			public bool Contains(Label lbl) {
				return List.Contains(lbl);
			} // Contains()

			/// <summary>
			/// Copies the this LabelCollection or a portion of it to an array.
			/// </summary>
			/// <param name="array">The array to copy to.</param>
			/// <param name="index">The index value.</param>
			public void CopyTo(Label[] array, int index) {
				List.CopyTo(array, index);
			} // CopyTo()

			/// <summary>
			/// Returns the index of a specified Label object in this LabelCollection.
			/// </summary>
			/// <param name="lbl">The Label for which the index is returned.</param>
			/// <returns>The index of the specified Label. If the Label is not currently a member of this LabelCollection, the return value is -1.</returns>
			public int IndexOf(Label lbl) {
				return List.IndexOf(lbl);
			} // IndexOf()

			/// <summary>
			/// Sets the index of a specified Label in this LabelCollection.
			/// </summary>
			/// <param name="lbl">The Label for which the index is to be set.</param>
			/// <param name="index">The new index for the Label.</param>
			public void SetIndexOf(Label lbl, int index) {
				// The index is looked up before removal, so the event reports where the label was.
				// An absent label gives -1, which RemoveAt rejects.
				int old = IndexOf(lbl);
				List.RemoveAt(old);
				// The target index counts positions after the removal. Example: in [A,B,C], moving
				// A to 2 gives [B,C] and then [B,C,A]. Moving C to 0 gives [C,A,B].
				List.Insert(index, lbl);

				// Both indices are non-negative here, so the listener only re-lays out the menu
				// and leaves the label's handlers and appearance alone.
				OnIndexChanged(new IndexChangedEventArgs(old, index, lbl));
			} // SetIndexOf()

			/// <summary>
			/// Inserts an element into this LabelCollection at the specified index.
			/// </summary>
			/// <param name="index">The zero-based index at which the element should be inserted.</param>
			/// <param name="lbl">The Label to insert.</param>
			public void Insert(int index, Label lbl) {
				List.Insert(index, lbl);

				// Reported as an addition with OldIndex -1, as Add does. The listener does not
				// look at the index, only at the -1 markers.
				OnIndexChanged(new IndexChangedEventArgs(-1, index, lbl));
			} // Insert()

			/// <summary>
			/// Returns an enumerator that can iterate through the items in this LabelCollection.
			/// </summary>
			/// <returns>An enumerator for the items in this LabelCollection.</returns>
			public new IEnumerator GetEnumerator() {
				return new LabelEnumerator(this);
			} // GetEnumerator()

			/// <summary>
			/// Removes a specific Label from the this LabelCollection.
			/// </summary>
			/// <param name="lbl">The Label to remove from this LabelCollection.</param>
			public void Remove(Label lbl) {
				// The index is taken before removal because the event must report the label's old
				// position. A NewIndex of -1 tells the listener the label left the collection.
				int index = IndexOf(lbl);
				List.Remove(lbl);

				OnIndexChanged(new IndexChangedEventArgs(index, -1, lbl));
			} // Remove()

			#endregion Methods

			/// <summary>
			/// Wraps the list enumerator so foreach over MenuItems gets items cast to Label.
			/// Changing the collection while enumerating is governed by the wrapped enumerator.
			/// </summary>
			private class LabelEnumerator : IEnumerator {

			#region Instance Variables

			private IEnumerator baseEnumerator;
			private IEnumerable temp;

			#endregion Instance Variables

			#region Constructors

			/// <summary>
			/// The field is typed IEnumerable on purpose. Calling GetEnumerator through the
			/// interface reaches CollectionBase's own enumerator, not the "new" GetEnumerator of
			/// LabelCollection, which would build another LabelEnumerator and recurse without end.
			/// </summary>
			public LabelEnumerator(LabelCollection mappings) {
				temp = mappings;
				baseEnumerator = temp.GetEnumerator();
			} // LabelEnumerator()

			#endregion Constructors

			#region Read Only Properties

			public Label Current {
				get { return (Label)(baseEnumerator.Current); }
			} // Current

			object IEnumerator.Current {
				get { return (baseEnumerator.Current); }
			} // IEnumerator.Current

			#endregion Read Only Properties

			#region Methods

			public bool MoveNext() {
				return baseEnumerator.MoveNext();
			} // MoveNext()

			public void Reset() {
				baseEnumerator.Reset();
			} // Reset()
		#endregion Methods
		} // class LabelEnumerator
		} // class LabelCollection
	} // class LabelMenu
} // namespace Zenvito.Client.UI.Windows
