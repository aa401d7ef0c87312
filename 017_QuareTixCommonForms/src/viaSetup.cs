using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Win32Interop;
using QuareTix.Common;

namespace QuareTix.Common.Forms
{
	public class InputboxResult
	{
		private DialogResult _DialogResult;

		private string _Text;

		public DialogResult DialogResult
		{
			get
			{
				return _DialogResult;
			}
			set
			{
				_DialogResult = value;
			}
		}

		public string Text
		{
			get
			{
				return _Text;
			}
			set
			{
				_Text = value;
			}
		}
	}

	public class SplashWorker : Form
	{
		private string _CopyrightInfo;

		private int _SplashStartY;

		private string _VersionsnummerRelease;

		private Color _TextColor;

		public string CopyrightInfo
		{
			get
			{
				return _CopyrightInfo;
			}
			set
			{
				_CopyrightInfo = value;
			}
		}

		public int SplashStartY
		{
			get
			{
				return _SplashStartY;
			}
			set
			{
				_SplashStartY = value;
			}
		}

		public string VersionsnummerRelease
		{
			get
			{
				return _VersionsnummerRelease;
			}
			set
			{
				_VersionsnummerRelease = value;
			}
		}

		public Color TextColor
		{
			get
			{
				return _TextColor;
			}
			set
			{
				_TextColor = value;
			}
		}

		protected override CreateParams CreateParams
		{
			get
			{
				// The extra extended-style bit is merged into the base parameters whenever the
				// handle is created, so it is already in place when SetBitmap passes Handle to
				// UpdateLayeredWindow.
				CreateParams createParams = base.CreateParams;
				createParams.ExStyle = createParams.ExStyle | 524288;
				return createParams;
			}
		}

		private void SetSplashInfoText(Image img)
		{
			Graphics graphics = Graphics.FromImage(img);
			try
			{
				using (SolidBrush solidBrush = new SolidBrush(_TextColor))
				using (Font font = new Font("Microsoft Sans Serif", 9f))
				{
				string str = _VersionsnummerRelease;
				SizeF sizeF = graphics.MeasureString(str, font);
				// Lines are right-aligned 33 pixels from the image's right edge; for a
				// 400-pixel-wide image and text 60 pixels wide, value is 367 and x is 307.
				int value = img.Width - 33;
				int x = AlsavexExtensionMethods.ToInt(value - sizeF.Width);
				int y = _SplashStartY;
				if (AlsavexExtensionMethods.IsEmpty(_CopyrightInfo))
				{
					y = AlsavexExtensionMethods.ToInt(_SplashStartY + sizeF.Height);
				}
				graphics.DrawString(_VersionsnummerRelease, font, solidBrush, new Point(x, y));
				str = _CopyrightInfo;
				sizeF = graphics.MeasureString(str, font);
				x = AlsavexExtensionMethods.ToInt(value - sizeF.Width);
				y = AlsavexExtensionMethods.ToInt(_SplashStartY + sizeF.Height);
				graphics.DrawString(_CopyrightInfo, font, solidBrush, new Point(x, y));
				}
			}
			finally
			{
				if (graphics != null)
				{
					graphics.Dispose();
				}
			}
		}

