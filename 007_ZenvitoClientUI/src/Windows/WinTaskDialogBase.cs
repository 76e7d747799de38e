namespace Zenvito.Client.UI.Windows
{
	using System.Drawing;

	/// <summary>
	/// Describes a task dialog that WinTaskDialogLayoutEngine lays out on a WinForms Form: its texts,
	/// image, buttons and options. A Wizard turns such a page into a TaskDialog.
	/// </summary>
	public class WinTaskDialogBase
	{
		public WinTaskDialogBase()
		{
			Buttons = new CommandButton[0];
			Padding = 8;
			RelativeToWindow = true;
			CollapsedText = Properties.Resources.WinTaskDialog_DefaultCollapsedText;
			ExpandedText = Properties.Resources.WinTaskDialog_DefaultExpandedText;
		}

		public string WindowTitle { get; set; }
		public string MainInstruction { get; set; }
		public string Content { get; set; }
		public string ExpandedInformation { get; set; }
		public string ExpandedText { get; set; }
		public string CollapsedText { get; set; }
		public string Footer { get; set; }
		public string Verification { get; set; }
		public bool Checked { get; set; }
		public Image Image { get; set; }

		/// <summary>The buttons, in display order; CommandLink entries become command links.</summary>
		public CommandButton[] Buttons { get; set; }

		/// <summary>The id of the default button; empty makes Cancel (or the first button) the default.</summary>
		public string DefaultButtonId { get; set; }

		/// <summary>Whether Cancel is offered where the dialog has only command links.</summary>
		public bool AllowCancel { get; set; }

		public bool ProgressBar { get; set; }

		/// <summary>The space between parts of the dialog, in pixels.</summary>
		public int Padding { get; set; }

		/// <summary>The width of the dialog; zero or less lets the layout engine work it out.</summary>
		public int Width { get; set; }

		public bool RelativeToWindow { get; set; }
		public bool RightToLeftLayout { get; set; }
	}
}
