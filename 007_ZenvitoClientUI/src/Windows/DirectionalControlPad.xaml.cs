/*
 * Turns presses on nine buttons into routed commands. A left press maps the pressed button to a
 * DirectionalCommand value, executes DirectionalCommandButtonDown with that value and captures the
 * mouse. The matching release executes DirectionalCommandButtonUp with the same value. While the
 * center button is held, each mouse move executes DirectionalCommandCenterDrag, gated by the
 * mJoystickActive flag that a center press sets and any press or release clears. A slider holds a
 * speed percentage.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Zenvito.Client.UI.Windows
{
	/// <summary>
	/// Interaction logic for DirectionalControlPad.xaml
	/// </summary>
	public partial class DirectionalControlPad : System.Windows.Controls.UserControl
	{
		#region Declarations
		/// <summary>
		/// Each command is executed with this control as its target, so command bindings here or on
		/// an ancestor receive it. The parameter is a DirectionalCommand for press and release, and
		/// the MouseEventArgs for drag.
		/// </summary>
		public static RoutedCommand DirectionalCommandButtonDown = new RoutedCommand("DirectionalCommandButtonDown", typeof(DirectionalControlPad));
		public static RoutedCommand DirectionalCommandButtonUp = new RoutedCommand("DirectionalCommandButtonUp", typeof(DirectionalControlPad));
		public static RoutedCommand DirectionalCommandCenterDrag = new RoutedCommand("DirectionalCommandCenterDrag", typeof(DirectionalControlPad));

		/// <summary>
		/// True only between a press on btnCenter and the next press or release; it lets
		/// OnMouseMoveJoystick ignore moves when the center button is not held.
		/// </summary>
		bool mJoystickActive;
		#endregion

		#region Constructors
		public DirectionalControlPad()
		{
			this.InitializeComponent();

			// The final true argument registers the handler even when the event is already marked
			// handled, which Button does with left presses as part of its click handling; without
			// it these handlers would not run.
			btnUpLeft.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnUpLeft.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);

			btnUp.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnUp.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);

			btnUpRight.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnUpRight.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);


			btnLeft.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnLeft.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);


			btnCenter.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnCenter.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);
			// Only the center button gets a move handler, so drag commands come from it alone.
			btnCenter.AddHandler(Button.MouseMoveEvent, new MouseEventHandler(OnMouseMoveJoystick), true);

			btnRight.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnRight.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);

			btnDownLeft.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnDownLeft.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);

			btnDown.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnDown.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);

			btnDownRight.AddHandler(Button.MouseLeftButtonDownEvent, new MouseButtonEventHandler(OnMouseLeftButtonDown), true);
			btnDownRight.AddHandler(Button.MouseLeftButtonUpEvent, new MouseButtonEventHandler(OnMouseLeftButtonUp), true);

			// The pad starts at full speed.
			sldrSpeedControl.Value = 100.0;
		}
		#endregion

		#region Properties
		public int DirectionalSpeedPercent
		{
			get
			{
				// Convert.ToInt32 rounds half to even, so a slider value of 50.5 reads as 50 and
				// 51.5 reads as 52.
				return Convert.ToInt32(sldrSpeedControl.Value);
			}
			set
			{
				sldrSpeedControl.Value = (double)value;
			}
		}

		public bool JoystickControlIsVisible
		{
			set
			{
				Visibility joystickVisible = Visibility.Visible;
				if (value == false)
				{
					// Hidden keeps the center button's layout space, unlike the speed slider,
					// which collapses; disabling it also stops presses.
					joystickVisible = Visibility.Hidden;
				}
				btnCenter.Visibility = joystickVisible;
				btnCenter.IsEnabled = value;
			}
		}

		public bool SpeedSelectionControlIsVisible
		{
			set
			{
				Visibility speedControls = Visibility.Visible;
				if (value == false)
				{
					speedControls = Visibility.Collapsed;
				}

				sldrSpeedControl.Visibility = speedControls;
				sldrSpeedControl.IsEnabled = value;
			}
		}
		#endregion

		#region Methods
		public void OnMouseLeftButtonDown(object sender, MouseEventArgs rea)
		{
			// Cleared first so that only a press that lands on btnCenter leaves drag mode on.
			mJoystickActive = false;

			if (sender is System.Windows.Controls.Button)
			{
				DirectionalCommand dirCommand = DirectionalCommand.Unknown;
				System.Windows.Controls.Button btn = sender as System.Windows.Controls.Button;

				if (btn == btnUpLeft)
				{
					dirCommand = DirectionalCommand.UpLeft;
				}
				else if (btn == btnUp)
				{
					dirCommand = DirectionalCommand.Up;
				}
				else if (btn == btnUpRight)
				{
					dirCommand = DirectionalCommand.UpRight;
				}
				else if (btn == btnLeft)
				{
					dirCommand = DirectionalCommand.Left;
				}
				else if (btn == btnCenter)
				{
					dirCommand = DirectionalCommand.Center;
				}
				else if (btn == btnRight)
				{
					dirCommand = DirectionalCommand.Right;
				}
				else if (btn == btnDownLeft)
				{
					dirCommand = DirectionalCommand.DownLeft;
				}
				else if (btn == btnDown)
				{
					dirCommand = DirectionalCommand.Down;
				}
				else if (btn == btnDownRight)
				{
					dirCommand = DirectionalCommand.DownRight;
				}

				// A sender that is not one of the nine buttons is left unhandled and sends no
				// command.
				if (dirCommand != DirectionalCommand.Unknown)
				{
					rea.Handled = true;
					DirectionalCommandButtonDown.Execute(dirCommand, this);
					// Capturing the mouse routes the later release to this same button even if the
					// pointer has left it, so each ButtonDown is followed by a ButtonUp for the
					// same direction.
					btn.CaptureMouse();
					if (btn == btnCenter)
					{
						mJoystickActive = true;
					}
				}
			}
		}

		public void OnMouseLeftButtonUp(object sender, RoutedEventArgs rea)
		{
			mJoystickActive = false;

			if (sender is System.Windows.Controls.Button)
			{
				DirectionalCommand dirCommand = DirectionalCommand.Unknown;
				System.Windows.Controls.Button btn = sender as System.Windows.Controls.Button;

				if (btn == btnUpLeft)
				{
					dirCommand = DirectionalCommand.UpLeft;
				}
				else if (btn == btnUp)
				{
					dirCommand = DirectionalCommand.Up;
				}
				else if (btn == btnUpRight)
				{
					dirCommand = DirectionalCommand.UpRight;
				}
				else if (btn == btnLeft)
				{
					dirCommand = DirectionalCommand.Left;
				}
				else if (btn == btnCenter)
				{
					dirCommand = DirectionalCommand.Center;
				}
				else if (btn == btnRight)
				{
					dirCommand = DirectionalCommand.Right;
				}
				else if (btn == btnDownLeft)
				{
					dirCommand = DirectionalCommand.DownLeft;
				}
				else if (btn == btnDown)
				{
					dirCommand = DirectionalCommand.Down;
				}
				else if (btn == btnDownRight)
				{
					dirCommand = DirectionalCommand.DownRight;
				}

				// Capture is released for any Button sender, and the event is marked handled even
				// when no direction matched.
				btn.ReleaseMouseCapture();

				rea.Handled = true;
				if (dirCommand != DirectionalCommand.Unknown)
				{
					DirectionalCommandButtonUp.Execute(dirCommand, this);
				}
			}
		}

		public void OnMouseMoveJoystick(object sender, MouseEventArgs mea)
		{
			// The move is marked handled on every call, whether or not drag mode is on.
			mea.Handled = true;
			if (mJoystickActive == true)
			{
				this.PointToScreen(Mouse.PrimaryDevice.GetPosition(this));
				// The raw MouseEventArgs is passed on, so handlers read the pointer position from
				// it themselves.
				DirectionalCommandCenterDrag.Execute(mea, this);
			}
		}

		#endregion
	}
}
