// Stands in for the toolbars' object model: settings, tools (buttons and popup menus) with their
// shared properties, the tool and toolbar collections, the toolbars and their row layout, and the
// event arguments; written from what the fragments and the program call.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinToolbars
{
	/// <summary>
	/// This stub defines only three styles. The library's ToolbarStyle also has later looks such as
	/// Office2003 and Office2007.
	/// </summary>
	public enum ToolbarStyle { Office2000, OfficeXP, WindowsXP }

	public enum DockedPosition { Top, Bottom, Left, Right, Floating }

	public enum GrabHandleStyle { Default, Office2000, OfficeXP }

	/// <summary>
	/// This stub has only the default value. The library's ToolDisplayStyle also offers choices
	/// such as ImageAndText, ImageOnlyOnToolbars and TextOnlyAlways.
	/// </summary>
	public enum ToolDisplayStyle { DefaultForToolType }

	public enum ToolDropDownLocation { BelowLeftAligned, AboveLeftAligned, RightAlignedDown, LeftAlignedDown }

	public enum ToolbarChangeType { Docked, Undocked }

	/// <summary>
	/// The library defines many more toolbar event ids than these three.
	/// </summary>
	public enum ToolbarEventIds { ToolClick, BeforeToolbarListDropdown, ToolbarModified }

	public enum PopupMenuParts { SplitLine }

	// Colours of the OfficeXP menu look.
	public static class XPItemColor
	{
		public static Color HighlightStateToolPressed { get { return ControlPaint.Light( SystemColors.Highlight, 1.2f ); } }
		public static Color MenuIconArea { get { return ControlPaint.Light( SystemColors.Control ); } }
		public static Color MenuIconAreaExpanded { get { return SystemColors.Control; } }
	}

	public class ToolClickEventArgs : EventArgs
	{
		private ToolBase tool;

		public ToolClickEventArgs( ToolBase tool )
		{
			this.tool = tool;
		}

		public ToolBase Tool { get { return this.tool; } }
	}

	public class BeforeToolbarListDropdownEventArgs : CancelEventArgs
	{
	}

	public class ToolbarModifiedEventArgs : EventArgs
	{
		private UltraToolbar toolbar;
		private ToolbarChangeType changeType;

		public ToolbarModifiedEventArgs( UltraToolbar toolbar, ToolbarChangeType changeType )
		{
			this.toolbar = toolbar;
			this.changeType = changeType;
		}

		public UltraToolbar Toolbar { get { return this.toolbar; } }
		public ToolbarChangeType ChangeType { get { return this.changeType; } }
	}

	public delegate void ToolClickEventHandler( object sender, ToolClickEventArgs e );

	public delegate void BeforeToolbarListDropdownEventHandler( object sender, BeforeToolbarListDropdownEventArgs e );

	public delegate void ToolbarModifiedEventHandler( object sender, ToolbarModifiedEventArgs e );

	// Settings of one toolbar or, on the manager, of all; unset values defer (see ToolbarSettingsResolved).
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public class ToolbarSettings : SubObjectBase
	{
		public DefaultableBoolean AllowCustomize { get; set; }
		public DefaultableBoolean AllowDockTop { get; set; }
		public DefaultableBoolean AllowDockBottom { get; set; }
		public DefaultableBoolean AllowDockLeft { get; set; }
		public DefaultableBoolean AllowDockRight { get; set; }
		public DefaultableBoolean AllowFloating { get; set; }
		public DefaultableBoolean AllowHiding { get; set; }
		public DefaultableBoolean FillEntireRow { get; set; }
		public UIElementBorderStyle BorderStyleDocked { get; set; }
		public GrabHandleStyle GrabHandleStyle { get; set; }
		public TextPlacement CaptionPlacement { get; set; }
		public ToolDisplayStyle ToolDisplayStyle { get; set; }
		public int PaddingBottom { get; set; } = -1;
		public int PaddingTop { get; set; } = -1;
		public int PaddingLeft { get; set; } = -1;
		public int PaddingRight { get; set; } = -1;
		public int ToolSpacing { get; set; } = -1;
	}

	// The properties every instance of a tool shares with the tool of its key in the manager.
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public class SharedProps : SubObjectBase
	{
		private ToolBase tool;
		private string caption;
		private string toolTipText;
		private bool enabled = true;
		private bool visible = true;
		private Shortcut shortcut = Shortcut.None;
		private Appearance appearance;

		internal SharedProps( ToolBase tool )
		{
			this.tool = tool;
		}

		private void Changed()
		{
			UltraToolbarsManager manager = this.tool.ToolbarsManager;
			if ( manager != null )
				manager.InvalidateTools();
		}

		public string Caption
		{
			get { return this.caption != null ? this.caption : this.tool.Key; }
			set { this.caption = value; this.Changed(); }
		}

		public string ToolTipText
		{
			get { return this.toolTipText != null ? this.toolTipText : string.Empty; }
			set { this.toolTipText = value; }
		}

		public bool Enabled
		{
			get { return this.enabled; }
			set { if ( this.enabled != value ) { this.enabled = value; this.Changed(); } }
		}

		public bool Visible
		{
			get { return this.visible; }
			set { if ( this.visible != value ) { this.visible = value; this.Changed(); } }
		}

		// The key combination that invokes the tool while its manager's form is active.
		public Shortcut Shortcut
		{
			get { return this.shortcut; }
			set { this.shortcut = value; this.Changed(); }
		}

		// Colours and image (Appearance.Image) of the tool.
		public AppearanceBase Appearance
		{
			get
			{
				if ( this.appearance == null )
					this.appearance = new Appearance();
				return this.appearance;
			}
		}

		internal bool HasAppearance { get { return this.appearance != null; } }
	}

	// The tools of a manager, toolbar or popup menu, found by index or key.
	public class ToolsCollection : KeyedSubObjectsCollectionBase
	{
		private object owner;

		internal ToolsCollection( object owner )
		{
			this.owner = owner;
		}

		internal object Owner { get { return this.owner; } }

		public ToolBase this[int index] { get { return (ToolBase)this.GetItem( index ); } }

		public ToolBase this[string key] { get { return (ToolBase)this.GetItem( key ); } }

		public int Add( ToolBase tool )
		{
			int index = this.InternalAdd( tool );
			tool.parentCollection = this;
			UltraToolbarsManager manager = tool.ToolbarsManager;
			if ( manager != null )
				manager.InvalidateTools();
			return index;
		}

		public void AddRange( ToolBase[] tools )
		{
			foreach ( ToolBase tool in tools )
				this.Add( tool );
		}

		internal ToolBase Find( string key )
		{
			int index = this.IndexOf( key );
			return index < 0 ? null : this[index];
		}
	}

	// A tool. The one in the manager's Tools is the root; instances with its key on toolbars and
	// in menus share its SharedProps (and a popup menu's Tools).
	public abstract class ToolBase : KeyedSubObjectBase
	{
		public const int DEFAULT_EMPTY_TOOL_HEIGHT = 22;
		public const int DEFAULT_EMPTY_TOOL_WIDTH = 22;

		internal ToolsCollection parentCollection;
		private SharedProps sharedProps;
		private bool drawAsActive;
		private bool isPressed;
		private UIElement uiElement;

		protected ToolBase( string key ) : base( key )
		{
		}

		public UltraToolbarsManager ToolbarsManager
		{
			get
			{
				object owner = this.parentCollection != null ? this.parentCollection.Owner : null;
				if ( owner is UltraToolbarsManager )
					return (UltraToolbarsManager)owner;
				if ( owner is UltraToolbar )
					return ( (UltraToolbar)owner ).ToolbarsManager;
				if ( owner is ToolBase )
					return ( (ToolBase)owner ).ToolbarsManager;
				return null;
			}
		}

		// The tool of this key in the manager's Tools, or this tool while there is none.
		internal ToolBase RootTool
		{
			get
			{
				UltraToolbarsManager manager = this.ToolbarsManager;
				ToolBase root = manager != null ? manager.Tools.Find( this.Key ) : null;
				return root != null ? root : this;
			}
		}

		public SharedProps SharedProps
		{
			get
			{
				ToolBase root = this.RootTool;
				if ( root != this )
					return root.SharedProps;
				if ( this.sharedProps == null )
					this.sharedProps = new SharedProps( this );
				return this.sharedProps;
			}
		}

		// Draws a separator before this tool on its toolbar or menu.
		public bool IsFirstInGroup { get; set; }

		public bool AlignRightOnToolbar { get; set; }

		public bool IsVisibleOnMenus { get; set; } = true;

		public bool RecentlyUsed { get; set; } = true;

		internal bool IsFirstInGroupResolved { get { return this.IsFirstInGroup; } }

		internal bool VisibleResolved { get { return this.SharedProps.Visible; } }

		internal bool EnabledResolved
		{
			get
			{
				UltraToolbarsManager manager = this.ToolbarsManager;
				return this.SharedProps.Enabled && ( manager == null || manager.Enabled );
			}
		}

		internal bool OwnerIsMenu { get { return this.OwningMenu != null; } }

		internal PopupMenuTool OwningMenu
		{
			get { return this.parentCollection != null ? this.parentCollection.Owner as PopupMenuTool : null; }
		}

		internal UltraToolbar OwningToolbar
		{
			get { return this.parentCollection != null ? this.parentCollection.Owner as UltraToolbar : null; }
		}

		// The menu this tool opens; only popup menu tools have one.
		internal virtual PopupMenuTool PopupTool { get { return null; } }

		// The in-place editor of editor tools; button and menu tools have none.
		internal virtual EmbeddableEditorBase Editor { get { return null; } }

		internal virtual bool CanSetToolWidth { get { return false; } }

		internal bool DrawAsActive
		{
			get { return this.drawAsActive; }
			set { this.drawAsActive = value; }
		}

		internal bool IsPressed
		{
			get { return this.isPressed; }
			set { this.isPressed = value; }
		}

		// The element last built for this tool.
		internal UIElement UIElement { get { return this.uiElement; } }

		internal Image Image
		{
			get
			{
				SharedProps props = this.SharedProps;
				if ( !props.HasAppearance )
					return null;
				UltraToolbarsManager manager = this.ToolbarsManager;
				AppearanceData data = props.Appearance.Data;
				return data.GetImage( manager != null ? manager.ImageListSmall : null );
			}
		}

		internal Font Font
		{
			get
			{
				UltraToolbarsManager manager = this.ToolbarsManager;
				return manager != null ? manager.Font : Control.DefaultFont;
			}
		}

		internal Size CaptionSize
		{
			get { return TextRenderer.MeasureText( this.SharedProps.Caption, this.Font ); }
		}

		internal int Height
		{
			get { return Math.Max( this.CaptionSize.Height, this.Image != null ? 16 : 0 ) + 8; }
		}

		internal int WidthResolved
		{
			get { return this.CaptionSize.Width + ( this.Image != null ? 20 : 0 ) + 8; }
		}

		internal Size GetEditorLabelSize()
		{
			return this.CaptionSize;
		}

		/// <summary>
		/// Every tool type gets a ToolUIElement here. The library builds other elements for tools
		/// such as combo boxes and state buttons.
		/// </summary>
		internal Type GetToolbarUIElementType()
		{
			return typeof( ToolUIElement );
		}

		internal Type GetVerticalToolbarUIElementType()
		{
			return typeof( ToolUIElement );
		}

		internal UIElement GetToolbarUIElement( UIElement parent, UIElement existing, bool drawAsActive, bool isPressed )
		{
			ToolUIElement element = existing as ToolUIElement;
			if ( element == null )
				element = new ToolUIElement( parent, this );
			else
				element.PrimaryContext = this;
			this.uiElement = element;
			return element;
		}

		internal UIElement GetVerticalToolbarUIElement( UIElement parent, UIElement existing, bool drawAsActive, bool isPressed )
		{
			return this.GetToolbarUIElement( parent, existing, drawAsActive, isPressed );
		}

		// Invoked when the tool is clicked or its shortcut pressed; a popup menu tool opens instead.
		internal virtual void OnClick()
		{
			UltraToolbarsManager manager = this.ToolbarsManager;
			if ( manager != null && this.EnabledResolved && this.PopupTool == null )
				manager.RaiseToolClick( this );
		}
	}

	// A tool that raises ToolClick when clicked.
	public class ButtonTool : ToolBase
	{
		public ButtonTool( string key ) : base( key )
		{
		}
	}

	// A tool whose own height is that of its row.
	public abstract class FullRowHeightTool : ToolBase
	{
		protected FullRowHeightTool( string key ) : base( key )
		{
		}
	}

	// The button that closes the active MDI child from the main menu bar.
	public class MdiCloseWindowTool : ButtonTool
	{
		public MdiCloseWindowTool( string key ) : base( key )
		{
		}

		internal override void OnClick()
		{
			UltraToolbarsManager manager = this.ToolbarsManager;
			Form form = manager != null ? manager.Form : null;
			if ( form != null && form.ActiveMdiChild != null )
				form.ActiveMdiChild.Close();
		}
	}

	// A tool that drops down a menu of tools. Its Tools are those of the root tool of its key.
	public class PopupMenuTool : ToolBase
	{
		private ToolsCollection tools;
		private PopupMenuAgent menuAgent;

		public PopupMenuTool( string key ) : base( key )
		{
			this.tools = new ToolsCollection( this );
		}

		public ToolsCollection Tools
		{
			get
			{
				PopupMenuTool root = this.RootTool as PopupMenuTool;
				return root != null && root != this ? root.Tools : this.tools;
			}
		}

		internal override PopupMenuTool PopupTool
		{
			get
			{
				PopupMenuTool root = this.RootTool as PopupMenuTool;
				return root != null ? root : this;
			}
		}

		internal PopupMenuAgent MenuAgent
		{
			get
			{
				PopupMenuTool root = this.PopupTool;
				if ( root != this )
					return root.MenuAgent;
				if ( this.menuAgent == null )
					this.menuAgent = new PopupMenuAgent( this );
				return this.menuAgent;
			}
		}
	}

	// The quick-customize button of a toolbar: where its menus drop down and whether they are open.
	public class UltraToolbarBaseTool
	{
		private UltraToolbar toolbar;

		internal UltraToolbarBaseTool( UltraToolbar toolbar )
		{
			this.toolbar = toolbar;
		}

		public UltraToolbarsManager ToolbarsManager { get { return this.toolbar.ToolbarsManager; } }

		public ToolDropDownLocation DropDownLocation { get { return this.toolbar.DropDownLocation; } }

		internal bool IsAddRemoveButtonsMenuOpen { get; set; }

		internal bool IsToolbarPickerMenuOpen { get; set; }
	}

	// The toolbars of a manager.
	public class ToolbarsCollection : KeyedSubObjectsCollectionBase
	{
		private UltraToolbarsManager manager;

		internal ToolbarsCollection( UltraToolbarsManager manager )
		{
			this.manager = manager;
		}

		public UltraToolbar this[int index] { get { return (UltraToolbar)this.GetItem( index ); } }

		public UltraToolbar this[string key] { get { return (UltraToolbar)this.GetItem( key ); } }

		public int Add( UltraToolbar toolbar )
		{
			int index = this.InternalAdd( toolbar );
			toolbar.manager = this.manager;
			this.manager.InvalidateLayout();
			return index;
		}

		public void AddRange( UltraToolbar[] toolbars )
		{
			foreach ( UltraToolbar toolbar in toolbars )
				this.Add( toolbar );
		}
	}

	// A toolbar: a row of tools docked to one side of the manager's container, or floating.
	public class UltraToolbar : KeyedSubObjectBase
	{
		public const int DEFAULT_HORIZONTAL_SEPARATOR_WIDTH = 6;
		public const int DEFAULT_VERTICAL_SEPARATOR_HEIGHT = 6;
		public const int DEFAULT_CLOSE_WINDOW_TOOL_SPACING = 6;
		public const int DEFAULT_TOOL_SPACING = 1;
		private const int GrabHandleSize = 7;

		internal UltraToolbarsManager manager;
		private ToolsCollection tools;
		private ToolbarSettings settings;
		private ToolbarSettingsResolved settingsResolved;
		private UltraToolbarBaseTool quickCustomizeTool;
		private DockedPosition dockedPosition = DockedPosition.Top;
		private DockedPosition lastDockedPosition = DockedPosition.Top;
		private bool visible = true;
		private string text;

		public UltraToolbar( string key ) : base( key )
		{
			this.tools = new ToolsCollection( this );
		}

		public UltraToolbarsManager ToolbarsManager { get { return this.manager; } }

		public ToolsCollection Tools { get { return this.tools; } }

		public string Text
		{
			get { return this.text != null ? this.text : this.Key; }
			set { this.text = value; }
		}

		// The main menu bar fills its row and shows popup menus as menu titles.
		public bool IsMainMenuBar { get; set; }

		public bool Visible
		{
			get { return this.visible; }
			set
			{
				this.visible = value;
				if ( this.manager != null )
					this.manager.InvalidateLayout();
			}
		}

		public ToolbarSettings Settings
		{
			get
			{
				if ( this.settings == null )
					this.settings = new ToolbarSettings();
				return this.settings;
			}
		}

		public ToolbarSettingsResolved SettingsResolved
		{
			get
			{
				if ( this.settingsResolved == null )
					this.settingsResolved = new ToolbarSettingsResolved( this );
				return this.settingsResolved;
			}
		}

		public DockedPosition DockedPosition
		{
			get { return this.dockedPosition; }
			set
			{
				if ( this.dockedPosition == value )
					return;
				if ( this.dockedPosition != DockedPosition.Floating )
					this.lastDockedPosition = this.dockedPosition;
				this.dockedPosition = value;
				if ( this.manager != null )
					this.manager.OnToolbarDockedPositionChanged( this );
			}
		}

		public Point FloatingLocation { get; set; }

		public Size FloatingSize { get; set; }

		// Toolbars the form defines itself are never inherited here.
		internal bool Inherited { get { return false; } }

		internal bool IsVertical
		{
			get { return this.dockedPosition == DockedPosition.Left || this.dockedPosition == DockedPosition.Right; }
		}

		internal int GrabHandleWidth
		{
			get { return this.manager == null || this.manager.LockToolbars || this.dockedPosition == DockedPosition.Floating ? 0 : GrabHandleSize; }
		}

		internal ToolDropDownLocation DropDownLocation
		{
			get
			{
				switch ( this.dockedPosition )
				{
					case DockedPosition.Bottom: return ToolDropDownLocation.AboveLeftAligned;
					case DockedPosition.Left: return ToolDropDownLocation.RightAlignedDown;
					case DockedPosition.Right: return ToolDropDownLocation.LeftAlignedDown;
					default: return ToolDropDownLocation.BelowLeftAligned;
				}
			}
		}

		internal UltraToolbarBaseTool QuickCustomizeTool
		{
			get
			{
				if ( this.quickCustomizeTool == null )
					this.quickCustomizeTool = new UltraToolbarBaseTool( this );
				return this.quickCustomizeTool;
			}
		}

		// The tool that closes a maximized MDI child, if the toolbar holds one.
		internal ToolBase CloseWindowTool
		{
			get
			{
				foreach ( ToolBase tool in this.tools )
				{
					if ( tool is MdiCloseWindowTool )
						return tool;
				}
				return null;
			}
		}

		// A toolbar torn off another tool; toolbars here are never torn off.
		internal UltraToolbar TearawayToolOwner { get { return null; } }

		internal bool IsControlContainer { get { return false; } }

		internal void DockBackToOriginalDock()
		{
			this.DockedPosition = this.lastDockedPosition;
		}

		internal Rectangle GetSizeOfElements( Size maxSize, Size minSize )
		{
			ToolRowsLayout rows = ToolRowsLayout.Create( this );
			UIElementBorderWidths borders = DrawUtility.CalculateBorderWidths( this.SettingsResolved.BorderStyleDockedResolved, Border3DSide.All );
			ToolbarSettingsResolved s = this.SettingsResolved;
			int length = rows.Size.Width + this.GrabHandleWidth + s.PaddingLeftResolved + s.PaddingRightResolved + borders.Left + borders.Right;
			int thickness = rows.Size.Height + s.PaddingTopResolved + s.PaddingBottomResolved + borders.Top + borders.Bottom;
			length = Math.Max( length, minSize.Width );
			return new Rectangle( Point.Empty, this.IsVertical ? new Size( thickness, length ) : new Size( length, thickness ) );
		}

		// One row of tools: its length and thickness, and the tools in it.
		public class ToolRow
		{
			private ToolBase[] tools;
			private Size size;
			private bool needsHorizontalSeparator;

			internal ToolRow( ToolBase[] tools, bool needsHorizontalSeparator )
			{
				this.tools = tools;
				this.needsHorizontalSeparator = needsHorizontalSeparator;
				int length = 0, thickness = 0;
				foreach ( ToolBase tool in tools )
				{
					if ( !tool.VisibleResolved )
						continue;
					length += tool.WidthResolved + DEFAULT_TOOL_SPACING + ( tool.IsFirstInGroupResolved ? DEFAULT_HORIZONTAL_SEPARATOR_WIDTH : 0 );
					thickness = Math.Max( thickness, tool.Height );
				}
				this.size = new Size( length, thickness > 0 ? thickness : ToolBase.DEFAULT_EMPTY_TOOL_HEIGHT );
			}

			public Size Size { get { return this.size; } }

			public bool NeedsHorizontalSeparator { get { return this.needsHorizontalSeparator; } }

			public ToolBase[] GetTools()
			{
				return this.tools;
			}
		}

		// The rows of a toolbar; a docked toolbar keeps all its tools in one row.
		public class ToolRowsLayout
		{
			private ToolRow[] rows;
			private Size size;

			private ToolRowsLayout( ToolRow[] rows )
			{
				this.rows = rows;
				foreach ( ToolRow row in rows )
				{
					this.size.Width = Math.Max( this.size.Width, row.Size.Width );
					this.size.Height += row.Size.Height;
				}
			}

			internal static ToolRowsLayout Create( UltraToolbar toolbar )
			{
				ToolBase[] tools = new ToolBase[toolbar.Tools.Count];
				toolbar.Tools.CopyTo( tools, 0 );
				// All tools go into one row even when the toolbar is floating, so resizing a
				// floating toolbar never wraps its tools. The library rearranges a floating
				// toolbar's tools into several rows when it is resized.
				return new ToolRowsLayout( new ToolRow[] { new ToolRow( tools, false ) } );
			}

			public Size Size { get { return this.size; } }

			public ToolRow[] GetToolRows()
			{
				return this.rows;
			}
		}

		// Where a toolbar element puts its grab handle and tools.
		public class ToolbarLayout
		{
			private Rectangle containerRect;
			private Rectangle grabHandleRect;
			private Point toolCounterOriginPoint;
			private ToolRowsLayout cachedToolbarLayout;

			public Rectangle ContainerRect { get { return this.containerRect; } }
			public Rectangle GrabHandleRect { get { return this.grabHandleRect; } }
			public Point ToolCounterOriginPoint { get { return this.toolCounterOriginPoint; } }
			public ToolRowsLayout CachedToolbarLayout { get { return this.cachedToolbarLayout; } }

			public static ToolbarLayout GetToolbarLayout( UltraToolbar toolbar, Rectangle rect )
			{
				ToolbarLayout layout = new ToolbarLayout();
				ToolbarSettingsResolved s = toolbar.SettingsResolved;
				UIElementBorderWidths borders = toolbar.DockedPosition == DockedPosition.Floating
					? new UIElementBorderWidths() : DrawUtility.CalculateBorderWidths( s.BorderStyleDockedResolved, Border3DSide.All );
				Rectangle inner = new Rectangle( rect.X + borders.Left, rect.Y + borders.Top,
					rect.Width - borders.Left - borders.Right, rect.Height - borders.Top - borders.Bottom );
				int grab = toolbar.GrabHandleWidth;
				if ( toolbar.IsVertical )
				{
					layout.grabHandleRect = new Rectangle( inner.X + 2, inner.Y + 1, inner.Width - 4, grab );
					inner.Y += grab;
					inner.Height -= grab;
				}
				else
				{
					layout.grabHandleRect = new Rectangle( inner.X + 1, inner.Y + 2, grab, inner.Height - 4 );
					inner.X += grab;
					inner.Width -= grab;
				}
				inner = new Rectangle( inner.X + s.PaddingLeftResolved, inner.Y + s.PaddingTopResolved,
					inner.Width - s.PaddingLeftResolved - s.PaddingRightResolved, inner.Height - s.PaddingTopResolved - s.PaddingBottomResolved );
				layout.containerRect = inner;
				// Vertical rows advance from the right edge to the left.
				layout.toolCounterOriginPoint = toolbar.IsVertical ? new Point( inner.Right, inner.Y ) : inner.Location;
				layout.cachedToolbarLayout = ToolRowsLayout.Create( toolbar );
				return layout;
			}
		}
	}
}
