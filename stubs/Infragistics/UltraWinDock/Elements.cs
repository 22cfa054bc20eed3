// Stands in for the dock manager's dockable window and the UI elements 003 lays its panes out with:
// a docked area's root element, the pane element (caption over content), the placeholder that puts
// a pane's window in place, the tab strip of a tab group, splitter bars and caption buttons.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinDock.AutoHide;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{
	// The control that shows one control pane: its caption and, below it, the pane's control.
	[ToolboxItem( false )]
	public class DockableWindow : DockControlBase
	{
		private DockableControlPane controlPane;
		private DockableWindowUIElement controlUIElement;

		public DockableWindow()
		{
			this.SetStyle( ControlStyles.Selectable, false );
		}

		[Browsable( false )]
		public DockableControlPane ControlPane
		{
			get { return this.controlPane; }
			internal set
			{
				this.controlPane = value;
				if ( this.controlUIElement != null )
					this.controlUIElement.DirtyChildElements( true );
			}
		}

		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				UltraDockManager manager = this.Owner as UltraDockManager;
				if ( manager == null || manager.IsUnhooking || this.Disposing )
					return null;
				if ( this.controlUIElement == null )
					this.controlUIElement = new DockableWindowUIElement( this, manager );
				return this.controlUIElement;
			}
		}
	}

	public class DockableWindowUIElement : ControlUIElementBase
	{
		public DockableWindowUIElement( DockableWindow window, UltraDockManager manager ) : base( window, manager )
		{
		}

		protected override void PositionChildElements()
		{
			UIElementsCollection old = this.ChildElements;
			this.childElementsCollection = null;
			DockableControlPane pane = ( (DockableWindow)this.Control ).ControlPane;
			if ( pane == null )
				return;
			PaneUIElement element = UIElement.ExtractExistingElement( old, typeof( PaneUIElement ), true ) as PaneUIElement ?? new PaneUIElement( this );
			element.Pane = pane;
			element.Rect = this.RectInsideBorders;
			element.DirtyChildElements( false );
			this.ChildElements.Add( element );
		}
	}

	// The root element of a docked area: the area's pane in the display rectangle, a splitter bar
	// in the strip the area keeps on its inner side.
	public class WindowDockingAreaUIElement : ControlUIElementBase
	{
		private DockAreaPane pane;

		public WindowDockingAreaUIElement( WindowDockingArea area, UltraDockManager manager ) : base( area, manager )
		{
		}

		public void SetDockAreaPane( DockAreaPane pane )
		{
			this.pane = pane;
			this.DirtyChildElements( true );
		}

		protected override void PositionChildElements()
		{
			UIElementsCollection old = this.ChildElements;
			this.childElementsCollection = null;
			if ( this.pane == null || this.pane.Manager == null )
				return;
			Rectangle display = this.Control.DisplayRectangle;
			PaneUIElement element = UIElement.ExtractExistingElement( old, typeof( PaneUIElement ), true ) as PaneUIElement ?? new PaneUIElement( this );
			element.Pane = this.pane;
			element.Rect = display;
			element.DirtyChildElements( false );
			this.ChildElements.Add( element );
			Rectangle client = this.Control.ClientRectangle;
			Rectangle bar = Rectangle.Empty;
			switch ( this.Control.Dock )
			{
				case DockStyle.Left: bar = new Rectangle( display.Right, 0, client.Right - display.Right, client.Height ); break;
				case DockStyle.Right: bar = new Rectangle( 0, 0, display.Left, client.Height ); break;
				case DockStyle.Top: bar = new Rectangle( 0, display.Bottom, client.Width, client.Bottom - display.Bottom ); break;
				case DockStyle.Bottom: bar = new Rectangle( 0, 0, client.Width, display.Top ); break;
			}
			if ( bar.Width <= 0 || bar.Height <= 0 )
				return;
			bool vertical = this.Control.Dock == DockStyle.Left || this.Control.Dock == DockStyle.Right;
			PaneSplitterUIElement splitter = UIElement.ExtractExistingElement( old, typeof( PaneSplitterUIElement ), true ) as PaneSplitterUIElement;
			if ( splitter == null || splitter.IsVerticalSplitterBar != vertical )
				splitter = new PaneSplitterUIElement( this, vertical, this.pane, null );
			else
				splitter.ChangePanes( this.pane, null );
			splitter.Rect = bar;
			this.ChildElements.Add( splitter );
		}
	}

	// A pane: its caption when it shows one, and its content area below.
	public class PaneUIElement : UIElement
	{
		private DockablePaneBase pane;

		public PaneUIElement( UIElement parent ) : base( parent )
		{
		}

		public DockablePaneBase Pane
		{
			get { return this.pane; }
			set
			{
				this.pane = value;
				this.PrimaryContext = value;
			}
		}

		protected override void PositionChildElements()
		{
			UIElementsCollection old = this.ChildElements;
			this.childElementsCollection = null;
			if ( this.pane == null )
				return;
			Rectangle rect = this.RectInsideBorders;
			if ( this.pane is DockableControlPane && this.pane.SettingsResolved.ShowCaption == DefaultableBoolean.True )
			{
				int height = Math.Min( rect.Height, ( this.Control != null ? this.Control.Font.Height : Control.DefaultFont.Height ) + 6 );
				PaneCaptionUIElement caption = UIElement.ExtractExistingElement( old, typeof( PaneCaptionUIElement ), true ) as PaneCaptionUIElement ?? new PaneCaptionUIElement( this );
				caption.Rect = new Rectangle( rect.X, rect.Y, rect.Width, height );
				caption.DirtyChildElements( false );
				this.ChildElements.Add( caption );
				rect.Y += height;
				rect.Height -= height;
			}
			PaneControlAreaUIElement area = UIElement.ExtractExistingElement( old, typeof( PaneControlAreaUIElement ), true ) as PaneControlAreaUIElement ?? new PaneControlAreaUIElement( this );
			area.Rect = rect;
			area.DirtyChildElements( false );
			this.ChildElements.Add( area );
		}
	}

	// Where a control pane's window goes: setting the rectangle puts the window there.
	public class DockableWindowPlaceholderUIElement : UIElement
	{
		private DockableControlPane pane;

		public DockableWindowPlaceholderUIElement( DockableControlPane pane, PaneControlAreaUIElement parent ) : base( parent )
		{
			this.DockableWindow = pane;
		}

		public DockableControlPane DockableWindow
		{
			get { return this.pane; }
			set
			{
				this.pane = value;
				this.PrimaryContext = value;
			}
		}

		public override Rectangle Rect
		{
			get { return base.Rect; }
			set
			{
				base.Rect = value;
				DockableWindow window = this.pane != null ? this.pane.Container : null;
				Control control = this.Control;
				if ( window == null || control == null || this.pane.Manager == null )
					return;
				this.pane.Manager.SetControlParent( window, control );
				window.Bounds = value;
				window.Visible = true;
			}
		}
	}

	// The strip of a tab group's or an unpinned group's tabs.
	public class TabGroupUIElement : UIElement
	{
		private TabInfo tabInfo;

		public TabGroupUIElement( UIElement parent, TabInfo tabInfo ) : base( parent )
		{
			this.TabInfo = tabInfo;
		}

		public TabInfo TabInfo
		{
			get { return this.tabInfo; }
			set
			{
				this.tabInfo = value;
				this.PrimaryContext = value;
				this.DirtyChildElements( false );
			}
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.tabInfo.ResolveTabItemAreaAppearance( ref appearance, ref requestedProps );
			base.InitAppearance( ref appearance, ref requestedProps );
		}

		protected override void PositionChildElements()
		{
			UIElementsCollection old = this.ChildElements;
			this.childElementsCollection = null;
			if ( this.tabInfo.AssociatedControl == null )
				this.tabInfo.AssociatedControl = this.Control;
			System.Collections.Hashtable rects = this.tabInfo.GetTabRects( this.RectInsideBorders );
			foreach ( TabItemBase tab in this.tabInfo.Tabs )
			{
				if ( !rects.ContainsKey( tab ) )
					continue;
				TabItemUIElement element = UIElement.ExtractExistingElement( old, typeof( TabItemUIElement ), true ) as TabItemUIElement ?? new TabItemUIElement( this, tab );
				element.Tab = tab;
				element.Rect = (Rectangle)rects[tab];
				this.ChildElements.Add( element );
			}
		}
	}

	// The bar between two panes of a split group, or on the inner side of a docked area.
	public class PaneSplitterUIElement : PaneSplitterUIElementBase
	{
		private DockablePaneBase leading, trailing;

		public PaneSplitterUIElement( UIElement parent, bool vertical, DockablePaneBase leading, DockablePaneBase trailing ) : base( parent, vertical )
		{
			this.ChangePanes( leading, trailing );
		}

		public void ChangePanes( DockablePaneBase leading, DockablePaneBase trailing )
		{
			this.leading = leading;
			this.trailing = trailing;
		}

		protected override DockablePaneBase[] Panes
		{
			get { return this.trailing == null ? new DockablePaneBase[] { this.leading } : new DockablePaneBase[] { this.leading, this.trailing }; }
		}

		// A docked area's bar may move as far as the free part of the host.
		public override void GetAdjustmentRange( Point point, out UIElementAdjustmentRangeParams range )
		{
			base.GetAdjustmentRange( point, out range );
			DockAreaPane area = this.leading as DockAreaPane;
			if ( this.trailing != null || area == null || area.Manager == null )
				return;
			Rectangle free = area.Manager.InnerDockAreaBounds;
			Size size = area.Size;
			switch ( area.DockedLocation )
			{
				case DockedLocation.DockedLeft: range.maxDeltaLeft = -size.Width; range.maxDeltaRight = free.Width; break;
				case DockedLocation.DockedRight: range.maxDeltaLeft = -free.Width; range.maxDeltaRight = size.Width; break;
				case DockedLocation.DockedTop: range.maxDeltaUp = -size.Height; range.maxDeltaDown = free.Height; break;
				case DockedLocation.DockedBottom: range.maxDeltaUp = -free.Height; range.maxDeltaDown = size.Height; break;
			}
		}

		// The leading pane grows by the move and the trailing one shrinks; a docked area grows inwards.
		public override void ApplyAdjustment( Point delta )
		{
			int move = this.IsVerticalSplitterBar ? delta.X : delta.Y;
			Size size = this.leading.Size;
			DockAreaPane area = this.leading as DockAreaPane;
			if ( this.trailing == null && area != null )
			{
				if ( area.DockedLocation == DockedLocation.DockedRight || area.DockedLocation == DockedLocation.DockedBottom )
					move = -move;
				this.leading.Size = this.IsVerticalSplitterBar ? new Size( Math.Max( 0, size.Width + move ), size.Height ) : new Size( size.Width, Math.Max( 0, size.Height + move ) );
			}
			else if ( this.trailing != null )
			{
				Size other = this.trailing.Size;
				if ( this.IsVerticalSplitterBar )
				{
					this.leading.Size = new Size( size.Width + move, size.Height );
					this.trailing.Size = new Size( other.Width - move, other.Height );
				}
				else
				{
					this.leading.Size = new Size( size.Width, size.Height + move );
					this.trailing.Size = new Size( other.Width, other.Height - move );
				}
			}
			base.ApplyAdjustment( delta );
		}
	}
}

