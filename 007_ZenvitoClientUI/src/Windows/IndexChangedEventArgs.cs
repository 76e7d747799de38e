namespace Zenvito.Client.UI.Windows
{
	using System;

	/// <summary>
	///     Data of the IndexChanged event: an OldIndex of -1 is an addition, a NewIndex of -1 a
	///     removal, and any other pair a move of Object.
	/// </summary>
	public class IndexChangedEventArgs : EventArgs
	{
		private readonly int _oldIndex;
		private readonly int _newIndex;
		private readonly object _object;

		public IndexChangedEventArgs(int oldIndex, int newIndex, object obj)
		{
			_oldIndex = oldIndex;
			_newIndex = newIndex;
			_object = obj;
		}

		public int OldIndex
		{
			get { return _oldIndex; }
		}

		public int NewIndex
		{
			get { return _newIndex; }
		}

		public object Object
		{
			get { return _object; }
		}
	}
}
