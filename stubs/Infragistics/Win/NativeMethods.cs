// Stands in for this assembly's window functions. There are no system window calls here, so each
// one works on the Windows Forms controls behind the handles.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Infragistics.Win
{
	internal static partial class NativeMethods
	{
		private const int GW_OWNER = 4;
		private const int GWL_EXSTYLE = -20;
		private const int WS_EX_TOPMOST = 0x0008;
		private const int HWND_TOPMOST = -1;
		private const int SWP_NOSIZE = 0x0001;

		internal delegate int HookCallback( int nCode, IntPtr wParam, IntPtr lParam );

		[StructLayout( LayoutKind.Sequential, CharSet = CharSet.Auto )]
		internal class LogFontStruct
		{
			public int lfHeight, lfWidth, lfEscapement, lfOrientation, lfWeight;
			public byte lfItalic, lfUnderline, lfStrikeOut, lfCharSet, lfOutPrecision, lfClipPrecision, lfQuality, lfPitchAndFamily;
			[MarshalAs( UnmanagedType.ByValTStr, SizeConst = 32 )]
			public string lfFaceName;

			public LogFontStruct( bool clear )
			{
				if ( clear )
					this.lfFaceName = string.Empty;
			}
		}

		/// <summary>
		/// Windows gives any process's foreground window; this gives only this application's active
		/// form.
		/// </summary>
		internal static IntPtr GetForegroundWindow()
		{
			Form form = Form.ActiveForm;
			return form != null && form.IsHandleCreated ? form.Handle : IntPtr.Zero;
		}

		internal static IntPtr GetWindow( IntPtr hwnd, int command )
		{
			Form form = Control.FromHandle( hwnd ) as Form;
			if ( command == GW_OWNER && form != null && form.Owner != null )
				return form.Owner.Handle;
			return IntPtr.Zero;
		}

		internal static int GetWindowLong( IntPtr hwnd, int index )
		{
			Form form = Control.FromHandle( hwnd ) as Form;
			return index == GWL_EXSTYLE && form != null && form.TopMost ? WS_EX_TOPMOST : 0;
		}

		/// <summary>
		/// Windows honours SWP_NOMOVE and SWP_NOZORDER; this always moves the control and clears
		/// TopMost unless inserted topmost.
		/// </summary>
		internal static bool SetWindowPos( int hwnd, int hwndInsertAfter, int x, int y, int cx, int cy, int flags )
		{
			Control control = Control.FromHandle( (IntPtr)hwnd );
			if ( control == null )
				return false;
			Form form = control as Form;
			if ( form != null )
				form.TopMost = hwndInsertAfter == HWND_TOPMOST;
			control.Location = new System.Drawing.Point( x, y );
			if ( ( flags & SWP_NOSIZE ) == 0 )
				control.Size = new System.Drawing.Size( cx, cy );
			return true;
		}

		internal static bool ShowWindow( int hwnd, int command )
		{
			Control control = Control.FromHandle( (IntPtr)hwnd );
			if ( control == null )
				return false;
			control.Visible = command != 0;
			return true;
		}
	}
}
