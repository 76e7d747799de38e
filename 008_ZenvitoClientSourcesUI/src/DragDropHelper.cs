/*
 * Keeps one object in a static property so drag-and-drop code can share it between controls.
 */
namespace Zenvito.Client.Sources.UI
{
	using System.Windows;
	using System.Windows.Controls;

	public class DragDropHelper
	{
		private static object _DragDropObject;
		public static object DragDropObject
		{
			get { return _DragDropObject; }
			set { _DragDropObject = value; }
		}
	}
}
