// Stands in for the toolbars' popup menus: the agent that opens and closes a popup menu tool's
// menu, the menu control and its root element (one PopupMenuItemUIElement per tool), and the
// menu item each element draws.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
	// One entry of an open menu: a tool of the popup menu tool.
	public class PopupMenuItem
	{
		// The command id of a tool from a window's system menu.
		public class StyleComboBoxTool : ButtonTool
		{
			public StyleComboBoxTool( string key, int menuID ) : base( key )
			{
				this.MenuID = menuID;
			}

			public int MenuID { get; private set; }
		}

		private PopupMenuAgent agent;
		private ToolBase tool;
		private bool drawAsActive;

		internal PopupMenuItem( PopupMenuAgent agent, ToolBase tool )
		{
			this.agent = agent;
			this.tool = tool;
		}

		internal PopupMenuAgent Agent { get { return this.agent; } }

		public ToolBase Tool { get { return this.tool; } }

		private UltraToolbarsManager Manager { get { return this.agent.PopupTool.ToolbarsManager; } }

		public string Text { get { return this.tool.SharedProps.Caption; } }

		public string ShortcutText
		{
			get
			{
				Shortcut shortcut = this.tool.SharedProps.Shortcut;
				return shortcut == Shortcut.None ? string.Empty : TypeDescriptor.GetConverter( typeof( Keys ) ).ConvertToString( (Keys)shortcut );
			}
		}

		public bool Enabled { get { return this.tool.EnabledResolved; } }

		public bool IsPopup { get { return this.tool.PopupTool != null; } }

		public bool IsOpen { get { return this.IsPopup && this.tool.PopupTool.MenuAgent.IsOpen; } }

		public bool DrawAsActive { get { return this.drawAsActive; } }

		public bool DrawAsPressed { get { return this.tool.IsPressed; } }

		// A pressed (checked) tool shows its state as a checkmark in a menu.
		public bool DrawStateUsingCheckmark { get { return this.tool.Image == null; } }

		public bool DisplayImage { get { return this.tool.Image != null; } }

		public ImageList ImageList { get { return this.Manager.ImageListSmall; } }

		internal EmbeddableEditorBase Editor { get { return this.tool.Editor; } }

		public ToolsCollection ParentCollection { get { return this.agent.PopupTool.Tools; } }

		public int Index { get { return this.ParentCollection.IndexOf( this.tool ); } }

		public bool RecentlyUsed { get { return this.tool.RecentlyUsed; } }

		public bool IsBeingCustomized { get { return this.Manager.Customizing && this.Manager.ToolBeingDragged == this.tool; } }

		public bool IsCheckedAsVisible { get { return this.tool.SharedProps.Visible; } }

		public bool IsInEditMode
		{
			get { return this.Manager.ToolBeingEdited == this.tool; }
			set { this.Manager.ToolBeingEdited = value && this.Editor != null ? this.tool : null; }
		}

		// Highlights the item when it can be chosen.
		internal void EnsureProperAppearance()
		{
			this.drawAsActive = this.Enabled && !this.Manager.Customizing;
		}

		// Drops the highlight unless the item's submenu is open.
		internal void InitAppearance()
		{
			this.drawAsActive = this.IsOpen;
		}

		internal void ClearActive()
		{
			this.drawAsActive = false;
		}

		internal void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool active )
		{
			if ( this.tool.SharedProps.HasAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.tool.SharedProps.Appearance.Data, ref requestedProps );
			bool xp = this.Manager.Style != ToolbarStyle.Office2000;
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
			{
				appearance.BackColor = !active ? SystemColors.Menu : xp ? XPItemColor.HighlightStateToolPressed : SystemColors.Highlight;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 )
			{
				appearance.ForeColor = !this.Enabled ? SystemColors.GrayText : active && !xp ? SystemColors.HighlightText : SystemColors.MenuText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
			if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 )
			{
				appearance.BorderColor = SystemColors.Highlight;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}
		}

		internal Rectangle GetAdjustedPopupMenuItemImageRect( UIElement element )
		{
			ToolbarsManagerMetrics metrics = this.agent.Metrics;
			Rectangle rect = element.Rect;
			int width = this.agent.ShowImages ? this.agent.ImageSize.Width + 2 * metrics.MenuitemImagePaddingLeftRight : 0;
			return new Rectangle( rect.X + metrics.PaddingAroundMenuitem, rect.Y, width, rect.Height );
		}

		internal void ClearLeftButtonDown()
		{
			this.tool.IsPressed = false;
		}

		// A button item raises ToolClick; a submenu item stays open.
		internal void OnClick()
		{
			if ( !this.IsPopup )
				this.tool.OnClick();
		}

		internal void ShowItemPopup( Control owner, Point point, Rectangle exclusionRect, DropDownPosition position, bool lostFocus, bool selectFirstItem, bool unused1, bool unused2 )
		{
			this.tool.PopupTool.MenuAgent.Show( point, ToolDropDownLocation.RightAlignedDown, this.agent );
		}

		internal void RepositionPopup( Point point, Rectangle exclusionRect )
		{
			this.tool.PopupTool.MenuAgent.Reposition( point );
		}
	}

	// The item that opens a toolbar's add or remove buttons menu.
	public class PopupMenuAddRemoveButtonsItem : PopupMenuItem
	{
		private UltraToolbar toolbar;

		internal PopupMenuAddRemoveButtonsItem( PopupMenuAgent agent, ToolBase tool, UltraToolbar toolbar ) : base( agent, tool )
		{
			this.toolbar = toolbar;
		}

		public UltraToolbar Toolbar { get { return this.toolbar; } }
	}

	// Opens, lays out and closes the menu of one popup menu tool.
	public class PopupMenuAgent
	{
		private const int ShowFullMenuDelay = 1200;
		private PopupMenuTool popupTool;
		private PopupControlBase popupControl;
		private PopupWindow window;
		private PopupMenuAgent parentAgent;
		private PopupMenuItem activeItem;
		private Timer timer;
		private bool timerExpired;

		internal PopupMenuAgent( PopupMenuTool popupTool )
		{
			this.popupTool = popupTool;
		}

		public PopupMenuTool PopupTool { get { return this.popupTool; } }

		public PopupControlBase PopupControl { get { return this.popupControl; } }

		public bool IsOpen { get { return this.window != null && this.window.Visible; } }

		public ToolbarsManagerMetrics Metrics { get { return this.popupTool.ToolbarsManager.Metrics; } }

		// An image column is shown when some tool of the menu has an image.
		public bool ShowImages
		{
			get
			{
				foreach ( ToolBase tool in this.popupTool.Tools )
				{
					if ( tool.Image != null )
						return true;
				}
				return false;
			}
		}

		public Size ImageSize { get { return new Size( 16, 16 ); } }

		public Size ImageBaseSize { get { return this.ImageSize; } }

		public bool ShowAddRemoveCheckColumn { get; set; }

		public bool EnforceIsVisibleOnMenus { get; set; }

		public int ShowFullMenuDelayLong { get { return ShowFullMenuDelay; } }

		public bool IsShowFullMenuTimerExpired { get { return this.timerExpired || this.popupTool.ToolbarsManager.AlwaysShowFullMenus; } }

		public void StartTimer( int delay )
		{
			if ( this.timer == null )
			{
				this.timer = new Timer();
				this.timer.Tick += delegate { this.timerExpired = true; this.StopTimer(); };
			}
			this.timer.Interval = Math.Max( 1, delay );
			this.timer.Start();
		}

		public void StopTimer()
		{
			if ( this.timer != null )
				this.timer.Stop();
		}

		public void SetActiveItem( PopupMenuItem item, bool invalidate )
		{
			if ( this.activeItem != null && this.activeItem != item )
				this.activeItem.ClearActive();
			this.activeItem = item;
			if ( invalidate && this.popupControl != null )
				this.popupControl.ControlElement.DirtyChildElements();
		}

		// Closes the submenus opened from this menu's items.
		public void HideAllPopups()
		{
			foreach ( ToolBase tool in this.popupTool.Tools )
			{
				if ( tool.PopupTool != null && tool.PopupTool.MenuAgent.IsOpen && tool.PopupTool.MenuAgent.parentAgent == this )
					tool.PopupTool.MenuAgent.Close();
			}
		}

		internal PopupMenuItem[] CreateItems()
		{
			ArrayList items = new ArrayList();
			foreach ( ToolBase tool in this.popupTool.Tools )
			{
				if ( tool.VisibleResolved )
					items.Add( new PopupMenuItem( this, tool ) );
			}
			return (PopupMenuItem[])items.ToArray( typeof( PopupMenuItem ) );
		}

		// Opens the menu at the screen point, as a submenu of parent when one is given.
		internal void Show( Point point, ToolDropDownLocation location, PopupMenuAgent parent )
		{
			UltraToolbarsManager manager = this.popupTool.ToolbarsManager;
			this.Close();
			this.parentAgent = parent;
			this.timerExpired = false;
			this.activeItem = null;
			this.popupControl = new PopupControlBase( this );
			this.window = new PopupWindow( this.popupControl );
			Size size = this.popupControl.PreferredMenuSize;
			if ( location == ToolDropDownLocation.AboveLeftAligned )
				point.Y -= size.Height;
			else if ( location == ToolDropDownLocation.LeftAlignedDown )
				point.X -= size.Width;
			Rectangle work = Screen.GetWorkingArea( point );
			point.X = Math.Max( work.Left, Math.Min( point.X, work.Right - size.Width ) );
			point.Y = Math.Max( work.Top, Math.Min( point.Y, work.Bottom - size.Height ) );
			this.window.Bounds = new Rectangle( point, size );
			manager.OnPopupOpened( this );
			manager.DropdownCloseupManager.SetActiveMenuAgent( this );
			this.window.Show( manager.Form );
			this.window.Bounds = new Rectangle( point, size );
		}

		internal void Reposition( Point point )
		{
			if ( this.window != null )
				this.window.Location = point;
		}

		internal void Close()
		{
			this.StopTimer();
			if ( this.window == null )
				return;
			this.HideAllPopups();
			PopupWindow window = this.window;
			this.window = null;
			if ( this.activeItem != null )
				this.activeItem.ClearActive();
			this.activeItem = null;
			window.Close();
			window.Dispose();
			this.popupControl = null;
			UltraToolbarsManager manager = this.popupTool.ToolbarsManager;
			if ( manager != null )
				manager.OnPopupClosed( this );
			if ( this.parentAgent != null && this.parentAgent.popupControl != null )
				this.parentAgent.popupControl.ControlElement.DirtyChildElements();
		}
	}

	// The control an open menu draws its items in.
	[ToolboxItem( false )]
	public class PopupControlBase : UltraControlBase
	{
		private PopupMenuAgent menuAgent;
		private PopupMenuControlUIElement element;

		internal PopupControlBase( PopupMenuAgent menuAgent )
		{
			this.menuAgent = menuAgent;
			this.BackColor = SystemColors.Menu;
			this.Font = menuAgent.PopupTool.ToolbarsManager.Font;
		}

		public PopupMenuAgent MenuAgent { get { return this.menuAgent; } }

		public UltraToolbarsManager ToolbarsManager { get { return this.menuAgent.PopupTool.ToolbarsManager; } }

		public ControlUIElementBase ControlElement { get { return this.ControlUIElement; } }

		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				if ( this.element == null )
					this.element = new PopupMenuControlUIElement( this );
				return this.element;
			}
		}

		internal Size PreferredMenuSize { get { return ( (PopupMenuControlUIElement)this.ControlUIElement ).PreferredSize; } }
	}

	// The root element of an open menu: its border and one element per item.
	public class PopupMenuControlUIElement : ControlUIElementBase
	{
		private const int SeparatorHeight = 6;
		private PopupMenuItem[] items;

		internal PopupMenuControlUIElement( PopupControlBase control ) : base( control, control )
		{
			this.items = control.MenuAgent.CreateItems();
		}

		private PopupControlBase PopupControl { get { return (PopupControlBase)this.Control; } }

		public override UIElementBorderStyle BorderStyle
		{
			get { return this.PopupControl.ToolbarsManager.Style == ToolbarStyle.Office2000 ? UIElementBorderStyle.Raised : UIElementBorderStyle.Solid; }
		}

		private int ItemHeight( PopupMenuItem item )
		{
			return Math.Max( TextRenderer.MeasureText( "Wg", this.PopupControl.Font ).Height, this.PopupControl.MenuAgent.ShowImages ? 16 : 0 ) + 6;
		}

		internal Size PreferredSize
		{
			get
			{
				PopupMenuAgent agent = this.PopupControl.MenuAgent;
				ToolbarsManagerMetrics metrics = agent.Metrics;
				int width = 0, height = 0;
				foreach ( PopupMenuItem item in this.items )
				{
					Size text = TextRenderer.MeasureText( item.Text, this.PopupControl.Font );
					Size shortcut = TextRenderer.MeasureText( item.ShortcutText, this.PopupControl.Font );
					width = Math.Max( width, text.Width + shortcut.Width + 16 );
					height += this.ItemHeight( item ) + ( item.Tool.IsFirstInGroupResolved && height > 0 ? SeparatorHeight : 0 );
				}
				int image = agent.ShowImages ? agent.ImageSize.Width + 2 * metrics.MenuitemImagePaddingLeftRight : 0;
				UIElementBorderWidths borders = DrawUtility.CalculateBorderWidths( this.BorderStyle, Border3DSide.All );
				width += image + 2 * metrics.MenuitemImagePaddingLeftRight + metrics.MenuitemTextPaddingLeft + metrics.MenuitemArrowAreaWidth + 2 * metrics.PaddingAroundMenuitem;
				return new Size( width + borders.Left + borders.Right, Math.Max( height, 8 ) + borders.Top + borders.Bottom );
			}
		}

		// The pointer over an item's text, image or arrow is over the item.
		public override UIElement ElementFromPoint( Point point )
		{
			UIElement element = base.ElementFromPoint( point );
			for ( UIElement e = element; e != null; e = e.Parent )
			{
				if ( e is PopupMenuItemUIElement )
					return e;
			}
			return element;
		}

		protected override void PositionChildElements()
		{
			UIElementsCollection old = this.ChildElements;
			this.childElementsCollection = null;
			Rectangle rect = this.RectInsideBorders;
			int y = rect.Y;
			foreach ( PopupMenuItem item in this.items )
			{
				if ( item.Tool.IsFirstInGroupResolved && y > rect.Y )
				{
					ToolSeparatorUIElement separator = (ToolSeparatorUIElement)UIElement.ExtractExistingElement( old, typeof( ToolSeparatorUIElement ), true );
					if ( separator == null )
						separator = new ToolSeparatorUIElement( this );
					separator.Initialize( false, this.PopupControl.ToolbarsManager.Style );
					separator.Rect = new Rectangle( rect.X, y, rect.Width, SeparatorHeight );
					this.ChildElements.Add( separator );
					y += SeparatorHeight;
				}
				PopupMenuItemUIElement element = null;
				foreach ( UIElement candidate in old )
				{
					if ( candidate.GetType() == typeof( PopupMenuItemUIElement ) && ( (PopupMenuItemUIElement)candidate ).MenuItem == item )
					{
						element = (PopupMenuItemUIElement)candidate;
						break;
					}
				}
				if ( element != null )
					old.Remove( element );
				else
					element = new PopupMenuItemUIElement( this, item );
				element.Rect = new Rectangle( rect.X, y, rect.Width, this.ItemHeight( item ) );
				element.Enabled = item.Enabled;
				element.DirtyChildElements( false );
				this.ChildElements.Add( element );
				y += element.Rect.Height;
			}
			foreach ( UIElement element in old )
				element.Dispose();
		}
	}

	// The borderless window an open menu appears in; it does not take the focus.
	internal class PopupWindow : Form
	{
		internal PopupWindow( PopupControlBase control )
		{
			this.FormBorderStyle = FormBorderStyle.None;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.Manual;
			control.Dock = DockStyle.Fill;
			this.Controls.Add( control );
		}

		protected override bool ShowWithoutActivation { get { return true; } }

		// A popup tool window that a click does not activate, so the menu's form stays active.
		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				cp.Style |= unchecked( (int)0x80000000 );	// WS_POPUP
				cp.ExStyle |= 0x08000000 | 0x00000080 | 0x00000008;	// WS_EX_NOACTIVATE, WS_EX_TOOLWINDOW, WS_EX_TOPMOST
				return cp;
			}
		}
	}
}
