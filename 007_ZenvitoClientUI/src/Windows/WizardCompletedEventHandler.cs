/*
 * Delegate type for a wizard's PreviewCompleted and Completed handlers.
 */
namespace Zenvito.Client.UI.Windows
{
	public delegate void WizardCompletedEventHandler(object sender, WizardCompletedEventArgs e);
}
