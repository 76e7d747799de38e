/*
 * Delegate type for handlers that receive a sender and DateSelectionChangedEventArgs.
 */
namespace Zenvito.Client.UI.Windows
{
	public delegate void DateSelectionChangedEventHandler(object sender, DateSelectionChangedEventArgs e);
}
