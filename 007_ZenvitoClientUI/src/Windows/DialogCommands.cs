namespace Zenvito.Client.UI.Windows
{
	using System.Windows.Input;

	using Zenvito.Client.UI.Windows.Properties;

	/// <summary>
	/// The commands that end a TaskDialog page without an answer; their Name is the result a
	/// Wizard reads as cancelled.
	/// </summary>
	public static class DialogCommands
	{
		public static readonly RoutedUICommand Cancel = new RoutedUICommand(Resources.CommandButton_Cancel, CommandButton.Cancel.Id, typeof(DialogCommands));
		public static readonly RoutedUICommand Close = new RoutedUICommand(Resources.CommandButton_Close, CommandButton.Close.Id, typeof(DialogCommands));
	}
}
