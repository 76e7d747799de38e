namespace Zenvito.Client.UI.Windows
{
	using System.Windows.Forms;

	/// <summary>
	/// A task dialog built as a WinForms form of its own rather than from a WinTaskDialogBase. Its
	/// buttons carry a CommandButton.CommandButtonTagPrefix tag, as the layout engine's do, so a
	/// TaskDialog can host it and report which one was pressed.
	/// </summary>
	public class CustomWinTaskDialog : Form
	{
	}
}
