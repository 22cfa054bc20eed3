// Stands in for what 003's context-menu manager uses and no file holds: its style enum, the
// owner-drawn menu item, the helper that paints a popup menu's frame and the Windows hook calls.
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace Infragistics.Win
{
	public enum FontDataPropIds { Name, SizeInPoints, Bold, Italic, Underline, Strikeout }
}

namespace Infragistics.Win.UltraWinDock.Menus
{
	public enum MenuStyle { StandardMenu, Office2000, OfficeXP, Custom }

	// A menu item that draws its own text on the menu's back colour, highlighted when selected.
	public class UltraMenuItem : MenuItem
	{
		public UltraMenuItem()
		{
			this.OwnerDraw = true;
		}

		public UltraMenuItem( string text ) : base( text )
		{
			this.OwnerDraw = true;
		}

		protected override void OnMeasureItem( MeasureItemEventArgs e )
		{
			Size size = TextRenderer.MeasureText( this.Text == "-" ? " " : this.Text, SystemInformation.MenuFont );
			e.ItemWidth = size.Width + 24;
			e.ItemHeight = this.Text == "-" ? 5 : size.Height + 6;
			base.OnMeasureItem( e );
		}

		protected override void OnDrawItem( DrawItemEventArgs e )
		{
			bool selected = ( e.State & DrawItemState.Selected ) != 0;
			e.Graphics.FillRectangle( selected ? SystemBrushes.Highlight : SystemBrushes.Menu, e.Bounds );
			if ( this.Text == "-" )
				e.Graphics.DrawLine( SystemPens.ControlDark, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Bounds.Right - 2, e.Bounds.Top + 2 );
			else
			{
				Rectangle text = Rectangle.FromLTRB( e.Bounds.Left + 20, e.Bounds.Top, e.Bounds.Right, e.Bounds.Bottom );
				Color color = !this.Enabled ? SystemColors.GrayText : selected ? SystemColors.HighlightText : SystemColors.MenuText;
				TextRenderer.DrawText( e.Graphics, this.Text, SystemInformation.MenuFont, text, color, TextFormatFlags.VerticalCenter | TextFormatFlags.Left );
			}
			base.OnDrawItem( e );
		}
	}

	// Takes over a popup menu window's messages so its manager paints the frame and background.
	internal class MenuWindowHelper : NativeWindow
	{
		private UltraContextMenuManager owner;

		internal static void OnPopupMenuCreated( UltraContextMenuManager owner, IntPtr hwnd )
		{
			MenuWindowHelper helper = new MenuWindowHelper();
			helper.owner = owner;
			helper.AssignHandle( hwnd );
		}

		protected override void WndProc( ref Message m )
		{
			switch ( m.Msg )
			{
				case 0x0085: // WM_NCPAINT
				{
					UnsafeNativeMethods.RECT r;
					UnsafeNativeMethods.GetWindowRect( this.Handle, out r );
					Rectangle rect = new Rectangle( 0, 0, r.right - r.left, r.bottom - r.top );
					IntPtr dc = UnsafeNativeMethods.GetWindowDC( this.Handle );
					using ( Graphics g = Graphics.FromHdc( dc ) )
						this.owner.NonClientPaint( new PaintEventArgs( g, rect ), rect );
					UnsafeNativeMethods.ReleaseDC( this.Handle, dc );
					return;
				}
				case 0x0014: // WM_ERASEBKGND
				{
					using ( Graphics g = Graphics.FromHdc( m.WParam ) )
					{
						if ( this.owner.EraseBackground( new PaintEventArgs( g, Rectangle.Round( g.VisibleClipBounds ) ) ) )
						{
							m.Result = (IntPtr)1;
							return;
						}
					}
					break;
				}
				case 0x0082: // WM_NCDESTROY
					base.WndProc( ref m );
					this.ReleaseHandle();
					return;
			}
			base.WndProc( ref m );
		}
	}

	internal static class UnsafeNativeMethods
	{
		internal delegate int HookProcedure( int nCode, IntPtr wParam, IntPtr lParam );

		internal enum HookType { WH_CALLWNDPROC = 4 }

		[StructLayout( LayoutKind.Sequential )]
		internal struct HookMessageData
		{
			public IntPtr lParam;
			public IntPtr wParam;
			public int message;
			public IntPtr hwnd;
		}

		[StructLayout( LayoutKind.Sequential )]
		internal struct RECT
		{
			public int left, top, right, bottom;
		}

		[DllImport( "user32.dll" )]
		internal static extern IntPtr SetWindowsHookEx( HookType hookType, HookProcedure callback, int module, int threadId );

		[DllImport( "user32.dll" )]
		internal static extern bool UnhookWindowsHookEx( IntPtr hook );

		[DllImport( "user32.dll" )]
		internal static extern int CallNextHookEx( IntPtr hook, int code, IntPtr wParam, IntPtr lParam );

		[DllImport( "user32.dll", CharSet = CharSet.Auto )]
		internal static extern int GetClassName( IntPtr hwnd, StringBuilder className, int maxCount );

		[DllImport( "user32.dll" )]
		internal static extern bool GetWindowRect( IntPtr hwnd, out RECT rect );

		[DllImport( "user32.dll" )]
		internal static extern IntPtr GetWindowDC( IntPtr hwnd );

		[DllImport( "user32.dll" )]
		internal static extern int ReleaseDC( IntPtr hwnd, IntPtr dc );
	}
}
