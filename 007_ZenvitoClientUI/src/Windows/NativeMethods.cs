namespace Zenvito.Client.UI.Windows
{
	using System;
	using System.Drawing;
	using System.Runtime.InteropServices;

	/// <summary>
	/// The gdi32 and user32 calls of the magnifier: the display's device context, copying and
	/// reading its pixels, and the system mouse speed. Where those DLLs lack the entries (Mono),
	/// CreateDC gives no context and the mouse speed reads 0 and is not changed, so a ColorPicker
	/// can still be made there.
	/// </summary>
	internal static class NativeMethods
	{
		/// <summary>Raster operation: copy the source rectangle as it is.</summary>
		public const int SRCCOPY = 0x00CC0020;

		private const int SPI_GETMOUSESPEED = 0x0070;
		private const int SPI_SETMOUSESPEED = 0x0071;

		[DllImport("gdi32.dll", CharSet = CharSet.Auto, EntryPoint = "CreateDC")]
		private static extern IntPtr CreateDeviceContext(string lpszDriver, string lpszDevice, string lpszOutput, IntPtr lpInitData);

		public static IntPtr CreateDC(string lpszDriver, string lpszDevice, string lpszOutput, IntPtr lpInitData)
		{
			try
			{
				return CreateDeviceContext(lpszDriver, lpszDevice, lpszOutput, lpInitData);
			}
			catch (EntryPointNotFoundException)
			{
				return IntPtr.Zero;
			}
			catch (DllNotFoundException)
			{
				return IntPtr.Zero;
			}
		}

		[DllImport("gdi32.dll")]
		public static extern bool DeleteDC(IntPtr hdc);

		[DllImport("gdi32.dll")]
		public static extern bool StretchBlt(IntPtr hdcDest, int nXOriginDest, int nYOriginDest, int nWidthDest, int nHeightDest,
			IntPtr hdcSrc, int nXOriginSrc, int nYOriginSrc, int nWidthSrc, int nHeightSrc, int dwRop);

		[DllImport("gdi32.dll")]
		public static extern int GetPixel(IntPtr hdc, int nXPos, int nYPos);

		[DllImport("user32.dll", EntryPoint = "SystemParametersInfo")]
		private static extern bool GetSystemParameter(int uiAction, int uiParam, ref int pvParam, int fWinIni);

		[DllImport("user32.dll", EntryPoint = "SystemParametersInfo")]
		private static extern bool SetSystemParameter(int uiAction, int uiParam, IntPtr pvParam, int fWinIni);

		/// <summary>
		/// A COLORREF holds red in the low byte, then green, then blue.
		/// </summary>
		public static Color GetColorFromColorRef(int colorRef)
		{
			return Color.FromArgb(colorRef & 0xFF, (colorRef >> 8) & 0xFF, (colorRef >> 16) & 0xFF);
		}

		/// <summary>
		/// The system mouse speed, 1 (slowest) to 20 (fastest).
		/// </summary>
		public static int MouseSpeed
		{
			get
			{
				int speed = 0;
				try
				{
					GetSystemParameter(SPI_GETMOUSESPEED, 0, ref speed, 0);
				}
				catch (EntryPointNotFoundException) { }
				catch (DllNotFoundException) { }
				return speed;
			}
			set
			{
				try
				{
					SetSystemParameter(SPI_SETMOUSESPEED, 0, new IntPtr(value), 0);
				}
				catch (EntryPointNotFoundException) { }
				catch (DllNotFoundException) { }
			}
		}
	}
}
