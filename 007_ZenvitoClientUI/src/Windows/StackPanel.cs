#region Using directives

using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

#endregion

namespace Zenvito.Client.UI.Windows
{
	/// <summary>
	/// Panel class that acts as a stack panel.
	/// </summary>
	/// <example>
	/// Set the _orientation_ property to _Horizontal_ to stack the panel controls horizontally.
	/// </example>
	[DefaultProperty("Orientation")]
	[DefaultEvent("OrientationChanged")]
	public class StackPanel : Panel
	{
		#region Events

		/// <summary>
		/// Event that occurs when a value of the <see cref="Orientation"/> property is changed.
		/// </summary>
		public event EventHandler OrientationChanged;

		#endregion

		#region Fields (1)

		private Orientation _orientation = Orientation.Vertical;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="StackPanel"/> class.
		/// </summary>
		public StackPanel()
		{
			InitializeComponent();
		}

		#endregion

		#region Public Properties (1)

		/// <summary>
		/// Gets or sets the orientation of the panel.
		/// </summary>
		/// <value>
		/// <see cref="Panel"/> set to <see cref="System.Windows.Forms.Orientation.Vertical"/> stacks the
		/// panel controls vertically. Set to <see cref="System.Windows.Forms.Orientation.Horizontal"/>
		/// stacks the panel controls horizontally.
		/// </value>
		[Category("Layout")]
		[Browsable(true)]
		[DefaultValue(Orientation.Vertical)]
		[Description("The orientation of the panel")]
		public Orientation Orientation
		{
			get { return _orientation; }
			set
			{
				// Assigning the current value is a no-op, with no layout pass and no event.
				if (Orientation != value)
				{
					_orientation = value;
					// Relayout before raising OrientationChanged so handlers see children already
					// placed in the new direction.
					PerformLayout();
					if (OrientationChanged != null)
						OrientationChanged( this, EventArgs.Empty );
				}
			}
		}

		#endregion

		#region Protected Methods (4)

		/// <summary>
		/// Raises the <see cref="Control.Layout"/> event.
		/// </summary>
		/// <param name="levent">A <see cref="LayoutEventArgs"/> that contains the event data.</param>
		protected override void OnLayout( LayoutEventArgs levent )
		{
			// Children are placed in Controls collection order. Only the trailing margin spaces
			// them, and leading margins are ignored.
			if (Orientation == Orientation.Vertical)
			{
				Point loc = new Point( DisplayRectangle.Left, DisplayRectangle.Top );
				foreach (Control c in Controls)
				{
					// Each child is stretched to the full client width; only its own height is
					// kept. With Top 0, heights 20 and 30 and bottom margins 3, the children land
					// at Y 0 and Y 23.
					c.Bounds = new Rectangle( loc, new Size( DisplayRectangle.Width, c.Height ) );
					loc.Y += c.Height + c.Margin.Bottom;
				}
			}
			else
			{
				Point loc = new Point( DisplayRectangle.Left, DisplayRectangle.Top );
				foreach (Control c in Controls)
				{
					// Each child is stretched to the full client height; only its own width is
					// kept.
					c.Bounds = new Rectangle( loc, new Size( c.Width, DisplayRectangle.Height ) );
					loc.X += c.Width + c.Margin.Right;
				}
			}
			base.OnLayout( levent );
		}

		/// <summary>
		/// Raises the <see cref="Control.SizeChanged"/> event.
		/// </summary>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected override void OnSizeChanged( EventArgs e )
		{
			// A resize changes DisplayRectangle, so children are re-stretched to the new width or
			// height.
			PerformLayout();

			base.OnSizeChanged( e );
		}

		/// <summary>
		/// Raises the <see cref="Control.ControlAdded"/> event to reset the layout of 
		/// the containing control.
		/// </summary>
		/// <param name="e">A <see cref="ControlEventArgs"/> that contains the event data.</param>
		protected override void OnControlAdded( ControlEventArgs e )
		{
			// Layout runs before the event, so ControlAdded handlers see the new child already
			// positioned.
			PerformLayout();
			base.OnControlAdded( e );
		}

		/// <summary>
		/// Raises the <see cref="Control.ControlRemoved"/> event to reset the layout of 
		/// the containing control.
		/// </summary>
		/// <param name="e">A <see cref="ControlEventArgs"/> that contains the event data.</param>
		protected override void OnControlRemoved( ControlEventArgs e )
		{
			// Closes the gap left by the removed child before ControlRemoved handlers run.
			PerformLayout();
			base.OnControlRemoved( e );
		}

		#endregion

		#region Private Methods (1)

		private void InitializeComponent()
		{

		}

		#endregion
	}
}
