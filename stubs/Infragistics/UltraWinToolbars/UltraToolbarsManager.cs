// Stands in for the toolbars manager: the component that holds the tools and toolbars of a form
// or panel (DockWithinContainer), docks the toolbars in its four dock areas, drops down popup
// menus, raises ToolClick for clicks and shortcut keys, and asks BeforeToolbarListDropdown before
// it shows its list of toolbars.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinToolbars
{
	// Paddings and widths used to lay out toolbars and menu items.
	public class ToolbarsManagerMetrics
	{
		public int PaddingAroundMenuitem { get { return 1; } }
		public int MenuitemImagePaddingLeftRight { get { return 2; } }
		public int MenuitemTextPaddingLeft { get { return 6; } }
		public int MenuitemArrowAreaWidth { get { return 20; } }
		public int EditorLabelPadding { get { return 4; } }
	}

	// Where a dragged tool would be dropped while customizing.
	public class ToolDragPointInfo
	{
		public ToolBase VToolContainingInsertionPoint { get; set; }
		public bool DrawInsertionPointAtFarEnd { get; set; }
	}

	// Closes the open menus of a manager.
	public class PopupManager
	{
		private UltraToolbarsManager manager;

		internal PopupManager( UltraToolbarsManager manager )
		{
			this.manager = manager;
		}

		public void HidePopups()
		{
			this.manager.HidePopups( null, false, true );
		}
	}

	// Watches the application's input for a manager: a mouse press outside its menus closes them,
	// Escape closes the innermost one, and a tool's shortcut key invokes the tool.
	public class DropdownCloseupManager : IMessageFilter
	{
		private const int WM_KEYDOWN = 0x100, WM_KEYUP = 0x101, WM_SYSKEYDOWN = 0x104, WM_SYSKEYUP = 0x105;
		private const int WM_LBUTTONDOWN = 0x201, WM_RBUTTONDOWN = 0x204, WM_MBUTTONDOWN = 0x207, WM_NCLBUTTONDOWN = 0xA1;
		private UltraToolbarsManager manager;
		private PopupMenuAgent activeMenuAgent;
		private bool capturingSuspended;
		private Keys modifiers;

		internal DropdownCloseupManager( UltraToolbarsManager manager )
		{
			this.manager = manager;
		}

		public void SetActiveMenuAgent( PopupMenuAgent agent )
		{
			this.activeMenuAgent = agent;
		}

		// The next press does not close the menus (a menu item is reopening its submenu).
		public void SuspendCapturing()
		{
			this.capturingSuspended = true;
		}

		bool IMessageFilter.PreFilterMessage( ref Message m )
		{
			switch ( m.Msg )
			{
				case WM_KEYDOWN:
				case WM_SYSKEYDOWN:
				case WM_KEYUP:
				case WM_SYSKEYUP:
					return this.OnKey( m );
				case WM_LBUTTONDOWN:
				case WM_RBUTTONDOWN:
				case WM_MBUTTONDOWN:
				case WM_NCLBUTTONDOWN:
					this.OnMouseDown( m.HWnd );
					break;
			}
			return false;
		}

		private bool OnKey( Message m )
		{
			Keys key = (Keys)( (int)(long)m.WParam & 0xFFFF );
			bool down = m.Msg == WM_KEYDOWN || m.Msg == WM_SYSKEYDOWN;
			Keys modifier = key == Keys.ControlKey ? Keys.Control : key == Keys.ShiftKey ? Keys.Shift : key == Keys.Menu ? Keys.Alt : Keys.None;
			if ( modifier != Keys.None )
			{
				this.modifiers = down ? this.modifiers | modifier : this.modifiers & ~modifier;
				return false;
			}
			if ( !down || !this.manager.IsInputFor( Control.FromChildHandle( m.HWnd ) ) )
				return false;
			// Escape closes the menu the pointer last moved in, or else the innermost one.
			if ( key == Keys.Escape && this.manager.CurrentPopupControl != null )
			{
				if ( this.activeMenuAgent != null && this.activeMenuAgent.IsOpen )
					this.activeMenuAgent.Close();
				else
					this.manager.CloseInnermostPopup();
				return true;
			}
			return this.manager.ProcessShortcut( key | this.modifiers | Control.ModifierKeys );
		}

		private void OnMouseDown( IntPtr hwnd )
		{
			if ( this.capturingSuspended )
			{
				this.capturingSuspended = false;
				return;
			}
			if ( this.manager.CurrentPopupControl == null )
				return;
			Control control = Control.FromChildHandle( hwnd );
			// Presses on the menus and on the manager's own toolbars are handled by their elements.
			for ( Control c = control; c != null; c = c.Parent )
			{
				if ( c is PopupControlBase || ( c is UltraToolbarsDockArea && ( (UltraToolbarsDockArea)c ).ToolbarsManager == this.manager ) )
					return;
			}
			this.manager.HidePopups( null, false, true );
		}
	}

	[ToolboxItem( true )]
	public class UltraToolbarsManager : Component
	{
		private static readonly ToolbarsManagerMetrics metrics = new ToolbarsManagerMetrics();
		private ToolsCollection tools;
		private ToolbarsCollection toolbars;
		private ToolbarSettings toolbarSettings;
		private Control dockWithinContainer;
		private ArrayList dockAreas = new ArrayList();
		private Hashtable floatingWindows = new Hashtable();
		private ArrayList openPopups = new ArrayList();
		private DropdownCloseupManager closeupManager;
		private PopupManager popupManager;
		private ToolDragPointInfo toolDragPointInfo = new ToolDragPointInfo();
		private System.Windows.Forms.ToolTip toolTip;
		private UltraToolbar draggedToolbar;
		private Point dragOffset;
		private bool enabled = true;

		public event ToolClickEventHandler ToolClick;
		public event BeforeToolbarListDropdownEventHandler BeforeToolbarListDropdown;
		public event ToolbarModifiedEventHandler ToolbarModified;

		public UltraToolbarsManager()
		{
			this.tools = new ToolsCollection( this );
			this.toolbars = new ToolbarsCollection( this );
			this.closeupManager = new DropdownCloseupManager( this );
			this.popupManager = new PopupManager( this );
		}

		public UltraToolbarsManager( IContainer container ) : this()
		{
			if ( container != null )
				container.Add( this );
		}

		// The root tools; toolbars and menus hold instances with the same keys.
		public ToolsCollection Tools { get { return this.tools; } }

		public ToolbarsCollection Toolbars { get { return this.toolbars; } }

		public ToolbarSettings ToolbarSettings
		{
			get
			{
				if ( this.toolbarSettings == null )
					this.toolbarSettings = new ToolbarSettings();
				return this.toolbarSettings;
			}
		}

		// The form or panel whose edges the toolbars dock to.
		public Control DockWithinContainer
		{
			get { return this.dockWithinContainer; }
			set
			{
				if ( this.dockWithinContainer == value )
					return;
				if ( this.dockWithinContainer == null && value != null && !this.IsDesignMode )
					Application.AddMessageFilter( this.closeupManager );
				if ( this.dockWithinContainer != null )
					this.dockWithinContainer.HandleCreated -= this.OnContainerHandleCreated;
				this.dockWithinContainer = value;
				if ( value != null )
					value.HandleCreated += this.OnContainerHandleCreated;
				this.InvalidateLayout();
			}
		}

		public ToolbarStyle Style { get; set; }

		/// <summary>
		/// The stub only stores this value, and the drag code here never reads it, so a locked
		/// toolbar can still be docked or floated through EndToolbarDrag. In the suite, setting
		/// LockToolbars keeps the user from moving the toolbars.
		/// </summary>
		public bool LockToolbars { get; set; }

		public bool AlwaysShowFullMenus { get; set; } = true;

		public ImageList ImageListSmall { get; set; }

		public bool Enabled
		{
			get { return this.enabled; }
			set
			{
				this.enabled = value;
				this.InvalidateTools();
			}
		}

		/// <summary>
		/// This is fixed at false in the stub, so the manager never reports a customize mode. In
		/// the suite, the manager has a runtime customizing state that it enters while the user
		/// customizes the toolbars.
		/// </summary>
		internal bool Customizing { get { return false; } }

		internal ToolBase ToolBeingEdited { get; set; }

		internal ToolBase ToolBeingDragged { get; set; }

		internal bool LeftButtonDownOnMenuItem { get; set; }

		internal bool IsDesignMode { get { return this.Site != null && this.Site.DesignMode; } }

		internal Form Form { get { return this.dockWithinContainer != null ? this.dockWithinContainer.FindForm() : null; } }

		internal Font Font { get { return this.dockWithinContainer != null ? this.dockWithinContainer.Font : Control.DefaultFont; } }

		internal ToolbarsManagerMetrics Metrics { get { return metrics; } }

		internal int DefaultToolBarPadding { get { return 1; } }

		internal int FloatingToolbarCaptionHeight { get { return SystemInformation.ToolWindowCaptionHeight; } }

		internal Size CheckMarkElementSize { get { return SystemInformation.MenuCheckSize; } }

		internal Cursor CustomizeToolResizeCursorEW { get { return Cursors.SizeWE; } }

		internal DropdownCloseupManager DropdownCloseupManager { get { return this.closeupManager; } }

		internal PopupManager PopupManager { get { return this.popupManager; } }

		internal ToolDragPointInfo ToolDragPointInfo { get { return this.toolDragPointInfo; } }

		// Tools have no in-place editors here, so nothing owns an editor.
		internal EmbeddableEditorOwnerBase EmbeddableEditorOwner { get { return null; } }

		internal bool IsOnDragInsertionPointSet()
		{
			return this.toolDragPointInfo.VToolContainingInsertionPoint != null;
		}

		internal void DeactivateToolBeingEdited()
		{
			this.ToolBeingEdited = null;
		}

		#region Dock areas and layout

		internal void RegisterDockArea( UltraToolbarsDockArea area )
		{
			if ( !this.dockAreas.Contains( area ) )
				this.dockAreas.Add( area );
		}

		internal void UnregisterDockArea( UltraToolbarsDockArea area )
		{
			this.dockAreas.Remove( area );
		}

		// The dock area at the position, created in the container when the designer made none.
		internal UltraToolbarsDockArea GetDockArea( DockedPosition position )
		{
			foreach ( UltraToolbarsDockArea area in this.dockAreas )
			{
				if ( area.DockedPosition == position && !( area.Parent is FloatingToolbarWindowBase ) )
					return area;
			}
			if ( this.dockWithinContainer == null || position == DockedPosition.Floating )
				return null;
			UltraToolbarsDockArea created = new UltraToolbarsDockArea();
			created.DockedPosition = position;
			created.ToolbarsManager = this;
			this.dockWithinContainer.Controls.Add( created );
			created.SendToBack();
			return created;
		}

		internal UltraToolbar[] GetToolbarsIn( UltraToolbarsDockArea area )
		{
			ArrayList list = new ArrayList();
			foreach ( UltraToolbar toolbar in this.toolbars )
			{
				if ( toolbar.Visible && toolbar.DockedPosition == area.DockedPosition )
				{
					bool floating = area.DockedPosition == DockedPosition.Floating;
					if ( !floating || this.floatingWindows[toolbar] == area.FindForm() )
						list.Add( toolbar );
				}
			}
			return (UltraToolbar[])list.ToArray( typeof( UltraToolbar ) );
		}

		// Once the container exists (designer code has made its dock areas by then), each docked
		// toolbar gets the dock area of its side.
		private void OnContainerHandleCreated( object sender, EventArgs e )
		{
			this.InvalidateLayout();
		}

		internal void InvalidateLayout()
		{
			if ( this.dockWithinContainer != null && this.dockWithinContainer.IsHandleCreated )
			{
				foreach ( UltraToolbar toolbar in this.toolbars )
				{
					if ( toolbar.DockedPosition != DockedPosition.Floating )
						this.GetDockArea( toolbar.DockedPosition );
				}
			}
			foreach ( UltraToolbarsDockArea area in this.dockAreas.ToArray() )
				area.UpdateLayout();
		}

		// Repaints the tools after a shared property changed.
		internal void InvalidateTools()
		{
			foreach ( UltraToolbarsDockArea area in this.dockAreas )
				area.UpdateLayout();
			foreach ( PopupMenuAgent agent in this.openPopups )
				agent.PopupControl.ControlElement.DirtyChildElements();
		}

		internal void OnToolbarDockedPositionChanged( UltraToolbar toolbar )
		{
			FloatingToolbarWindowBase window = (FloatingToolbarWindowBase)this.floatingWindows[toolbar];
			if ( window != null )
			{
				this.floatingWindows.Remove( toolbar );
				window.Close();
			}
			if ( toolbar.DockedPosition == DockedPosition.Floating && this.dockWithinContainer != null )
			{
				window = new FloatingToolbarWindowBase( this, toolbar );
				this.floatingWindows[toolbar] = window;
				window.Show( this.Form );
			}
			this.InvalidateLayout();
		}

		internal FloatingToolbarWindowBase GetFloatingWindowForToolbar( UltraToolbar toolbar )
		{
			return (FloatingToolbarWindowBase)this.floatingWindows[toolbar];
		}

		// Moves a toolbar dragged by the mouse to the dock area under the point, or floats it there.
		internal void DoDragDrop( UltraToolbar toolbar, Point toolbarTopLeftToMouse )
		{
			this.draggedToolbar = toolbar;
			this.dragOffset = toolbarTopLeftToMouse;
		}

		internal void EndToolbarDrag( Point screenPoint )
		{
			UltraToolbar toolbar = this.draggedToolbar;
			this.draggedToolbar = null;
			if ( toolbar == null )
				return;
			ToolbarSettingsResolved s = toolbar.SettingsResolved;
			foreach ( UltraToolbarsDockArea area in this.dockAreas )
			{
				Rectangle bounds = area.RectangleToScreen( area.ClientRectangle );
				bounds.Inflate( 8, 8 );
				if ( area.DockedPosition == DockedPosition.Floating || !bounds.Contains( screenPoint ) )
					continue;
				bool allowed = area.DockedPosition == DockedPosition.Top ? s.AllowDockTopResolved
					: area.DockedPosition == DockedPosition.Bottom ? s.AllowDockBottomResolved
					: area.DockedPosition == DockedPosition.Left ? s.AllowDockLeftResolved : s.AllowDockRightResolved;
				if ( allowed && area.DockedPosition != toolbar.DockedPosition )
				{
					toolbar.DockedPosition = area.DockedPosition;
					this.OnInvokeToolbarEvents( ToolbarEventIds.ToolbarModified, new ToolbarModifiedEventArgs( toolbar, ToolbarChangeType.Docked ) );
				}
				return;
			}
			if ( !s.AllowFloatingResolved )
				return;
			toolbar.FloatingLocation = new Point( screenPoint.X - this.dragOffset.X, screenPoint.Y - this.dragOffset.Y );
			if ( toolbar.DockedPosition != DockedPosition.Floating )
			{
				toolbar.DockedPosition = DockedPosition.Floating;
				this.OnInvokeToolbarEvents( ToolbarEventIds.ToolbarModified, new ToolbarModifiedEventArgs( toolbar, ToolbarChangeType.Undocked ) );
			}
			this.GetFloatingWindowForToolbar( toolbar ).Location = toolbar.FloatingLocation;
		}

		#endregion

		#region Events, clicks and shortcuts

		internal void RaiseToolClick( ToolBase tool )
		{
			this.OnInvokeToolbarEvents( ToolbarEventIds.ToolClick, new ToolClickEventArgs( tool ) );
		}

		internal void OnInvokeToolbarEvents( ToolbarEventIds id, EventArgs args )
		{
			switch ( id )
			{
				case ToolbarEventIds.ToolClick:
					if ( this.ToolClick != null )
						this.ToolClick( this, (ToolClickEventArgs)args );
					break;
				case ToolbarEventIds.BeforeToolbarListDropdown:
					if ( this.BeforeToolbarListDropdown != null )
						this.BeforeToolbarListDropdown( this, (BeforeToolbarListDropdownEventArgs)args );
					break;
				case ToolbarEventIds.ToolbarModified:
					if ( this.ToolbarModified != null )
						this.ToolbarModified( this, (ToolbarModifiedEventArgs)args );
					break;
			}
		}

		// Whether keys typed into the control reach this manager: it lies on the manager's form.
		internal bool IsInputFor( Control control )
		{
			Form form = this.Form;
			return form != null && control != null && form.Enabled && ( control == form || form.Contains( control ) );
		}

		internal bool ProcessShortcut( Keys keyData )
		{
			if ( !this.enabled || this.IsDesignMode )
				return false;
			foreach ( ToolBase tool in this.tools )
			{
				if ( tool.SharedProps.Shortcut != Shortcut.None && (Keys)tool.SharedProps.Shortcut == keyData )
				{
					if ( tool.EnabledResolved )
					{
						this.HidePopups( null, false, true );
						tool.OnClick();
					}
					return true;
				}
			}
			return false;
		}

		// Shows the list of toolbars (to hide or show them) unless a handler cancels it.
		internal void ShowToolbarList( Control control, Point point )
		{
			BeforeToolbarListDropdownEventArgs e = new BeforeToolbarListDropdownEventArgs();
			this.OnInvokeToolbarEvents( ToolbarEventIds.BeforeToolbarListDropdown, e );
			if ( e.Cancel )
				return;
			// The stub builds the toolbar list as a plain WinForms ContextMenuStrip with one
			// checked item per toolbar. The suite shows this list in its own popup menu, drawn in
			// the toolbars' style.
			ContextMenuStrip menu = new ContextMenuStrip();
			foreach ( UltraToolbar toolbar in this.toolbars )
			{
				if ( toolbar.IsMainMenuBar || !toolbar.SettingsResolved.AllowHidingResolved )
					continue;
				ToolStripMenuItem item = new ToolStripMenuItem( toolbar.Text );
				item.Checked = toolbar.Visible;
				item.Tag = toolbar;
				item.Click += delegate( object sender, EventArgs args )
				{
					UltraToolbar tb = (UltraToolbar)( (ToolStripItem)sender ).Tag;
					tb.Visible = !tb.Visible;
				};
				menu.Items.Add( item );
			}
			menu.Show( control, point );
		}

		internal void ShowToolTip( Control control, string text, Point point )
		{
			if ( this.toolTip == null )
				this.toolTip = new System.Windows.Forms.ToolTip();
			if ( text != null && text.Length > 0 )
				this.toolTip.Show( text, control, point.X, point.Y + 20, this.toolTip.AutoPopDelay );
			else
				this.toolTip.Hide( control );
		}

		#endregion

		#region Popup menus

		internal void OnPopupOpened( PopupMenuAgent agent )
		{
			this.openPopups.Remove( agent );
			this.openPopups.Add( agent );
		}

		internal void OnPopupClosed( PopupMenuAgent agent )
		{
			this.openPopups.Remove( agent );
			if ( this.openPopups.Count == 0 )
				this.InvalidateTools();
		}

		internal bool IsPopupOpen { get { return this.openPopups.Count > 0; } }

		// The innermost open menu's control, or null when no menu is open.
		internal PopupControlBase CurrentPopupControl
		{
			get { return this.openPopups.Count == 0 ? null : ( (PopupMenuAgent)this.openPopups[this.openPopups.Count - 1] ).PopupControl; }
		}

		internal void CloseInnermostPopup()
		{
			if ( this.openPopups.Count > 0 )
				( (PopupMenuAgent)this.openPopups[this.openPopups.Count - 1] ).Close();
		}

		internal void HidePopups( object exceptThis, bool closeUpOnly, bool all )
		{
			PopupMenuAgent[] open = (PopupMenuAgent[])this.openPopups.ToArray( typeof( PopupMenuAgent ) );
			for ( int i = open.Length - 1; i >= 0; i-- )
			{
				if ( open[i] != exceptThis )
					open[i].Close();
			}
		}

		#endregion

		#region Drawing helpers

		internal void ResolveToolbarAppearance( UltraToolbar toolbar, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 && !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
		}

		internal Size CalculatePreferredSize( AppearanceData appearance, Image image, string text )
		{
			Font font = appearance.CreateFont( this.Font );
			Size size = TextRenderer.MeasureText( text != null ? text : string.Empty, font != null ? font : this.Font );
			if ( font != null )
				font.Dispose();
			if ( image != null )
				size.Width += image.Width + 2;
			return size;
		}

		internal bool ImagesDiffer( Size imageSize, Size baseSize )
		{
			return imageSize != baseSize;
		}

		// Toolbar bitmaps use magenta for their transparent parts.
		internal ColorMap GetImageColorMap( object image, bool disabled )
		{
			if ( !( image is Bitmap ) )
				return null;
			ColorMap map = new ColorMap();
			map.OldColor = Color.Magenta;
			map.NewColor = Color.Transparent;
			return map;
		}

		internal void DrawRotatedOffsetBrokenFocusRect( UIElement element, ref UIElementDrawParams drawParams )
		{
			Rectangle rect = element.Rect;
			rect.Inflate( -1, -1 );
			ControlPaint.DrawFocusRectangle( drawParams.Graphics, rect );
		}

		internal static void DrawInsertionPoint( bool vertical, bool atFarEnd, UIElement element, ref UIElementDrawParams drawParams )
		{
			Rectangle rect = element.Rect;
			Rectangle bar = vertical
				? new Rectangle( rect.X, atFarEnd ? rect.Bottom - 2 : rect.Y, rect.Width, 2 )
				: new Rectangle( atFarEnd ? rect.Right - 2 : rect.X, rect.Y, 2, rect.Height );
			drawParams.Graphics.FillRectangle( SystemBrushes.ControlText, bar );
		}

		internal static bool IsPointInEdgeAdjustableArea( PopupMenuParts part, Rectangle rect, Point point )
		{
			return rect.Contains( point ) && point.X >= rect.Right - 3;
		}

		#endregion

		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				Application.RemoveMessageFilter( this.closeupManager );
				if ( this.dockWithinContainer != null )
					this.dockWithinContainer.HandleCreated -= this.OnContainerHandleCreated;
				this.HidePopups( null, false, true );
				foreach ( FloatingToolbarWindowBase window in new ArrayList( this.floatingWindows.Values ) )
					window.Dispose();
				this.floatingWindows.Clear();
				if ( this.toolTip != null )
					this.toolTip.Dispose();
			}
			base.Dispose( disposing );
		}
	}

	// The small window a floating toolbar sits in.
	public class FloatingToolbarWindowBase : Form
	{
		internal FloatingToolbarWindowBase( UltraToolbarsManager manager, UltraToolbar toolbar )
		{
			this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.Manual;
			this.Text = toolbar.Text;
			this.Location = toolbar.FloatingLocation;
			UltraToolbarsDockArea area = new UltraToolbarsDockArea();
			area.DockedPosition = DockedPosition.Floating;
			area.Dock = DockStyle.Fill;
			this.Controls.Add( area );
			area.ToolbarsManager = manager;
			Size size = toolbar.GetSizeOfElements( toolbar.FloatingSize, Size.Empty ).Size;
			this.ClientSize = size;
			toolbar.FloatingSize = size;
			this.Move += delegate { toolbar.FloatingLocation = this.Location; };
		}
	}
}
