/*
 * Reads the vertical pixels per inch of a window's device context through GDI GetDeviceCaps and
 * uses it to convert between points and pixels at 72 points per inch.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;

namespace Zenvito.Client.UI.Windows
{
	public class ScreenProperties
	{
		[DllImport("gdi32.dll")]
		public static extern short GetDeviceCaps([In, MarshalAs(UnmanagedType.U4)] int hDc, [In, MarshalAs(UnmanagedType.U2)] short funct);
		private const short LOGPIXELSY = 90;
		private const int _pointsPerInch = 72;

		public static int YPixelsPerInch(IntPtr hWnd)
		{
			int ypix = 100;

			using (System.Drawing.Graphics graphics = System.Drawing.Graphics.FromHwnd(hWnd))
			{
				// The device context must be released before returning, even if GetDeviceCaps
				// throws.
				IntPtr hDC = graphics.GetHdc();
				// The device context is released in finally, so it is freed even if GetDeviceCaps
				// throws.
				try
				{
					ypix = GetDeviceCaps(hDC.ToInt32(), LOGPIXELSY);
				}
				finally
				{
					graphics.ReleaseHdc(hDC);
				}
			}
			return ypix;
		}

		public static float YPointsToPixels(IntPtr hWnd, float points)
		{
			int ypix = YPixelsPerInch(hWnd);
			// At 96 pixels per inch, 12 points gives 12 * 96 / 72 = 16 pixels.
			float nypix = (points) * ypix / _pointsPerInch;
			return nypix;
		}

		public static float YPixelsToPoints(IntPtr hWnd, float pixels)
		{
			int ypix = YPixelsPerInch(hWnd);
			float npoints = (pixels) * _pointsPerInch / ypix;
			return npoints;
		}
	}
}
