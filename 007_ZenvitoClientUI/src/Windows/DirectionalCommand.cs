/*
 * Nine directions on a three-by-three grid, numbered row by row from the upper left, with zero as
 * Unknown.
 */
namespace Zenvito.Client.UI.Windows
{
	public enum DirectionalCommand
	{
		Unknown = 0,

		UpLeft = 1,

		Up = 2,

		UpRight = 3,

		Left = 4,

		Center = 5,

		Right = 6,

		DownLeft = 7,

		Down = 8,

		DownRight = 9,
	}
}
