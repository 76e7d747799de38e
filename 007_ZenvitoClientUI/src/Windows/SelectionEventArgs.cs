namespace Zenvito.Client.UI.Windows
{
	using System;

	/// <summary>
	/// Data of the date controls' DateSelectionChanged event.
	/// </summary>
	public class DateSelectionChangedEventArgs : EventArgs
	{
	}

	/// <summary>
	/// Data of the selection range controls' InvalidEntry event.
	/// </summary>
	public class InvalidEntryEventArgs : EventArgs
	{
	}

	/// <summary>
	/// Data of the selection range controls' SelectionRangeChanged event.
	/// </summary>
	public class SelectionRangeChangedEventArgs : EventArgs
	{
	}
}