namespace Infragistics.Win.UltraWinDock.AutoHide
{
	// A close, pin, maximize or minimize button in a pane's caption.
	public class PaneCaptionButtonUIElement : UIElement
	{
		private PaneButton paneButton;
		private bool hot;

		public PaneCaptionButtonUIElement( PaneCaptionUIElement parent ) : base( parent )
		{
		}

		public PaneButton PaneButton
		{
			get { return this.paneButton; }
			set { this.paneButton = value; }
		}

		public void InvalidateItemAllState()
		{
			this.hot = false;
			this.Invalidate();
		}

		private DockablePaneBase Pane { get { return this.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase; } }

		public override UIElementBorderStyle BorderStyle { get { return this.hot ? UIElementBorderStyle.Solid : UIElementBorderStyle.None; } }

		protected override void OnMouseEnter() { this.hot = true; this.Invalidate(); }

		protected override void OnMouseLeave() { this.hot = false; this.Invalidate(); }

		protected override void OnClick()
		{
			DockablePaneBase pane = this.Pane;
			if ( pane != null && pane.Manager != null )
				pane.Manager.PerformPaneButton( pane, this.paneButton );
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Rectangle r = this.RectInsideBorders;
			r.Inflate( -3, -3 );
			if ( r.Width <= 0 || r.Height <= 0 )
				return;
			Color color = drawParams.AppearanceData.ForeColor.IsEmpty ? SystemColors.ControlText : drawParams.AppearanceData.ForeColor;
			using ( Pen pen = new Pen( color ) )
			{
				Graphics g = drawParams.Graphics;
				switch ( this.paneButton )
				{
					case PaneButton.Close:
						g.DrawLine( pen, r.Left, r.Top, r.Right, r.Bottom );
						g.DrawLine( pen, r.Left, r.Bottom, r.Right, r.Top );
						break;
					case PaneButton.Pin:
						g.DrawRectangle( pen, r.Left + r.Width / 4, r.Top, r.Width / 2, r.Height / 2 );
						g.DrawLine( pen, r.Left, r.Top + r.Height / 2, r.Right, r.Top + r.Height / 2 );
						g.DrawLine( pen, r.Left + r.Width / 2, r.Top + r.Height / 2, r.Left + r.Width / 2, r.Bottom );
						break;
					case PaneButton.Maximize:
						g.DrawRectangle( pen, r );
						break;
					default:
						g.DrawLine( pen, r.Left, r.Bottom, r.Right, r.Bottom );
						break;
				}
			}
		}
	}
}
