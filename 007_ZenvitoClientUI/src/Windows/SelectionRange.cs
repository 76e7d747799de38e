/*
 * Delegate types for handlers of invalid-entry and selection-range-changed events, each taking its
 * own event args type.
 */
namespace Zenvito.Client.UI.Windows
{
	public delegate void InvalidEntryEventHandler(object sender, InvalidEntryEventArgs e);

	public delegate void SelectionRangeChangedEventHandler(object sender, SelectionRangeChangedEventArgs e);
}
