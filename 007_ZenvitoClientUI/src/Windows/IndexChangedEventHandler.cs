namespace Zenvito.Client.UI.Windows
{
	/// <summary>
	///     Represents the method that will handle the IndexChanged event.
	/// </summary>
	public delegate void IndexChangedEventHandler(object sender, IndexChangedEventArgs e);
}
