// Stands in for the Infragistics.Win types only the dock manager uses: the owned container control
// its docking controls derive from, the application key hook, window theming and the docking-area
// priorities.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using Infragistics.Shared;

namespace Infragistics.Win
{
	// A container control owned by a component that paints its ControlUIElement, lays the element
	// tree out with the control and routes mouse and keys into it.
	public abstract class ManagedContainerControlBase : ContainerControl, IUltraControlElement
	{
		private Component owner;
		private SubObjectPropChangeEventHandler subObjectPropChangeHandler;

		protected ManagedContainerControlBase()
		{
			this.SetStyle( ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.ResizeRedraw, true );
		}

		[Browsable( false )]
		[DefaultValue( null )]
		public Component Owner
		{
			get { return this.owner; }
			set
			{
				if ( value == this.owner )
					return;
				this.owner = value;
				this.OwnerChanged();
			}
		}

		protected virtual void OwnerChanged()
		{
			this.Invalidate();
		}

		protected abstract ControlUIElementBase ControlUIElement { get; }

		ControlUIElementBase IUltraControlElement.MainUIElement { get { return this.ControlUIElement; } }

		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if ( this.subObjectPropChangeHandler == null )
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );
				return this.subObjectPropChangeHandler;
			}
		}

		protected virtual void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			ControlUIElementBase element = this.ControlUIElement;
			if ( element != null )
				element.DirtyChildElements( true );
		}

		// Each layout pass places the element tree and the controls it positions anew.
		protected override void OnLayout( LayoutEventArgs e )
		{
			base.OnLayout( e );
			ControlUIElementBase element = this.ControlUIElement;
			if ( element == null )
				return;
			element.Rect = this.ClientRectangle;
			element.DirtyChildElements( false );
			element.VerifyChildElements( true );
		}

		// Controls are placed only once they are created, so the layout runs again then.
		protected override void OnCreateControl()
		{
			base.OnCreateControl();
			this.PerformLayout();
		}

		// Passes a message to the element tree, when the control has one.
		private void Route( Action<ControlUIElementBase> route )
		{
			ControlUIElementBase element = this.ControlUIElement;
			if ( element != null )
				route( element );
		}

		protected override void OnPaint( PaintEventArgs e )
		{
			base.OnPaint( e );
			this.Route( element => element.Draw( e.Graphics, e.ClipRectangle ) );
		}

		protected override void OnMouseDown( MouseEventArgs e )
		{
			base.OnMouseDown( e );
			this.Route( element => element.ProcessMouseDown( this, e ) );
		}

		protected override void OnMouseMove( MouseEventArgs e )
		{
			base.OnMouseMove( e );
			this.Route( element => element.ProcessMouseMove( this, e ) );
		}

		protected override void OnMouseUp( MouseEventArgs e )
		{
			base.OnMouseUp( e );
			this.Route( element => element.ProcessMouseUp( this, e ) );
		}

		protected override void OnMouseLeave( EventArgs e )
		{
			base.OnMouseLeave( e );
			this.Route( element => element.ProcessMouseLeave( this, e ) );
		}

		protected override void OnMouseHover( EventArgs e )
		{
			base.OnMouseHover( e );
			this.Route( element => element.ProcessMouseHover( this, e ) );
		}

		protected override void OnDoubleClick( EventArgs e )
		{
			base.OnDoubleClick( e );
			this.Route( element => element.ProcessDoubleClick( this, e ) );
		}

		protected override void OnKeyDown( KeyEventArgs e )
		{
			base.OnKeyDown( e );
			if ( !e.Handled )
				this.Route( element => element.ProcessKeyDown( this, e ) );
		}
	}

	public abstract partial class SplitterUIElement
	{
		// Overridable here for the dock manager's splitters, which draw their bar on the screen.
		protected new virtual void InvertRect( Rectangle rect )
		{
			base.InvertRect( rect );
		}
	}

	// The order in which docking controls are docked: a higher level is nearer the host's edge.
	public static class DockingAreaManager
	{
		public const int PRIORITY_LEVEL_UNPINNED_TAB_AREA_HORIZONTAL = 3000;
		public const int PRIORITY_LEVEL_UNPINNED_TAB_AREA_VERTICAL = 2000;
		public const int PRIORITY_LEVEL_DOCKED_WINDOW = 1000;
	}

	public enum WM { KEYDOWN = 0x100, KEYUP = 0x101 }

	public class KeyHookArgs : KeyEventArgs
	{
		private WM eventType;
		private int hookCode;

		public KeyHookArgs( WM eventType, Keys keyData, int hookCode ) : base( keyData )
		{
			this.eventType = eventType;
			this.hookCode = hookCode;
		}

		public WM EventType { get { return this.eventType; } }

		public int HookCode { get { return this.hookCode; } }
	}

	public delegate void KeyHookHandler( object sender, KeyHookArgs e );

	// Passes the application's key messages to the handlers hooked in; a message filter on the
	// UI thread sees them while anyone listens.
	public static class KeyHookSource
	{
		public static class KeyHookEvent
		{
			public const WM KEYDOWN = WM.KEYDOWN;
		}

		private static KeyHookHandler keyHook;
		private static Filter filter;

		public static event KeyHookHandler KeyHook
		{
			add
			{
				keyHook += value;
				if ( filter == null )
				{
					filter = new Filter();
					Application.AddMessageFilter( filter );
				}
			}
			remove
			{
				keyHook -= value;
				if ( keyHook == null && filter != null )
				{
					Application.RemoveMessageFilter( filter );
					filter = null;
				}
			}
		}

		private class Filter : IMessageFilter
		{
			public bool PreFilterMessage( ref Message m )
			{
				KeyHookHandler handler = keyHook;
				if ( handler != null && ( m.Msg == (int)WM.KEYDOWN || m.Msg == (int)WM.KEYUP ) )
				{
					KeyHookArgs args = new KeyHookArgs( (WM)m.Msg, (Keys)(int)m.WParam.ToInt64() | Control.ModifierKeys, 0 );
					handler( null, args );
					return args.Handled;
				}
				return false;
			}
		}
	}

	public static class ThemedWindow
	{
		public enum FramePart { Left, Right, Bottom }

		public enum WindowState { Normal, NotMaximized }

		public enum WindowEnabledState { Active, Inactive, Disabled, TitleBarCaptionActive, TitleBarCaptionInactive, TitleBarCaptionDisabled }
	}

	public static partial class XPThemes
	{
		// Draws parts of a (tool) window with the visual style; false when no style is drawn.
		public static class Window
		{
			private static bool Draw( VisualStyleElement element, ref UIElementDrawParams drawParams, Rectangle rect, Rectangle invalidRect )
			{
				if ( !Application.RenderWithVisualStyles || !VisualStyleRenderer.IsElementDefined( element ) )
					return false;
				new VisualStyleRenderer( element ).DrawBackground( drawParams.Graphics, rect, invalidRect );
				return true;
			}

			public static bool DrawWindowFrame( bool toolWindow, ThemedWindow.FramePart part, bool active, ref UIElementDrawParams drawParams, Rectangle rect, Rectangle invalidRect )
			{
				VisualStyleElement element;
				switch ( part )
				{
					case ThemedWindow.FramePart.Left: element = active ? VisualStyleElement.Window.FrameLeft.Active : VisualStyleElement.Window.FrameLeft.Inactive; break;
					case ThemedWindow.FramePart.Right: element = active ? VisualStyleElement.Window.FrameRight.Active : VisualStyleElement.Window.FrameRight.Inactive; break;
					default: element = active ? VisualStyleElement.Window.FrameBottom.Active : VisualStyleElement.Window.FrameBottom.Inactive; break;
				}
				return Draw( element, ref drawParams, rect, invalidRect );
			}

			public static bool DrawWindowCaption( bool toolWindow, ThemedWindow.WindowState windowState, ThemedWindow.WindowEnabledState state, ref UIElementDrawParams drawParams, Rectangle rect, Rectangle invalidRect )
			{
				bool active = state == ThemedWindow.WindowEnabledState.Active || state == ThemedWindow.WindowEnabledState.TitleBarCaptionActive;
				bool disabled = state == ThemedWindow.WindowEnabledState.Disabled || state == ThemedWindow.WindowEnabledState.TitleBarCaptionDisabled;
				VisualStyleElement element = disabled ? VisualStyleElement.Window.SmallCaption.Disabled
					: active ? VisualStyleElement.Window.SmallCaption.Active : VisualStyleElement.Window.SmallCaption.Inactive;
				return Draw( element, ref drawParams, rect, invalidRect );
			}
		}
	}

	public abstract partial class ControlUIElementBase
	{
		// A key hooked from elsewhere, handled as if it were pressed on the control.
		public void ProcessKeyDown( object sender, KeyEventArgs e )
		{
			this.ProcessKeyDown( this.Control, e );
		}
	}
}