		public void SetBitmap(Bitmap bitmap, byte opacity)
		{
			// The text is drawn into the caller's bitmap itself, so calling again on the same
			// bitmap draws it a second time.
			SetSplashInfoText(bitmap);
			// Per-pixel blending (AcSrcAlpha) needs an alpha channel, so only 32bpp ARGB images
			// are accepted.
			if (bitmap.PixelFormat != System.Drawing.Imaging.PixelFormat.Format32bppArgb)
			{
				throw new ApplicationException("Die Grafik für den Startbildschirm muss im Z E S Format 'Bitmap mit Alphakanal' vorliegen.");
			}
			// The screen DC is only needed to create a compatible memory DC and as the destination
			// DC argument; both DCs are released or deleted in the finally block.
			System.IntPtr dC = LayeredWindowNative.GetDC(IntPtr.Zero);
			System.IntPtr hDC = LayeredWindowNative.CreateCompatibleDC(dC);
			System.IntPtr zero = IntPtr.Zero;
			System.IntPtr hObject = IntPtr.Zero;
			try
			{
				// GetHbitmap creates a separate GDI bitmap that this method owns and deletes in
				// the finally block.
				zero = bitmap.GetHbitmap(System.Drawing.Color.FromArgb(0));
				// The previously selected object is kept so it can be selected back before the GDI
				// bitmap is deleted.
				hObject = LayeredWindowNative.SelectObject(hDC, zero);
				LayeredWindowNative.NativeSize pptSrc = new LayeredWindowNative.NativeSize(bitmap.Width, bitmap.Height);
				LayeredWindowNative.ScreenPoint pprSrc = new LayeredWindowNative.ScreenPoint(0, 0);
				// The window is placed at its current Left and Top, so position the form before
				// calling this.
				LayeredWindowNative.ScreenPoint pptDst = new LayeredWindowNative.ScreenPoint(Left, Top);
				LayeredWindowNative.BlendOptions pblend = default(LayeredWindowNative.BlendOptions);
				pblend.BlendOp = LayeredWindowNative.AcSrcOver;
				pblend.BlendFlags = 0;
				// opacity scales the whole image on top of each pixel's own alpha: 255 leaves it
				// unchanged, 128 halves it.
				pblend.SourceConstantAlpha = opacity;
				pblend.AlphaFormat = LayeredWindowNative.AcSrcAlpha;
				// crKey 0 is ignored because no colour key flag is set.
				LayeredWindowNative.UpdateLayeredWindow(base.Handle, dC, ref pptDst, ref pptSrc, hDC, ref pprSrc, 0, ref pblend, LayeredWindowNative.UlwAlpha);
			}
			finally
			{
				LayeredWindowNative.ReleaseDC(IntPtr.Zero, dC);
				// Restoring and deleting only happen when GetHbitmap returned a handle, so a
				// failure before it skips them.
				if (zero != IntPtr.Zero)
				{
					LayeredWindowNative.SelectObject(hDC, hObject);
					LayeredWindowNative.DeleteObject(zero);
				}
				LayeredWindowNative.DeleteDC(hDC);
			}
		}
	}

	public class FormSplash : SplashWorker
	{
		public FormSplash()
		{
			// The splash is topmost, borderless, hidden from the taskbar and centred, with black
			// text unless TextColor is changed later.
			TextColor = System.Drawing.Color.Black;
			base.TopMost = true;
			base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			base.ShowInTaskbar = false;
			base.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
		}
	}
}

namespace Win32Interop
{
	internal class LayeredWindowNative
	{
		public struct ScreenPoint
		{
			public int X;

			public int Y;

			public ScreenPoint(int x, int y)
			{
				X = x;
				Y = y;
			}
		}

		public struct NativeSize
		{
			public int Width;

			public int Height;

			public NativeSize(int cx, int cy)
			{
				Width = cx;
				Height = cy;
			}
		}

		/// <summary>
		/// Pack 1 keeps the four byte fields contiguous in this order, matching the native blend
		/// structure that UpdateLayeredWindow reads.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, Pack = 1)]
		public struct BlendOptions
		{
			public byte BlendOp;

			public byte BlendFlags;

			public byte SourceConstantAlpha;

			public byte AlphaFormat;
		}

		public const byte AcSrcAlpha = 1;

		public const byte AcSrcOver = 0;

		public const int UlwAlpha = 2;

		[DllImport("User32.dll", EntryPoint = "UpdateLayeredWindow", ExactSpelling = true, SetLastError = true)]
		public static extern bool UpdateLayeredWindow(IntPtr hwnd, IntPtr hdcDst, ref ScreenPoint pptDst, ref NativeSize psize, IntPtr hdcSrc, ref ScreenPoint pptSrc, int crKey, ref BlendOptions pblend, int dwFlags);

		[DllImport("User32.dll", EntryPoint = "GetDC", ExactSpelling = true, SetLastError = true)]
		public static extern IntPtr GetDC(IntPtr hWnd);

		[DllImport("User32.dll", EntryPoint = "ReleaseDC", ExactSpelling = true)]
		public static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);

		[DllImport("gdi32.dll", EntryPoint = "CreateCompatibleDC", ExactSpelling = true, SetLastError = true)]
		public static extern IntPtr CreateCompatibleDC(IntPtr hDC);

		[DllImport("gdi32.dll", EntryPoint = "DeleteDC", ExactSpelling = true, SetLastError = true)]
		public static extern bool DeleteDC(IntPtr hdc);

		[DllImport("gdi32.dll", EntryPoint = "SelectObject", ExactSpelling = true)]
		public static extern IntPtr SelectObject(IntPtr hDC, IntPtr hObject);

		[DllImport("gdi32.dll", EntryPoint = "DeleteObject", ExactSpelling = true, SetLastError = true)]
		public static extern bool DeleteObject(IntPtr hObject);
	}
}
