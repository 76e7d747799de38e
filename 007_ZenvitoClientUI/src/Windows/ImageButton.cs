namespace Zenvito.Client.UI.Windows
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// A button drawn only with images: NormalImage at rest, HotImage under the mouse, PressedImage
	/// while pressed and DisabledImage when disabled (each falls back to NormalImage).
	/// </summary>
	public class ImageButton : Button
	{
		private bool _hot;
		private bool _pressed;

		public ImageButton()
		{
			FlatStyle = FlatStyle.Flat;
			FlatAppearance.BorderSize = 0;
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);
		}

		public Image NormalImage { get; set; }
		public Image HotImage { get; set; }
		public Image PressedImage { get; set; }
		public Image DisabledImage { get; set; }

		private Image CurrentImage
		{
			get
			{
				Image image = !Enabled ? DisabledImage : _pressed ? PressedImage : _hot ? HotImage : null;
				return image ?? NormalImage;
			}
		}

		protected override void OnMouseEnter(EventArgs e)
		{
			_hot = true;
			Invalidate();
			base.OnMouseEnter(e);
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			_hot = false;
			_pressed = false;
			Invalidate();
			base.OnMouseLeave(e);
		}

		protected override void OnMouseDown(MouseEventArgs mevent)
		{
			_pressed = mevent.Button == MouseButtons.Left;
			Invalidate();
			base.OnMouseDown(mevent);
		}

		protected override void OnMouseUp(MouseEventArgs mevent)
		{
			_pressed = false;
			Invalidate();
			base.OnMouseUp(mevent);
		}

		protected override void OnPaint(PaintEventArgs pevent)
		{
			pevent.Graphics.Clear(Parent != null ? Parent.BackColor : BackColor);
			Image image = CurrentImage;
			if (image != null)
				pevent.Graphics.DrawImage(image, new Rectangle(Point.Empty, Size));
		}
	}
}
