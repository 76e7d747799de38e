namespace Zenvito.Client.UI.Windows
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// The expander button of a task dialog: a click toggles Expanded, and the chevron points up
	/// while expanded and down while collapsed. Its size is fixed, whatever size it is given.
	/// </summary>
	public class ChevronButton : Button
	{
		private static readonly Size FixedSize = new Size(19, 19);

		private bool _expanded;

		public event EventHandler ExpandedChanged;

		public ChevronButton()
		{
			Size = FixedSize;
			FlatStyle = FlatStyle.Flat;
			FlatAppearance.BorderSize = 0;
			BackColor = Color.Transparent;
		}

		public bool Expanded
		{
			get { return _expanded; }
			set
			{
				if (_expanded != value)
				{
					_expanded = value;
					Invalidate();
					var handler = ExpandedChanged;
					if (handler != null)
						handler(this, EventArgs.Empty);
				}
			}
		}

		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			base.SetBoundsCore(x, y, FixedSize.Width, FixedSize.Height, specified);
		}

		protected override void OnClick(EventArgs e)
		{
			Expanded = !Expanded;
			base.OnClick(e);
		}

		protected override void OnPaint(PaintEventArgs pevent)
		{
			base.OnPaint(pevent);
			int x = Width / 2, y = Height / 2, d = Expanded ? -1 : 1;
			using (var pen = new Pen(Enabled ? SystemColors.ControlText : SystemColors.GrayText, 2))
			{
				pevent.Graphics.DrawLines(pen, new[] { new Point(x - 4, y - 2 * d), new Point(x, y + 2 * d), new Point(x + 4, y - 2 * d) });
			}
		}
	}
}
