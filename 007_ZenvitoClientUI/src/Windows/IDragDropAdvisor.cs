/*
 * Contract for choosing drag-drop effects: one call during drag-over with the allowed effects and
 * one at drop with the chosen effect, each returning a DragDropEffects value.
 */
namespace Zenvito.Client.UI.Windows
{
	using System.Windows;
	using System.Windows.Controls;

	public interface IDragDropAdvisor
	{
		DragDropEffects OnDragOver(object sender, DragDropEffects allowEffects, IDataObject data, DragDropKeyStates keyStates);

		DragDropEffects OnDragDrop(object sender, DragDropEffects effect, IDataObject data, DragDropKeyStates keyStates);
	}
}
