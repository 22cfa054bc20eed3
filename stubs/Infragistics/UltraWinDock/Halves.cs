// Stands in for the halves of 003's partial classes that no file holds: the pane drag, the
// floating window's edge resize, the pane search and the flyout's locked layout.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
	internal partial class DragController
	{
		private Point mouseDownPoint;

		// A left press on a pane's caption or tab readies a drag when the pane allows dragging.
		internal bool PerformMouseDown( UIElement element, MouseEventArgs e )
		{
			if ( e.Button != MouseButtons.Left || this.dragDropState != DragState.None )
				return false;
			DockablePaneBase pane = element.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase;
			DockControlBase control = element.Control as DockControlBase;
			if ( pane == null || control == null || pane.Manager == null || pane.SettingsResolved.AllowDragging != DefaultableBoolean.True )
				return false;
			if ( !control.BeginDrag( this ) )
				return false;
			this.sourcePane = this.dragPane = pane;
			this.dragPaneControl = control;
			foreach ( DockableControlPane controlPane in pane.Manager.ControlPanes )
			{
				if ( controlPane.IsActive )
					this.activePaneBeforeDrag = controlPane;
			}
			this.hotMousePos = new Point( e.X, e.Y );
			this.mouseDownPoint = control.PointToScreen( this.hotMousePos );
			this.dragDropState = DragState.DragPending;
			control.ScheduleCaptureMouse();
			return true;
		}

		internal bool TryBeginPaneDrag( UIElement element, MouseEventArgs e )
		{
			return this.PerformMouseDown( element, e );
		}

		// Cancels the drag.
		internal void om()
		{
			if ( this.dragForm != null )
				this.dragForm.Hide();
			if ( this.dragPaneControl != null )
				this.dragPaneControl.ReleaseCapture();
			this.dragDropState = DragState.None;
			this.sourcePane = this.dragPane = null;
			this.dragPaneControl = null;
			this.bControlKeyDown = false;
		}

		// Escape cancels the drag; the Ctrl key's state is kept.
		internal void OnKeyDown( KeyEventArgs e )
		{
			if ( e.KeyCode == Keys.Escape )
			{
				this.om();
				e.Handled = true;
			}
			else if ( e.KeyCode == Keys.ControlKey )
				this.bControlKeyDown = true;
		}

		internal void OnKeyUp( KeyEventArgs e )
		{
			if ( e.KeyCode == Keys.ControlKey )
				this.bControlKeyDown = false;
		}

		internal void op( KeyEventArgs e )
		{
			this.OnKeyDown( e );
		}

		internal void oq( KeyEventArgs e )
		{
			this.OnKeyUp( e );
		}

		internal void os( EventArgs e )
		{
			this.om();
		}

		// Another button pressed during a drag ends it.
		internal void ot( MouseEventArgs e )
		{
			if ( e.Button != MouseButtons.Left )
				this.om();
		}

		// Past the system drag distance a pending drag starts; the outline follows the pointer.
		internal void ou( MouseEventArgs e )
		{
			Point screen = this.dragPaneControl.PointToScreen( new Point( e.X, e.Y ) );
			if ( this.IsDragPending )
			{
				Size drag = SystemInformation.DragSize;
				if ( Math.Abs( screen.X - this.mouseDownPoint.X ) <= drag.Width / 2 && Math.Abs( screen.Y - this.mouseDownPoint.Y ) <= drag.Height / 2 )
					return;
				this.dragDropState = DragState.Dragging;
				Size size = this.dragPane.ContainingControl != null ? this.dragPane.ContainingControl.Size : this.dragPane.Size;
				if ( size.Width > 0 )
					this.hotMousePosWdithRatio = (decimal)this.hotMousePos.X / size.Width;
				if ( size.Height > 0 )
					this.hotMousePosHeightRatio = (decimal)this.hotMousePos.Y / size.Height;
				this.dropHandler = new DropLocationCalculator( this.dragPane, this.hotMousePosWdithRatio, this.hotMousePosHeightRatio );
				this.DragForm.Size = size;
				this.DragForm.Show();
			}
			if ( this.IsDragging )
				this.DragForm.Location = new Point( screen.X - this.hotMousePos.X, screen.Y - this.hotMousePos.Y );
		}

		// A press released where it was is a click: the pane is activated.
		private void EndPendingDrag()
		{
			DockablePaneBase pane = this.sourcePane;
			this.om();
			if ( pane != null )
				pane.Activate();
		}

		// Releasing a dragged pane floats its dock area where the outline was.
		internal void ov( MouseEventArgs e )
		{
			if ( !this.IsDragging )
			{
				this.EndPendingDrag();
				return;
			}
			CancelEventArgs dropping = new CancelEventArgs();
			if ( this.Dropping != null )
				this.Dropping( this, dropping );
			DockablePaneBase pane = this.dragPane;
			Point location = this.DragForm.Location;
			this.om();
			if ( dropping.Cancel || pane.DockAreaPane == null )
				return;
			pane.DockAreaPane.FloatingLocation = location;
			if ( pane.DockedState == DockedState.Docked )
				pane.ToggleDockState();
			if ( this.Dropped != null )
				this.Dropped( this, EventArgs.Empty );
		}

		internal void ow()
		{
			if ( this.IsDragPending )
				this.EndPendingDrag();
		}

		private void ApplyVisualStyleToWindow()
		{
			this.dragForm.BackColor = this.windowBorderColor;
			this.dragForm.Opacity = this.CanDragLayeredWindow ? this.windowOpacity : 1.0;
		}
	}

	internal partial class DragWindow
	{
		internal void SetupDragForm()
		{
			this.TopMost = true;
			this.MinimumSize = Size.Empty;
			this.Paint += delegate( object sender, PaintEventArgs e )
			{
				ControlPaint.DrawBorder( e.Graphics, this.ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid );
			};
		}
	}

	internal partial class WindowResizeState
	{
		// Starts a resize from the edge or corner under the point, kept within the sizes.
		internal bool BeginResize( Point screenPoint, ResizeArea area, Size minimum, Size maximum )
		{
			if ( area == ResizeArea.None )
				return false;
			this.resizeLocation = area;
			this.startPoint = this.resizePoint = screenPoint;
			this.oldFrame = this.resizeFrame = this.frm.Bounds;
			this.minimumWindowTrackSize = minimum;
			this.maximumWindowTrackSize = maximum;
			this.isSizing = true;
			return true;
		}

		// Follows the pointer: the frame is moved with it, the form too when full-window drag is on.
		internal void SetResizeCursor( Point screenPoint )
		{
			if ( !this.isSizing )
				return;
			this.resizePoint = screenPoint;
			this.resizeFrame = this.FrameAt( screenPoint );
			if ( this.dragRectangle )
				this.frm.Bounds = this.resizeFrame;
		}

		internal void Resize( Point screenPoint, bool cancel )
		{
			if ( !this.isSizing )
				return;
			this.isSizing = false;
			this.frm.Bounds = cancel ? this.oldFrame : this.FrameAt( screenPoint );
		}

		private Rectangle FrameAt( Point point )
		{
			int dx = point.X - this.startPoint.X, dy = point.Y - this.startPoint.Y;
			int left = this.oldFrame.Left, top = this.oldFrame.Top, right = this.oldFrame.Right, bottom = this.oldFrame.Bottom;
			string area = this.resizeLocation.ToString();
			if ( area.Contains( "West" ) ) left += dx;
			if ( area.Contains( "East" ) ) right += dx;
			if ( area.Contains( "North" ) ) top += dy;
			if ( area.StartsWith( "South" ) ) bottom += dy;
			int width = Math.Max( this.minimumWindowTrackSize.Width, Math.Min( this.maximumWindowTrackSize.Width, right - left ) );
			int height = Math.Max( this.minimumWindowTrackSize.Height, Math.Min( this.maximumWindowTrackSize.Height, bottom - top ) );
			if ( area.Contains( "West" ) ) left = right - width;
			if ( area.Contains( "North" ) ) top = bottom - height;
			return new Rectangle( left, top, width, height );
		}
	}

	internal partial class PaneSearch
	{
		private Point point;

		// The innermost element of the docking controls under the screen point, and its pane.
		internal UIElement Search( Point screenPoint )
		{
			this.point = screenPoint;
			this.element = null;
			this.pane = this.matchedPane = null;
			this.manager.FindPane( this.FindPaneHandler );
			this.pane = this.matchedPane;
			if ( this.element != null )
				return this.element;
			List<Control> others = new List<Control>();
			if ( this.includeUnpinnedTabAreas )
				others.AddRange( this.manager.UnpinnedTabAreas );
			if ( this.includeAutoHideControl && this.manager.FlyoutPane != null )
				others.Add( this.manager.AutoHideControl );
			foreach ( Control control in others )
			{
				if ( this.Hit( control ) )
				{
					if ( control is AutoHideControl )
						this.controlAutoHideControl = control;
					this.pane = this.element.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase;
					break;
				}
			}
			return this.element;
		}

		private bool FindPaneProc( DockablePaneBase pane )
		{
			if ( !this.includeControlPanes && pane is DockableControlPane )
				return false;
			if ( !this.includeFloatingPanes && pane.DockedState == DockedState.Floating )
				return false;
			if ( !this.Hit( pane.ContainingControl ) )
				return false;
			this.matchedPane = this.element.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase ?? pane;
			return true;
		}

		// A dock area's hit on a window's place is left to the window's own pane.
		private bool Hit( Control control )
		{
			IUltraControlElement owner = control as IUltraControlElement;
			if ( owner == null || !control.Visible || owner.MainUIElement == null || !control.RectangleToScreen( control.ClientRectangle ).Contains( this.point ) )
				return false;
			UIElement hit = owner.MainUIElement.ElementFromPoint( control.PointToClient( this.point ) );
			if ( hit == null || ( hit is DockableWindowPlaceholderUIElement && this.includeControlPanes ) )
				return false;
			this.element = hit;
			return true;
		}
	}

	public partial class AutoHideControl
	{
		// The unpinned tab under the pointer keeps its flyout open.
		internal void AutoHideTabMouseEnter( DockableControlPane pane )
		{
			this.SetLastPane( pane );
		}

		internal void AutoHideTabMouseLeave( DockableControlPane pane )
		{
			this.ClearLastPane( pane );
		}

		// Readies the slide: the flyout pane's window is fixed at its full size on the far edge, and
		// each tick of the animation moves the flyout's edge by a step of its size.
		private void LockControlPaneDockLocation()
		{
			if ( this.flyoutPane == null || this.flyoutPane.Container == null )
				return;
			this.animationTicks = 15;
			this.lastSize = new Size( this.flyoutSize.Width / this.SHOW_SECOND_STEP, this.flyoutSize.Height / this.SHOW_SECOND_STEP );
			Control window = this.flyoutPane.Container;
			int bar = this.Manager.SplitterBarWidth;
			Size size = this.IsVertical ? new Size( this.flyoutSize.Width - bar, this.Height ) : new Size( this.Width, this.flyoutSize.Height - bar );
			window.Dock = DockStyle.None;
			switch ( this.DockLocation )
			{
				case DockStyle.Left:
					window.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
					window.Bounds = new Rectangle( this.Width - bar - size.Width, 0, size.Width, size.Height );
					break;
				case DockStyle.Top:
					window.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Bottom;
					window.Bounds = new Rectangle( 0, this.Height - bar - size.Height, size.Width, size.Height );
					break;
				case DockStyle.Right:
					window.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
					window.Bounds = new Rectangle( bar, 0, size.Width, size.Height );
					break;
				default:
					window.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top;
					window.Bounds = new Rectangle( 0, bar, size.Width, size.Height );
					break;
			}
		}
	}
}
