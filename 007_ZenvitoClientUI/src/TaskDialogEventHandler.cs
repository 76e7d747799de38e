/*
 * Namespace holding a delegate type for events that carry TaskDialogEventArgs.
 */
namespace Zenvito.Client.UI
{
	using System.Windows;

	public delegate void TaskDialogEventHandler(object sender, TaskDialogEventArgs e);
}
