// Stands in for the toolbars' dock area control and the elements the fragments' toolbar and menu
// elements build: the dock area element, tool buttons, grab handle, separators, arrow, checkmark
// and menu image area.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
	public interface IPopupElement
	{
		void ShowDropdown( bool lostFocus );
	}

	public interface IProvideToolElementResizeInfo
	{
		bool CanResizeWidth { get; }
		bool CanResizeHeight { get; }
	}

	// One side of the manager's container (or a floating window) where toolbars dock.
	[ToolboxItem( false )]
	public class UltraToolbarsDockArea : UltraControlBase
	{
		private UltraToolbarsManager manager;
		private DockedPosition dockedPosition = DockedPosition.Top;
		private UltraToolbarsDockAreaUIElement element;

		public UltraToolbarsDockArea()
		{
			this.Dock = DockStyle.Top;
			this.Size = Size.Empty;
		}

		public UltraToolbarsManager ToolbarsManager
		{
			get { return this.manager; }
			set
			{
				if ( this.manager == value )
					return;
				if ( this.manager != null )
					this.manager.UnregisterDockArea( this );
				this.manager = value;
				if ( value != null )
					value.RegisterDockArea( this );
				this.UpdateLayout();
			}
		}

		public DockedPosition DockedPosition
		{
			get { return this.dockedPosition; }
			set
			{
				this.dockedPosition = value;
				switch ( value )
				{
					case DockedPosition.Top: this.Dock = DockStyle.Top; break;
					case DockedPosition.Bottom: this.Dock = DockStyle.Bottom; break;
					case DockedPosition.Left: this.Dock = DockStyle.Left; break;
					case DockedPosition.Right: this.Dock = DockStyle.Right; break;
					default: this.Dock = DockStyle.Fill; break;
				}
				this.UpdateLayout();
			}
		}

		public bool IsVertical
		{
			get { return this.dockedPosition == DockedPosition.Left || this.dockedPosition == DockedPosition.Right; }
		}

		internal bool IsPopupArea { get; set; }

		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				if ( this.element == null )
					this.element = new UltraToolbarsDockAreaUIElement( this );
				return this.element;
			}
		}

		internal UltraToolbar[] Toolbars
		{
			get { return this.manager == null ? new UltraToolbar[0] : this.manager.GetToolbarsIn( this ); }
		}

		// Sizes the area to the toolbars it holds and lays them out again.
		internal void UpdateLayout()
		{
			if ( this.dockedPosition != DockedPosition.Floating )
			{
				int thickness = 0;
				foreach ( UltraToolbar toolbar in this.Toolbars )
				{
					Size size = toolbar.GetSizeOfElements( Size.Empty, Size.Empty ).Size;
					thickness += this.IsVertical ? size.Width : size.Height;
				}
				if ( this.IsVertical )
					this.Width = thickness;
				else
					this.Height = thickness;
			}
			this.ControlUIElement.DirtyChildElements();
		}

		protected override void Dispose( bool disposing )
		{
			if ( disposing && this.manager != null )
				this.manager.UnregisterDockArea( this );
			base.Dispose( disposing );
		}
	}

	// The root element of a dock area: one toolbar element per row (or column).
	public class UltraToolbarsDockAreaUIElement : ControlUIElementBase
	{
		private UltraToolbar anchoringToolbar;

		internal UltraToolbarsDockAreaUIElement( UltraToolbarsDockArea dockArea ) : base( dockArea, dockArea )
		{
		}

		internal UltraToolbarsDockArea DockArea { get { return (UltraToolbarsDockArea)this.Control; } }

		internal bool IsPopupArea { get { return this.DockArea.IsPopupArea; } }

		// The toolbar a drag started from.
		internal void SetAnchoringDockArea( UltraToolbar toolbar )
		{
			this.anchoringToolbar = toolbar;
		}

		protected override void PositionChildElements()
		{
			UltraToolbarsDockArea area = this.DockArea;
			UIElementsCollection old = this.ChildElements;
			this.childElementsCollection = null;
			Rectangle rect = this.RectInsideBorders;
			int offset = 0;
			// Each toolbar gets a row (or column) of its own, stacked by offset. The library
			// instead lets several toolbars share one row through their DockedRow and DockedColumn
			// settings.
			foreach ( UltraToolbar toolbar in area.Toolbars )
			{
				ToolbarUIElement element = null;
				for ( int i = 0; i < old.Count; i++ )
				{
					ToolbarUIElement candidate = old[i] as ToolbarUIElement;
					if ( candidate != null && candidate.Toolbar == toolbar )
					{
						element = candidate;
						old.RemoveAt( i );
						break;
					}
				}
				if ( element == null )
					element = new ToolbarUIElement( this, toolbar, area );
				Size size = toolbar.GetSizeOfElements( Size.Empty, Size.Empty ).Size;
				bool fill = toolbar.SettingsResolved.FillEntireRowResolved || area.DockedPosition == DockedPosition.Floating;
				if ( area.DockedPosition == DockedPosition.Floating )
					element.Rect = rect;
				else if ( area.IsVertical )
					element.Rect = new Rectangle( rect.X + offset, rect.Y, size.Width, fill ? rect.Height : Math.Min( size.Height, rect.Height ) );
				else
					element.Rect = new Rectangle( rect.X, rect.Y + offset, fill ? rect.Width : Math.Min( size.Width, rect.Width ), size.Height );
				element.DirtyChildElements( false );
				offset += area.IsVertical ? size.Width : size.Height;
				this.ChildElements.Add( element );
			}
			foreach ( UIElement element in old )
				element.Dispose();
		}

		protected override bool OnMouseUp( MouseEventArgs e )
		{
			UltraToolbarsManager manager = this.DockArea.ToolbarsManager;
			if ( manager == null )
				return false;
			Point screen = this.Control.PointToScreen( new Point( e.X, e.Y ) );
			if ( ( e.Button & MouseButtons.Right ) != 0 )
			{
				manager.ShowToolbarList( this.Control, new Point( e.X, e.Y ) );
				return true;
			}
			if ( this.anchoringToolbar != null )
			{
				this.anchoringToolbar = null;
				manager.EndToolbarDrag( screen );
				return true;
			}
			return false;
		}
	}

	// A tool on a toolbar: a button, or the title of a popup menu.
	public class ToolUIElement : UIElement
	{
		internal ToolUIElement( UIElement parent, ToolBase tool ) : base( parent )
		{
			this.PrimaryContext = tool;
		}

		public ToolBase Tool { get { return (ToolBase)this.PrimaryContext; } }

		private UltraToolbarsManager Manager { get { return this.Tool.ToolbarsManager; } }

		private bool IsMenuOpen
		{
			get { return this.Tool.PopupTool != null && this.Tool.PopupTool.MenuAgent.IsOpen; }
		}

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				if ( !this.Enabled )
					return UIElementBorderStyle.None;
				if ( this.Tool.IsPressed || this.IsMenuOpen )
					return UIElementBorderStyle.InsetSoft;
				if ( this.Tool.DrawAsActive )
					return this.Manager != null && this.Manager.Style != ToolbarStyle.Office2000 ? UIElementBorderStyle.Solid : UIElementBorderStyle.RaisedSoft;
				return UIElementBorderStyle.None;
			}
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.Tool.SharedProps.HasAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.Tool.SharedProps.Appearance.Data, ref requestedProps );
			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 )
			{
				appearance.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
			if ( this.Manager != null && this.Manager.Style != ToolbarStyle.Office2000 && this.Tool.DrawAsActive && this.Enabled
				&& ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
			{
				appearance.BackColor = XPItemColor.HighlightStateToolPressed;
				appearance.BorderColor = SystemColors.Highlight;
				requestedProps &= ~( AppearancePropFlags.BackColor | AppearancePropFlags.BorderColor );
			}
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Rectangle rect = this.RectInsideBorders;
			Image image = this.Tool.Image;
			if ( image != null )
			{
				// Every tool image is drawn at a fixed 16 by 16 pixels. The library sizes tool
				// images by the manager's ImageSizeSmall and ImageSizeLarge settings.
				Rectangle imageRect = new Rectangle( rect.X + 2, rect.Y + ( rect.Height - 16 ) / 2, 16, 16 );
				if ( this.Enabled )
					drawParams.Graphics.DrawImage( image, imageRect );
				else
					ControlPaint.DrawImageDisabled( drawParams.Graphics, image, imageRect.X, imageRect.Y, SystemColors.Control );
				rect.X += 18;
				rect.Width -= 18;
			}
			Color color = this.Enabled ? drawParams.AppearanceData.GetForeColor( true ) : SystemColors.GrayText;
			TextRenderer.DrawText( drawParams.Graphics, this.Tool.SharedProps.Caption, this.Tool.Font, rect, color,
				TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine );
		}

		protected override void OnMouseEnter()
		{
			UltraToolbarsManager manager = this.Manager;
			this.Tool.DrawAsActive = true;
			this.Invalidate();
			if ( manager == null )
				return;
			Point point = this.Control.PointToClient( Control.MousePosition );
			manager.ShowToolTip( this.Control, this.Tool.SharedProps.ToolTipText, point );
			// With a menu of the toolbar open, pointing at another menu title opens that menu.
			if ( this.Enabled && this.Tool.PopupTool != null && manager.IsPopupOpen && !this.IsMenuOpen )
				this.ShowMenu();
		}

		protected override void OnMouseLeave()
		{
			this.Tool.DrawAsActive = false;
			this.Invalidate();
			if ( this.Manager != null )
				this.Manager.ShowToolTip( this.Control, null, Point.Empty );
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			if ( e.Button != MouseButtons.Left )
				return false;
			if ( !this.Enabled || this.Manager == null )
				return true;
			if ( this.Tool.PopupTool != null )
			{
				if ( this.IsMenuOpen )
					this.Manager.HidePopups( null, false, true );
				else
					this.ShowMenu();
				return true;
			}
			this.Manager.HidePopups( null, false, true );
			this.Tool.IsPressed = true;
			captureMouseForElement = this;
			this.Invalidate();
			return true;
		}

		protected override bool OnMouseUp( MouseEventArgs e )
		{
			if ( !this.Tool.IsPressed )
				return false;
			this.Tool.IsPressed = false;
			this.Invalidate();
			if ( e.Button == MouseButtons.Left && this.Rect.Contains( e.X, e.Y ) && this.Tool.EnabledResolved )
				this.Tool.OnClick();
			return true;
		}

		private void ShowMenu()
		{
			UltraToolbarsManager manager = this.Manager;
			manager.HidePopups( null, false, true );
			Rectangle exclusion = this.Control.RectangleToScreen( this.Rect );
			Point point;
			UltraToolbar toolbar = this.Tool.OwningToolbar;
			switch ( toolbar != null ? toolbar.DropDownLocation : ToolDropDownLocation.BelowLeftAligned )
			{
				case ToolDropDownLocation.AboveLeftAligned: point = new Point( exclusion.Left, exclusion.Top ); break;
				case ToolDropDownLocation.RightAlignedDown: point = new Point( exclusion.Right, exclusion.Top ); break;
				case ToolDropDownLocation.LeftAlignedDown: point = new Point( exclusion.Left, exclusion.Top ); break;
				default: point = new Point( exclusion.Left, exclusion.Bottom ); break;
			}
			this.Tool.PopupTool.MenuAgent.Show( point, toolbar != null ? toolbar.DropDownLocation : ToolDropDownLocation.BelowLeftAligned, null );
			this.Invalidate();
		}
	}

	// The handle at the start of a toolbar that drags it.
	public class GrabHandleUIElement : UIElement
	{
		private UltraToolbarsDockArea dockArea;

		internal GrabHandleUIElement( ToolbarUIElement parent, UltraToolbar toolbar, UltraToolbarsDockArea dockArea ) : base( parent )
		{
			this.dockArea = dockArea;
			this.PrimaryContext = toolbar;
		}

		internal void AssociateWithToolbar( UltraToolbar toolbar )
		{
			this.PrimaryContext = toolbar;
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			UltraToolbar toolbar = (UltraToolbar)this.PrimaryContext;
			Rectangle rect = this.Rect;
			bool xp = toolbar.SettingsResolved.GrabHandleStyleResolved == GrabHandleStyle.OfficeXP;
			if ( this.dockArea.IsVertical )
			{
				Rectangle bar = new Rectangle( rect.X, rect.Y + rect.Height / 2 - 1, rect.Width, 3 );
				if ( xp )
					ControlPaint.DrawGrid( drawParams.Graphics, bar, new Size( 2, 2 ), SystemColors.Control );
				else
					ControlPaint.DrawBorder3D( drawParams.Graphics, bar, Border3DStyle.RaisedInner );
			}
			else
			{
				Rectangle bar = new Rectangle( rect.X + rect.Width / 2 - 1, rect.Y, 3, rect.Height );
				if ( xp )
					ControlPaint.DrawGrid( drawParams.Graphics, bar, new Size( 2, 2 ), SystemColors.Control );
				else
					ControlPaint.DrawBorder3D( drawParams.Graphics, bar, Border3DStyle.RaisedInner );
			}
		}
	}

	// A line between rows or groups of tools.
	public class ToolSeparatorUIElement : UIElement
	{
		private bool vertical;

		internal ToolSeparatorUIElement( UIElement parent ) : base( parent )
		{
		}

		internal void Initialize( bool vertical, ToolbarStyle style )
		{
			this.vertical = vertical;
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Rectangle rect = this.Rect;
			if ( this.vertical )
				ControlPaint.DrawBorder3D( drawParams.Graphics, new Rectangle( rect.X + rect.Width / 2 - 1, rect.Y + 2, 2, rect.Height - 4 ), Border3DStyle.Etched, Border3DSide.Left );
			else
				ControlPaint.DrawBorder3D( drawParams.Graphics, new Rectangle( rect.X + 2, rect.Y + rect.Height / 2 - 1, rect.Width - 4, 2 ), Border3DStyle.Etched, Border3DSide.Top );
		}
	}

	// The place holder of a toolbar without tools while it is customized.
	public class EmptyToolbarToolUIElement : UIElement
	{
		internal EmptyToolbarToolUIElement( ToolbarUIElement parent, UltraToolbar toolbar ) : base( parent )
		{
			this.PrimaryContext = toolbar;
		}

		internal void ResetAssociatedTool( UltraToolbar toolbar )
		{
			this.PrimaryContext = toolbar;
		}

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.Dotted; } }
	}

	// The arrow of a submenu item.
	public class ArrowUIElement : UIElement
	{
		public enum ArrowOrientation { Up, Down, Left, Right }

		public enum ArrowSize { Small, Medium }

		private Bitmap image;

		internal ArrowUIElement( UIElement parent, UltraToolbarsManager manager, ArrowOrientation orientation, ArrowSize size ) : base( parent )
		{
			this.Initialize( orientation, size );
		}

		internal Image Image { get { return this.image; } }

		internal void Initialize( ArrowOrientation orientation, ArrowSize size )
		{
			int n = size == ArrowSize.Small ? 3 : 4;
			bool horizontal = orientation == ArrowOrientation.Left || orientation == ArrowOrientation.Right;
			if ( this.image != null )
				this.image.Dispose();
			this.image = horizontal ? new Bitmap( n, 2 * n - 1 ) : new Bitmap( 2 * n - 1, n );
			using ( Graphics g = Graphics.FromImage( this.image ) )
			{
				for ( int i = 0; i < n; i++ )
				{
					int line = orientation == ArrowOrientation.Right || orientation == ArrowOrientation.Down ? i : n - 1 - i;
					if ( horizontal )
						g.FillRectangle( Brushes.Black, line, i, 1, 2 * ( n - i ) - 1 );
					else
						g.FillRectangle( Brushes.Black, i, line, 2 * ( n - i ) - 1, 1 );
				}
			}
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			if ( this.Enabled )
				drawParams.Graphics.DrawImage( this.image, this.Rect.Location );
			else
				ControlPaint.DrawImageDisabled( drawParams.Graphics, this.image, this.Rect.X, this.Rect.Y, SystemColors.Menu );
		}

		protected override void OnDispose()
		{
			if ( this.image != null )
				this.image.Dispose();
			base.OnDispose();
		}
	}

	// The checkmark of a checked menu item.
	public class CheckMarkUIElement : UIElement
	{
		private bool active;

		internal CheckMarkUIElement( PopupMenuItemUIElement parent, UltraToolbarsManager manager ) : base( parent )
		{
		}

		internal void SetActiveState( bool active )
		{
			this.active = active;
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Rectangle rect = this.Rect;
			Size check = SystemInformation.MenuCheckSize;
			Rectangle glyph = new Rectangle( rect.X + ( rect.Width - check.Width ) / 2, rect.Y + ( rect.Height - check.Height ) / 2, check.Width, check.Height );
			ControlPaint.DrawMenuGlyph( drawParams.Graphics, glyph, MenuGlyph.Checkmark,
				this.active ? SystemColors.HighlightText : SystemColors.MenuText, Color.Transparent );
		}
	}

	// The image column of an Office2000 menu item.
	public class PopupMenuItemImageAreaUIElement : UIElement
	{
		internal PopupMenuItemImageAreaUIElement( PopupMenuItemUIElement parent ) : base( parent )
		{
		}

		private PopupMenuItem MenuItem { get { return ( (PopupMenuItemUIElement)this.Parent ).MenuItem; } }

		public override UIElementBorderStyle BorderStyle
		{
			get { return this.MenuItem.DrawAsPressed ? UIElementBorderStyle.InsetSoft : UIElementBorderStyle.None; }
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Image image = this.MenuItem.Tool != null ? this.MenuItem.Tool.Image : null;
			Rectangle rect = this.RectInsideBorders;
			if ( image != null )
				drawParams.Graphics.DrawImage( image, rect.X + ( rect.Width - 16 ) / 2, rect.Y + ( rect.Height - 16 ) / 2, 16, 16 );
			else if ( this.MenuItem.DrawAsPressed )
				ControlPaint.DrawMenuGlyph( drawParams.Graphics, rect, MenuGlyph.Checkmark );
		}
	}
}
