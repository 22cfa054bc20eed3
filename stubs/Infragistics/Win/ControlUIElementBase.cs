// Stands in for the suite's root element of a control: it paints the element tree into the
// control, routes the control's mouse messages to the element under the pointer (or the element
// holding the capture) and to the selection manager, and maps keys to actions.
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
	public interface IUltraControl
	{
		bool IsFlatMode { get; }
	}

	public interface IUltraControlElement
	{
		ControlUIElementBase MainUIElement { get; }
	}

	public abstract partial class ControlUIElementBase : UIElement
	{
		private Control control;
		private IUltraControl ultraControl;
		private UIElement captureElement;
		private UIElement mouseDownElement;
		private UIElement lastElementEntered;
		private ISelectionStrategy selectionStrategy;
		private ISelectableItem mouseDownItem;
		private Point mouseDownPoint;
		private bool dragging;

		protected ControlUIElementBase( Control control, IUltraControl ultraControl ) : this( control, ultraControl, false )
		{
		}

		// With hookEvents the element listens to the control's mouse events itself.
		protected ControlUIElementBase( Control control, IUltraControl ultraControl, bool hookEvents ) : base( null )
		{
			this.control = control;
			this.ultraControl = ultraControl;
			if ( hookEvents && control != null )
			{
				control.MouseDown += new MouseEventHandler( this.ProcessMouseDown );
				control.MouseMove += new MouseEventHandler( this.ProcessMouseMove );
				control.MouseUp += new MouseEventHandler( this.ProcessMouseUp );
				control.MouseLeave += new EventHandler( this.ProcessMouseLeave );
				control.MouseHover += new EventHandler( this.ProcessMouseHover );
				control.DoubleClick += new EventHandler( this.ProcessDoubleClick );
			}
		}

		public override Control Control { get { return this.control; } }

		public override ControlUIElementBase ControlElement { get { return this; } }

		public IUltraControl UltraControl { get { return this.ultraControl; } }

		public virtual bool IsPrint { get { return false; } }

		public bool HasCapture { get { return this.captureElement != null; } }

		public override bool Enabled
		{
			get { return base.Enabled && ( this.control == null || this.control.Enabled ); }
			set { base.Enabled = value; }
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.control == null )
				return;
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = this.control.BackColor;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 && !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = this.control.ForeColor;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
		}

		// Keeps the element the size of the control's client area.
		private void SyncRect()
		{
			if ( this.control != null && !this.IsPrint && this.Rect != this.control.ClientRectangle )
				this.Rect = this.control.ClientRectangle;
		}

		public override UIElement ElementFromPoint( Point point )
		{
			this.SyncRect();
			return base.ElementFromPoint( point );
		}

		public void Draw( Graphics graphics, Rectangle invalidRectangle )
		{
			this.Draw( graphics, invalidRectangle, false, false );
		}

		public virtual void Draw( Graphics graphics, Rectangle invalidRectangle, bool doubleBuffer, bool isAlphaBlendingSupported )
		{
			this.SyncRect();
			Rectangle rect = Rectangle.Intersect( this.Rect, invalidRectangle );
			if ( rect.Width <= 0 || rect.Height <= 0 )
				return;
			if ( !doubleBuffer )
			{
				this.DrawElement( graphics, invalidRectangle, isAlphaBlendingSupported );
				return;
			}
			using ( Bitmap buffer = new Bitmap( rect.Width, rect.Height ) )
			{
				using ( Graphics g = Graphics.FromImage( buffer ) )
				{
					g.TranslateTransform( -rect.X, -rect.Y );
					this.DrawElement( g, rect, isAlphaBlendingSupported );
				}
				graphics.DrawImageUnscaled( buffer, rect.X, rect.Y );
			}
		}

		#region Mouse routing

		protected virtual bool OnPreMouseDown( ref MouseMessageInfo msgInfo )
		{
			return false;
		}

		// The cursor for the element under the pointer: an adjustable area's, else the first one set.
		public Cursor CurrentCursor
		{
			get
			{
				if ( this.control == null )
					return null;
				Point point = this.control.PointToClient( Control.MousePosition );
				UIElement element = this.captureElement != null ? this.captureElement : this.ElementFromPoint( point );
				for ( UIElement e = element; e != null; e = e.Parent )
				{
					if ( e.Adjustable && e.PointInAdjustableArea( point ) )
					{
						Cursor adjustable = e.GetAdjustableCursor( point );
						if ( adjustable != null )
							return adjustable;
					}
					if ( e.Cursor != null )
						return e.Cursor;
				}
				return null;
			}
		}

		public void CaptureMouseForElement( UIElement element )
		{
			this.captureElement = element;
			if ( this.control != null && element != null )
				this.control.Capture = true;
		}

		public void TerminateCapture()
		{
			UIElement element = this.captureElement;
			this.captureElement = null;
			if ( this.control != null )
				this.control.Capture = false;
			if ( element != null )
				element.RouteCaptureAborted();
		}

		private static ISelectableItem SelectableItemFrom( UIElement element )
		{
			for ( UIElement e = element; e != null; e = e.Parent )
			{
				if ( e.SelectableItem != null )
					return e.SelectableItem;
			}
			return null;
		}

		private ISelectionManager SelectionManager
		{
			get
			{
				UltraControlBase ultra = this.control as UltraControlBase;
				if ( ultra != null )
					return ultra.GetSelectionManager();
				return this.control as ISelectionManager;
			}
		}

		public void ProcessMouseDown( object sender, MouseEventArgs e )
		{
			MouseMessageInfo msg = new MouseMessageInfo( e );
			if ( this.OnPreMouseDown( ref msg ) )
				return;
			Point point = new Point( e.X, e.Y );
			UIElement element = this.ElementFromPoint( point );
			this.mouseDownElement = element;
			this.mouseDownPoint = point;
			UIElement capture = null;
			bool handled = false;
			for ( UIElement e2 = element; e2 != null && !handled; e2 = e2.Parent )
				handled = e2.RouteMouseDown( e, e2.Adjustable && e2.PointInAdjustableArea( point ), ref capture );
			if ( capture != null )
				this.CaptureMouseForElement( capture );
			if ( handled || this.Disposed )
				return;
			ISelectableItem item = SelectableItemFrom( element );
			ISelectionManager manager = this.SelectionManager;
			if ( item != null && manager != null )
			{
				ISelectionStrategy strategy = manager.GetSelectionStrategy( item );
				if ( strategy != null && strategy.OnMouseDown( item, ref msg ) )
				{
					this.selectionStrategy = strategy;
					this.mouseDownItem = item;
					this.dragging = false;
				}
			}
		}

		public void ProcessMouseMove( object sender, MouseEventArgs e )
		{
			Point point = new Point( e.X, e.Y );
			if ( this.captureElement != null )
			{
				this.captureElement.RouteMouseMove( e );
				return;
			}
			UIElement element = this.ElementFromPoint( point );
			if ( element != this.lastElementEntered )
			{
				UIElement old = this.lastElementEntered;
				this.lastElementEntered = element;
				UltraControlBase ultra = this.control as UltraControlBase;
				if ( old != null && !old.Disposed )
				{
					old.RouteMouseLeave();
					if ( ultra != null )
						ultra.FireMouseLeaveElement( old );
				}
				if ( element != null )
				{
					element.RouteMouseEnter();
					if ( ultra != null )
						ultra.FireMouseEnterElement( element );
				}
			}
			if ( element != null )
				element.RouteMouseMove( e );
			if ( this.selectionStrategy != null && e.Button != MouseButtons.None )
			{
				MouseMessageInfo msg = new MouseMessageInfo( e );
				if ( !this.dragging && ( Math.Abs( point.X - this.mouseDownPoint.X ) > SystemInformation.DragSize.Width / 2
					|| Math.Abs( point.Y - this.mouseDownPoint.Y ) > SystemInformation.DragSize.Height / 2 ) )
				{
					this.dragging = true;
					if ( !this.selectionStrategy.OnDragStart( this.mouseDownItem, ref msg ) )
					{
						this.selectionStrategy = null;
						return;
					}
				}
				if ( this.dragging )
				{
					ISelectableItem item = SelectableItemFrom( element );
					ISelectionManager manager = this.SelectionManager;
					if ( item == null && manager != null )
						item = manager.ItemNearestPoint( point, this.mouseDownItem );
					this.selectionStrategy.OnMouseMove( item, ref msg );
				}
			}
		}

		public void ProcessMouseUp( object sender, MouseEventArgs e )
		{
			Point point = new Point( e.X, e.Y );
			UIElement target = this.captureElement;
			this.captureElement = null;
			if ( target != null && this.control != null )
				this.control.Capture = false;
			UIElement element = this.ElementFromPoint( point );
			if ( target == null )
				target = element;
			for ( UIElement e2 = target; e2 != null; e2 = e2.Parent )
			{
				if ( e2.RouteMouseUp( e ) )
					break;
			}
			if ( this.selectionStrategy != null )
			{
				ISelectionStrategy strategy = this.selectionStrategy;
				this.selectionStrategy = null;
				MouseMessageInfo msg = new MouseMessageInfo( e );
				strategy.OnMouseUp( SelectableItemFrom( element ), ref msg, this.dragging );
				this.dragging = false;
			}
			UIElement down = this.mouseDownElement;
			this.mouseDownElement = null;
			if ( down != null && down == element && e.Button == MouseButtons.Left && !down.Disposed && !( down is ButtonUIElementBase ) )
				down.RouteClick();
		}

		public void ProcessDoubleClick( object sender, EventArgs e )
		{
			if ( this.control == null )
				return;
			Point point = this.control.PointToClient( Control.MousePosition );
			UIElement element = this.ElementFromPoint( point );
			if ( element != null )
				element.RouteDoubleClick( element.Adjustable && element.PointInAdjustableArea( point ) );
		}

		public void ProcessMouseLeave( object sender, EventArgs e )
		{
			UIElement old = this.lastElementEntered;
			this.lastElementEntered = null;
			if ( old != null && !old.Disposed )
			{
				old.RouteMouseLeave();
				UltraControlBase ultra = this.control as UltraControlBase;
				if ( ultra != null )
					ultra.FireMouseLeaveElement( old );
			}
		}

		public void ProcessMouseHover( object sender, EventArgs e )
		{
			for ( UIElement element = this.lastElementEntered; element != null; element = element.Parent )
				element.RouteMouseHover();
		}

		#endregion

		#region Keys

		protected virtual KeyActionMappingsBase KeyActionMappings { get { return null; } }

		protected virtual long CurrentState { get { return 0; } }

		protected virtual bool PerformKeyAction( Enum actionCode, bool shiftKeyDown, bool ctlKeyDown )
		{
			return false;
		}

		// Performs, in order, each action the key is mapped to in the current state.
		public void ProcessKeyDown( Control control, KeyEventArgs e )
		{
			KeyActionMappingsBase mappings = this.KeyActionMappings;
			if ( mappings == null || e.Handled )
				return;
			mappings.VerifyMappingsAreLoaded();
			SpecialKeys special = KeyActionMappingsBase.SpecialKeysFrom( e.KeyData );
			for ( int i = 0; i < mappings.Count; i++ )
			{
				KeyActionMappingBase mapping = (KeyActionMappingBase)mappings.GetItem( i );
				if ( mapping.Matches( e.KeyCode, special, this.CurrentState )
					&& this.PerformKeyAction( mapping.ActionCode, e.Shift, e.Control ) )
					e.Handled = true;
			}
		}

		#endregion

		protected override void OnDispose()
		{
			this.captureElement = this.mouseDownElement = this.lastElementEntered = null;
			this.selectionStrategy = null;
			base.OnDispose();
		}
	}
}
