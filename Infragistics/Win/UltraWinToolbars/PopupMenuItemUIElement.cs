/*
 * Draws and drives one entry of a toolbar's dropdown menu. The drawing overrides choose borders
 * and paint the icon column for the Office2000 and OfficeXP styles. PositionChildElements rebuilds
 * the children each layout, reusing old instances: checkmark, image, caption, then either an
 * inline editor or the shortcut text and submenu arrow. The mouse overrides share state with the
 * UltraToolbarsManager (LeftButtonDownOnMenuItem, DropdownCloseupManager) and the PopupMenuAgent
 * (active item, timer, open popups), and they route clicks through one private OnClick.
 * AddRemoveButtonsUIElement reuses this layout with a small down arrow, different borders and a
 * hover flag.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.ComponentModel;
using System.Resources;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinToolbars
{
	#region PopupMenuItemUIElement class
	
	/// <summary>
	/// UI element for ContextMenu or ToolbarsManager.Tools of style PopupMenu
	/// </summary>
	public class PopupMenuItemUIElement : UIElement, IPopupElement, IProvideToolElementResizeInfo
	{
		// system menu command ids whose images are colormapped to the control text color
		private const int SystemMenuMinimize = 0xF020;
		/// <summary>
		/// These constants are compared with the MenuID of a PopupMenuItem.StyleComboBoxTool in
		/// PositionChildElements. Those items get a color map that replaces Magenta with
		/// SystemColors.ControlText, instead of the map the manager supplies.
		/// </summary>
		private const int SystemMenuClose = 0xF060;
		private const int SystemMenuRestore = 0xF120;

		/// <summary>
		/// Stamped in the finally block of the private OnClick. A second click that arrives within
		/// SystemInformation.DoubleClickTime of it, and was not preceded by a mouse down on this
		/// element, is dropped.
		/// </summary>
		private DateTime lastDoubleClickTime = DateTime.MinValue;
		/// <summary>
		/// Set by OnMouseDown and cleared in OnClick's finally block. While it is true the
		/// double-click time check is skipped, so a normal press-and-release on this element is
		/// always handled.
		/// </summary>
		private bool dontHandleNextClick = false;

		/// <summary>
		/// Constructs a new PopupMenuItemUIElement
		/// </summary>
		/// <param name="parent">Parent UIElement</param>
		/// <param name="menuItem">
		/// PopupMenuItem associated with this element, can also be a subclass 
		/// of this class which requires special handling
		/// </param>
		internal PopupMenuItemUIElement( UIElement parent, PopupMenuItem menuItem ) : base( parent )
		{
			// MenuItem reads this context back with an 'as' cast, and every other member depends
			// on it, so it must be a PopupMenuItem; SetMenuItem can later swap it.
			this.PrimaryContext = menuItem;
		}

		/// <summary>
		/// Retrieves the border sides.
		/// </summary>
		public override Border3DSide BorderSides
		{
			// Precedence: customizing beats the Office2000 recent-use ridges, which beat the
			// OfficeXP active border. Every other case draws no sides.
			get
			{
				// always draw all borders while the item is being customized
				//
				if ( this.MenuItem.IsBeingCustomized )
					return Border3DSide.All;

				// Do not show ridges around every menu item by default. Instead, 
				// mark the ones that were not recently used as such by drawing the borders
				// and menu icon area using the more expanded area color.
				//
                if ( this.MenuItem.RecentlyUsed == false
					&& this.ToolbarsManager.AlwaysShowFullMenus == false
					&& this.ToolbarsManager.Style == ToolbarStyle.Office2000 )
				{
					// The sides are built up bit by bit. For example, item 2 of 5 whose neighbour
					// at index 1 is recently used and at index 3 is not gets Top only; the first
					// or last item always gets that edge from IsMarkedAsRecentlyUsed.
					Border3DSide borderSides = 0;

					if ( this.IsMarkedAsRecentlyUsed(true) )
						borderSides |= Border3DSide.Top;

					if ( this.IsMarkedAsRecentlyUsed(false) )
						borderSides |= Border3DSide.Bottom;

					return borderSides;
				}

				// if an item is active, draw it with borders
				if ( this.MenuItem.DrawAsActive 
					&& this.ToolbarsManager.Style == ToolbarStyle.OfficeXP )
					return Border3DSide.All;

				// Recently used or inactive items in either style, and every active item outside
				// OfficeXP, land here.
				return 0;
			}
		}

		/// <summary>
		/// Returns the border style for this UIElement
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				// An active item has a solid border only in OfficeXP. In Office2000 active items
				// draw no border here, even if they are not recently used.
				if ( this.MenuItem.DrawAsActive )
				{
					if ( this.ToolbarsManager.Style == ToolbarStyle.OfficeXP )
						return UIElementBorderStyle.Solid;
					
					return UIElementBorderStyle.None;
				}

				// Items that were not recently used get a recessed border when 
				// we aren't in the expanded mode.
				//
				if ( this.MenuItem.RecentlyUsed == false 
							&& this.ToolbarsManager.Style == ToolbarStyle.Office2000 )
					return UIElementBorderStyle.InsetSoft;

				return UIElementBorderStyle.None;
			}
		}

		/// <summary>
		/// Get or set the cursor to use
		/// </summary>
		public override Cursor Cursor
		{
			get
			{
				// The resize cursor is offered only while customizing, and only when
				// PointInAdjustableArea accepts the current mouse position converted to this
				// control's client coordinates.
				if ( this.ToolbarsManager.Customizing )
				{
					// See if there is an adjustable area
					if ( this.PointInAdjustableArea( this.Control.PointToClient( Cursor.Position ) ) )
						return this.ToolbarsManager.CustomizeToolResizeCursorEW;
				}

				return base.Cursor;
			}
		}

		/// <summary>
		/// Draws a UIElement's background
		/// </summary>
		/// <param name="drawParams">UIElementDrawParams</param>
        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
            // The base fills the whole element first; the icon column is painted over its left
            // part afterwards.
            base.DrawBackColor(ref drawParams);

            // Only do in Office XP mode
            if ( this.ToolbarsManager.Style	== ToolbarStyle.OfficeXP )
            {
				if ( this.MenuItem.DrawAsActive == false )
				{
					if ( this.MenuAgent.ShowImages ||
						this.MenuAgent.ShowAddRemoveCheckColumn )
					{
						// The column starts at the element's left edge. Without images it is only
						// PaddingAroundMenuitem wide; with images it is image width + 2 * image
						// padding + outer padding. For example 16 + 2*2 + 1 = 21.
						int imageAreaWidth = 0;
						Rectangle iconAreaRect = this.Rect;

						if ( this.MenuAgent.ShowImages == false )
							iconAreaRect.Width = this.MenuAgent.Metrics.PaddingAroundMenuitem;
						else
						{
							Size imageSize = this.MenuAgent.ImageSize; 
							imageAreaWidth = imageSize.Width;

							iconAreaRect.Width = imageAreaWidth + 
								2 * this.MenuAgent.Metrics.MenuitemImagePaddingLeftRight + 
								this.MenuAgent.Metrics.PaddingAroundMenuitem;
						}

						// if we are showing the add/remove check column then compensate for the check mark
						if (this.MenuAgent.ShowAddRemoveCheckColumn == true )
						{	
							Size checkmarkElementSize = this.ToolbarsManager.CheckMarkElementSize ;

							// The add/remove check column widens the strip by the checkmark width
							// plus 2. For example, a 13 pixel checkmark turns 21 into 36.
							iconAreaRect.Width += 2 + checkmarkElementSize.Width ;
						}

                        Brush iconAreaBrush;
                        // Order matters. A pressed item that is not drawn with a checkmark gets
                        // the pressed highlight, unless the check column is shown. Otherwise
                        // not-recently-used items in collapsed menus get the expanded color, and
                        // all others get the normal icon area color.
                        if (!this.MenuItem.DrawStateUsingCheckmark &&
                            this.MenuItem.DrawAsPressed &&
                            !this.MenuAgent.ShowAddRemoveCheckColumn)
                        {
                            iconAreaBrush = new SolidBrush(XPItemColor.HighlightStateToolPressed);
                        }
                        else if (!this.MenuItem.RecentlyUsed && !this.ToolbarsManager.AlwaysShowFullMenus)
                        {
                            // use the fully expanded area color for items that are not recently used
                            iconAreaBrush = new SolidBrush(XPItemColor.MenuIconAreaExpanded);
                        }
                        else
                        {
                            iconAreaBrush = new SolidBrush(XPItemColor.MenuIconArea);
                        }

                        drawParams.Graphics.FillRectangle(iconAreaBrush, iconAreaRect);
                        // Each paint creates its own brush and disposes it right after the fill.
                        iconAreaBrush.Dispose();
					}
				}
			}
			// when in Office Mode... and the item is active... paint the 
			// icon area with the activeitem color
			else if ( this.ToolbarsManager.Style == ToolbarStyle.Office2000 && this.MenuItem.DrawAsActive )
            {
                // Don't draw this back color if that other area won't be painted
                if (this.MenuAgent.ShowImages || this.MenuAgent.ShowAddRemoveCheckColumn)
                {
                    // BackColor and Image are requested, and InitAppearance is passed false for the
                    // active flag.
                    AppearanceData appearance = new AppearanceData();
                    AppearancePropFlags flags = AppearancePropFlags.BackColor | AppearancePropFlags.Image;
                    this.MenuItem.InitAppearance(ref appearance, ref flags, false);

                    // If the item has an image, then we need to
                    // paint the icon area with the menu active tool color
                    //
                    bool paintAsActiveTool = false;

                    // The image only counts if DisplayImage is set and the image can actually be
                    // resolved, directly or through the ImageList.
                    if (this.MenuItem.DisplayImage && appearance.Image != null)
                    {
                        Image image = appearance.GetImage(this.MenuItem.ImageList);

                        if (image != null)
                            paintAsActiveTool = true;
                    }

                    if (paintAsActiveTool || this.MenuAgent.ShowAddRemoveCheckColumn)
                    {
                        Rectangle area = this.RectInsideBorders;

                        // The painted block is the adjusted image rect width + 2 when there is an
                        // image, otherwise the checkmark width + 2. It starts at the left edge
                        // inside the borders.
                        if (paintAsActiveTool)
                            area.Width = this.MenuItem.GetAdjustedPopupMenuItemImageRect(this).Width + 2;
                        else
                            area.Width = this.ToolbarsManager.CheckMarkElementSize.Width + 2;

                        Rectangle borderArea = area;
                        // DrawBackColor gets the block plus a border rect one pixel larger on
                        // every side.
                        borderArea.Inflate(1, 1);

                        DrawUtility.DrawBackColor(drawParams.Graphics, ref appearance, area, borderArea, true);
                    }
                }
			}
		}

		/// <summary>
		/// Draws the foreground of the element and the drag insertion point.
		/// </summary>
		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			base.DrawForeground( ref drawParams );

			// The drag insertion marker is drawn only when an insertion point is set, the dragged
			// tool is not this item's own tool, and the insertion point's VTool has this element
			// as its UIElement.
			if ( this.ToolbarsManager.IsOnDragInsertionPointSet() &&
				this.ToolbarsManager.ToolBeingDragged != this.MenuItem.Tool && 
				this.ToolbarsManager.ToolDragPointInfo.VToolContainingInsertionPoint != null &&
				this.ToolbarsManager.ToolDragPointInfo.VToolContainingInsertionPoint.UIElement == this )
				UltraToolbarsManager.DrawInsertionPoint( false, this.ToolbarsManager.ToolDragPointInfo.DrawInsertionPointAtFarEnd, this, ref drawParams );
		}

		/// <summary>
		/// Returns the object of the specified type that this
		/// element is associated with. Can be overridden if
		/// it does not have a PrimaryContext or is not to rely
		/// on its PrimaryContext.
		/// </summary>
		/// <param name="type">Type of context requested</param>
		/// <param name="checkParentElementContexts">If true, parent elements will be checked to see if one of their contexts is the desired type. If multiple parent elements have the context, the nearest one is returned.</param>
		/// <returns>The associated object or null if not found.</returns>
		public override object GetContext(Type type, bool checkParentElementContexts)
		{
			if ( type != null )
			{
				// Requests for ToolBase or any subclass are answered with the item's Tool
				// directly. When the Tool is null they fall through to the base lookup.
				if ( type == typeof(ToolBase) ||
					type.IsSubclassOf(typeof(ToolBase)) )
				{
					if ( this.MenuItem.Tool != null )
						return this.MenuItem.Tool;
				}
			}

			return base.GetContext (type, checkParentElementContexts);
		}

		/// <summary>
		/// Called to initialize the formatting properties (appearance) to use when drawing the element
		/// </summary>
		/// <param name="appearance">Starting appearance value for the UIElement</param>
		/// <param name="requestedProps">Bit field of properties that still need to be resolved</param>
        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
			// The item's DrawAsActive flag is passed on, so a hovered entry resolves its active
			// appearance.
			this.MenuItem.InitAppearance( ref appearance, ref requestedProps, this.MenuItem.DrawAsActive );
		}

		/// <summary>
		/// Called when the user has clicked on this element with the left mouse button
		/// </summary>
		protected override void OnClick()
		{
			// Passing null makes the private OnClick call base.OnClick rather than base.OnMouseUp.
			// The comment there says this avoids firing the native Click event; double clicks take
			// the same route.
			this.OnClick( null ); 
		}

		/// <summary>
		/// Called when the element is double clicked with the left mouse button.
		/// </summary>
		/// <param name="adjustableArea"> True if the point is in the element's adjustable area.</param>
		protected override void OnDoubleClick( bool adjustableArea )
		{
			// do the same as OnClick because of the menus
			this.OnClick();
		}

		/// <summary>
		/// Invoked after the element gets drawn.
		/// </summary>
        /// <param name="drawParams"></param>
		protected override void OnAfterDraw( ref UIElementDrawParams drawParams )
		{
			// The broken focus rectangle marks the item being customized. The drag marker below
			// uses the same condition as DrawForeground, so it ends up on top of the focus
			// rectangle.
			if ( this.MenuItem.IsBeingCustomized )
				this.ToolbarsManager.DrawRotatedOffsetBrokenFocusRect( this, ref drawParams );

			if ( this.ToolbarsManager.IsOnDragInsertionPointSet() &&
				this.ToolbarsManager.ToolBeingDragged != this.MenuItem.Tool &&
				this.ToolbarsManager.ToolDragPointInfo.VToolContainingInsertionPoint != null &&
				this.ToolbarsManager.ToolDragPointInfo.VToolContainingInsertionPoint.UIElement == this )

				UltraToolbarsManager.DrawInsertionPoint( false, this.ToolbarsManager.ToolDragPointInfo.DrawInsertionPointAtFarEnd, this, ref drawParams );
		}

		/// <summary>
		/// Called when the user has pressed the left mouse button down while over this UIElement
		/// </summary>
		/// <param name="e">Mouse information</param>
		/// <param name="adjustableArea">True if mouse point is in the adjustable area</param>
		/// <param name="captureMouseForElement">In/Out, reference to the element to capture the mouse for</param>
		/// <returns>True if mouse event was handled</returns>
		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			// Used to indicate whether the left mousebutton was pressed.
			//
            this.ToolbarsManager.LeftButtonDownOnMenuItem = 
				((int)MouseButtons.Left & (int)e.Button) == (int)MouseButtons.Left;

			// Set before the customizing check, so the release that follows this press skips the
			// double-click time filter in OnClick.
			this.dontHandleNextClick = true;

			// While customizing, the press is reported as handled and nothing below runs: no edit
			// deactivation, no popup handling.
			if ( this.ToolbarsManager.Customizing )
				return true;

			// If a tool is being edited then deactivate it.
			if ( this.ToolbarsManager.ToolBeingEdited != null &&
				this.ToolbarsManager.ToolBeingEdited != this.MenuItem.Tool &&
				this.ToolbarsManager.ToolBeingEdited.OwnerIsMenu 
				&& this.ToolbarsManager.ToolBeingEdited.OwningMenu == this.MenuAgent.PopupTool )
			{
				// Only an editor open on a different tool in this same popup menu is closed. A
				// press on the tool being edited leaves its editor alone.
				this.ToolbarsManager.DeactivateToolBeingEdited();

				if ( this.MenuItem.DrawAsActive == false )
				{
					// If this item was not yet drawn as active, its appearance is refreshed and
					// all visible siblings are dirtied, so the editor's old look is repainted.
					this.MenuItem.EnsureProperAppearance();

					// Dirty visible items so they will get repainted
					if ( this.MenuAgent.PopupControl != null &&
						this.MenuAgent.PopupControl.ControlElement != null )
						this.MenuAgent.PopupControl.ControlElement.DirtyChildElements();
				}
			} 

			// The base handling runs after the editor is closed and before the popup toggling
			// below, and its result is what this method returns.
			bool ret = base.OnMouseDown (e, adjustableArea, ref captureMouseForElement);

			// Hide the menu on press up if the initial press brought
			// it up
			//
			if ( e.Button == MouseButtons.Left
				&& this.MenuItem.IsPopup )
			{
				// initialize appearance data
				if ( this.MenuItem.DrawAsActive == false )
				{
					this.MenuItem.EnsureProperAppearance( );
				}

				// A left press on an active submenu item hides every popup of this agent, stops
				// the expand timer, then shows this item's submenu again without selecting its
				// first entry. Mouse capture is suspended first.
				if ( this.MenuItem.DrawAsActive )
				{
					// When we hide the popups we don't want to capture the mouse
					// because this removes focus from the popup and causes its
					// OnDeactivate method to get invoked.
					//
					this.ToolbarsManager.DropdownCloseupManager.SuspendCapturing();

					// HideAllPopups runs after SuspendCapturing; the comment above explains why
					// capturing must be off while popups hide.
					this.MenuAgent.HideAllPopups();
					this.MenuAgent.StopTimer();

					this.ShowDropdown( false, false );
				}
			}

			return ret;
		}

		/// <summary>
		/// Called when the mouse pointer has entered this item.
		/// </summary>
		protected override void OnMouseEnter( )
		{
			// While customizing, hover has no effect at all, not even the base enter handling.
			if ( this.ToolbarsManager.Customizing )
				return;

			base.OnMouseEnter( );

			// If the menu being edited belongs to the same tool's menu then 
			// bail now.
			if ( this.ToolbarsManager.ToolBeingEdited != null &&
				this.ToolbarsManager.ToolBeingEdited.OwnerIsMenu 
				&& this.ToolbarsManager.ToolBeingEdited.OwningMenu == this.MenuAgent.PopupTool )
				return;
			
			// initialize appearance data
			this.MenuItem.EnsureProperAppearance( );

			// EnsureProperAppearance decides DrawAsActive. Disabled or otherwise inactive items
			// stop here, after the base handling but before any popup work.
			if ( this.MenuItem.DrawAsActive == false )
				return;

			// The item's children are dirtied and the parent invalidated, so the highlight
			// repaints across the whole menu row.
			this.DirtyChildElements( );
			this.Parent.Invalidate( );

			// pass along the current active item to the MenuAgent
			this.MenuAgent.SetActiveItem( this.MenuItem, true );

			// Hide all popups
			this.MenuAgent.HideAllPopups( );

			// The close-up manager first tracks this menu's agent. Sibling popups of this agent
			// and of the owning menu's agent are hidden next, so only one cascade stays open.
			this.ToolbarsManager.DropdownCloseupManager.SetActiveMenuAgent( this.MenuAgent );

			// get the containing menu popup and make sure any other 
			// popups in the menu are hidden
			if ( this.MenuAgent.PopupTool != null && 
				this.MenuAgent.PopupTool.OwnerIsMenu )
				this.MenuAgent.PopupTool.OwningMenu.MenuAgent.HideAllPopups();

			// Until the show-full-menu timer has expired, each hover restarts it with the long
			// delay, which postpones expanding the menu.
			if ( this.MenuAgent.IsShowFullMenuTimerExpired == false )
			{
				// Restart the timer			
				this.MenuAgent.StopTimer();

				// Set the timer to the longer delay if we haven't expanded yet
				this.MenuAgent.StartTimer( this.MenuAgent.ShowFullMenuDelayLong );
			}

			// For an enabled submenu item, the close-up manager switches to the child popup's
			// agent, the timer stops, and the child opens as if focus were lost, without selecting
			// its first entry.
			if ( this.MenuItem.Enabled && this.MenuItem.IsPopup )
			{
				this.ToolbarsManager.DropdownCloseupManager.SetActiveMenuAgent( this.MenuItem.Tool.PopupTool.MenuAgent );

				this.MenuAgent.StopTimer();
				this.ShowDropdown( true, false );
			}
		}

        /// <summary>
        /// Called when the mouse leaves this element.
        /// </summary>
        protected override void OnMouseLeave()
        {
            // While customizing, the mouse leave is ignored entirely, as hover is in OnMouseEnter.
            if (this.ToolbarsManager.Customizing)
                return;

            base.OnMouseLeave();

            // initialize appearance data
            if (this.MenuAgent.IsOpen)
            {
                // Appearance is recomputed only while the menu agent is open. This runs after the
                // base handling, so the item drops its hover look.
                this.MenuItem.InitAppearance();
                this.DirtyChildElements();
            }
        }

        /// <summary>
        /// Called when the user releases a mouse button.
        /// </summary>
        /// <param name="e">Mouse eventargs</param>
        protected override bool OnMouseUp( MouseEventArgs e )
        {
			// A release outside this element's rect gets only the base handling. A release inside
			// is treated as a click.
			if ( this.Rect.Contains( new Point( e.X, e.Y ) ) == false )
				return base.OnMouseUp( e );

			return this.OnClick(e);
        }

		/// <summary>
		/// Called to check if the point passed in is in the UIElement's adjustable area. The meaning of adjustable area is dependent upon the area of the element that is being represented i.e. this may be the border of a dock area.
		/// </summary>
		/// <param name="point">The point to be tested, in client coordinates</param>
		/// <returns>True if the point is in the adjustable area</returns>
		public override bool PointInAdjustableArea(Point point)
		{
			// Edge resizing needs a tool whose width can be set, and that tool must be the one
			// being customized. The hit test then uses the split line edge of this element's rect.
			if ( this.MenuItem.Tool == null ||
				// First make sure this tool has a width before checking if it can
				// be set
				this.MenuItem.Tool.CanSetToolWidth == false ||
				this.MenuItem.IsBeingCustomized == false )
				return false;

			return UltraToolbarsManager.IsPointInEdgeAdjustableArea( PopupMenuParts.SplitLine, this.Rect, point );
		}

		#region IProvideToolResizeInfo methods
		/// <summary>
		/// Returns true if this tool can be resized horizontally
		/// </summary>
		bool IProvideToolElementResizeInfo.CanResizeWidth
		{
			get
			{
				// These are the same three conditions PointInAdjustableArea checks before its hit
				// test.
				Infragistics.Win.UltraWinToolbars.ToolBase tool = this.MenuItem.Tool;

				return ( tool != null &&
					tool.CanSetToolWidth == true &&
					this.MenuItem.IsBeingCustomized == true );
			}
		}
	

		/// <summary>
		/// Returns true if this tool can be resized vertically
		/// </summary>
		bool IProvideToolElementResizeInfo.CanResizeHeight
		{
			// Height can't be adjusted ever for menu items
			get { return false; }
		}

		#endregion IProvideToolResizeInfo methods

		#region IPopupElement methods

		/// <summary>
		/// This displays a dropdown (if IsInDropdownMode is false) containing the current value based on the current style
		/// </summary>
		/// <param name="lostFocus">True if control is losing focus.</param>
		void IPopupElement.ShowDropdown( bool lostFocus )
		{
			// Used through the IPopupElement interface, this path selects the first item of the
			// submenu, unlike the hover and mouse down paths.
			if ( this.MenuItem.IsPopup )
				this.ShowDropdown( lostFocus, true );
		}


		#endregion // IPopupElement methods

		#region Properties

		/// <summary>
		/// The associated PopupMenuItem
		/// </summary>
		internal PopupMenuItem MenuItem
		{
			// Returns null if the PrimaryContext is not a PopupMenuItem, and most members
			// dereference this without checking.
			get { return this.PrimaryContext as PopupMenuItem; }
		}

		/// <summary>
		/// The associated PopupMenuAgent
		/// </summary>
		internal PopupMenuAgent MenuAgent
		{
			// The agent, control and manager are all reached through this element's Control cast
			// to PopupControlBase. The element must therefore be hosted in a PopupControlBase.
			get { return this.PopupControl.MenuAgent; }
		}

		/// <summary>
		/// The associated PopupControl
		/// </summary>
		internal PopupControlBase PopupControl
		{
			get
			{
				// This is a direct cast, so a host control of any other type throws an
				// InvalidCastException.
				return (PopupControlBase)this.Control;
			}
		}        

		/// <summary>
		/// The associated ToolbarsManager
		/// </summary>
		internal UltraToolbarsManager ToolbarsManager
		{ 
			get
			{
				return this.PopupControl.ToolbarsManager;
			}
		}

		#endregion Properties

		#region Private/Internal methods

		/// <summary>
		/// This replaces the context that the constructor set, which lets the same element be
		/// reused for a different item.
		/// </summary>
		internal void SetMenuItem( PopupMenuItem menuItem )
		{
			this.PrimaryContext = menuItem;
		}

		/// <summary>
		/// Reports whether the neighbour before or after this item in its parent collection is
		/// recently used. The first item, a missing collection and the last item when looking
		/// forward all return true, so those edges always get a ridge.
		/// </summary>
		private bool IsMarkedAsRecentlyUsed( bool before )
		{
			int index = this.MenuItem.Index;

			// the first item always gets a ridge
			//
			if ( index == 0 )
				return true;

			ToolsCollection tools = this.MenuItem.ParentCollection;

			// should never happen
			//
			if ( tools == null )
				return true;
			
			// For example, at index 3 with before true this returns tools[2].RecentlyUsed; with
			// before false and Count 4 it falls through to true.
			if ( before )
			{
				if ( index > 0 )
					return tools[index - 1].RecentlyUsed;
			}
			else if ( index < tools.Count - 1 )
				return tools[index + 1].RecentlyUsed;

			return true;
		}

		/// <summary>
		/// This is the single click path for mouse up, OnClick and OnDoubleClick. A press must have
		/// been recorded on a menu item, and each press is consumed here once. The double-click
		/// window, customizing, disabled state and editor items then filter the click. Only what
		/// remains runs the base click and the item's own OnClick.
		/// </summary>
		private bool OnClick( MouseEventArgs e )
		{
			bool ret = false;
			DateTime time = DateTime.Now;
			DateTime lastDoubleClickTime = this.lastDoubleClickTime;

			// Without a recorded left press, the method returns early. This happens before the try
			// block, so the timestamp and flag are not reset.
			if ( this.ToolbarsManager.LeftButtonDownOnMenuItem == false )
				return ret;

			// Reset our flag in case the double-click time expires.
			//
			this.ToolbarsManager.LeftButtonDownOnMenuItem = false;

			try
			{
				// When no mouse down came first, as with a double click, a click within the system
				// double-click time of the last one is ignored. For example, if the last click was
				// 300 ms ago and the limit is 500 ms, the click is dropped.
				if ( this.dontHandleNextClick == false )
				{
					if ( time.Subtract( lastDoubleClickTime ).TotalMilliseconds < SystemInformation.DoubleClickTime )
						return ret;
				}

				if ( this.ToolbarsManager.Customizing )
					return ret;

				if ( this.MenuItem.Enabled == false )
					return ret;

				// If the item is associated with an editor then put
				// it into edit mode
				if ( this.MenuItem.Editor != null )
				{
					// Setting IsInEditMode may not succeed, so it is read back before focus moves
					// to the editor. Editor items never reach the item's own OnClick.
					this.MenuItem.IsInEditMode = true;

					if ( this.MenuItem.IsInEditMode )
						this.MenuItem.Editor.Focus();

					return ret;
				}

				// A real mouse release runs base.OnMouseUp, and its result becomes the return
				// value. The null route reports false.
				if ( e != null )
					ret = base.OnMouseUp( e ); // Call OnClick and fire stuff
				else
				{
					// Call the base OnClick so we do not fire the native Click event.
					//
					base.OnClick();
				}

				// clear the left button down state of the item
				// 
				this.MenuItem.ClearLeftButtonDown();

				// initialize appearance data
				if ( this.MenuItem.DrawAsActive == false )
				{
					this.MenuItem.EnsureProperAppearance( );
				}

				// Only an item that ends up active fires. With the add/remove check column its
				// children are fully dirtied to redraw the check. Otherwise popups are hidden
				// first unless the item is itself a submenu.
				if ( this.MenuItem.DrawAsActive )
				{
					if ( this.MenuAgent.ShowAddRemoveCheckColumn )
						this.DirtyChildElements( true );
					else
					{
						// cascaded popups may exist - close them before the
						// resorting of the items
						// 
						if ( this.MenuItem.IsPopup == false )
						{
							// Cascaded popups are closed before the item's OnClick, because that
							// call may re-sort the items.
							this.ToolbarsManager.PopupManager.HidePopups( );
						}						

					}

                    // If no popup control is current after this call, the remaining popups are
                    // hidden as well.
                    this.MenuItem.OnClick();

					// if no popup is open anymore, close the remaining popups
					//
					if ( this.ToolbarsManager.CurrentPopupControl == null )
						this.ToolbarsManager.HidePopups( null, false, true );
				}
			}
			finally
			{
				// Reset last mouse button down time.
				this.lastDoubleClickTime = DateTime.Now;

				// Reset the flag to indicate we should handle the next click
				//
				this.dontHandleNextClick = false;
			}

			// This is false unless base.OnMouseUp ran and returned true.
			return ret;
		}

		/// <summary>
		/// Nothing is shown for items without a submenu or when the agent has no popup control.
		/// </summary>
		private void ShowDropdown( bool lostFocus, bool selectFirstItem )
		{
			if ( this.MenuItem.IsPopup == false )
				return;

			System.Windows.Forms.Control control = this.MenuAgent.PopupControl;

			if ( control == null )
				return;

			// The anchor point and the exclusion rect are converted from this control's client
			// coordinates to screen coordinates, then passed with BelowRight placement.
			this.MenuItem.ShowItemPopup( 
				control, Control.PointToScreen( this.GetPoint() ), Control.RectangleToScreen(this.GetRect()), DropDownPosition.BelowRight, lostFocus, selectFirstItem, false, true );
		}

		/// <summary>
		/// The submenu is anchored at the right edge of GetRect and at the top of this item. In
		/// OfficeXP that is the edge of the whole menu, not of this item.
		/// </summary>
		private Point GetPoint()
        {
			// We do not want to use the rect of the menu item element but rather
			// the rect of the popup menu element as this is going to be used to
			// position the submenu popup
			//
			return new Point( this.GetRect().Right, this.Rect.Top );
		}

		/// <summary>
		/// In OfficeXP this returns the rect of the enclosing PopupMenuControlUIElement, if there
		/// is one. In every other case it returns this item's own rect.
		/// </summary>
		private Rectangle GetRect()
		{
			if ( this.ToolbarsManager.Style == ToolbarStyle.OfficeXP )
			{
				PopupMenuControlUIElement menuElement = this.GetAncestor( typeof( PopupMenuControlUIElement ) ) as PopupMenuControlUIElement;

				if ( menuElement != null )
				{
					// For example, a menu rect of (0,0,150,200) becomes (1,1,148,198).
					Rectangle parentRect = menuElement.Rect;

					// we need to deflate by one because the menu function that will
					// use this rect inflates it by one - we want to get back the
					// original rect
					parentRect.Inflate( -1, -1 );
					return parentRect;
				}
                else
                {
                    return this.Rect;
                }
			}

			return this.Rect;
		}
	
		#endregion Private/Internal methods
		
		#region Overridden positioning methods

		/// <summary>
		/// Positions the child elements of this element.
		/// </summary>
		protected override void PositionChildElements()
		{
			// get the rect inside the borders
			Rectangle rectInsideBorders = this.RectInsideBorders;
			// An active item lays its text out over the full rect; an inactive one uses the area
			// inside its borders.
			Rectangle textArea = this.MenuItem.DrawAsActive ? this.Rect : rectInsideBorders;
				
			Rectangle contentRect = new Rectangle(0, 0, 0, 0);

			// This width is saved before the add/remove column shifts the icon rect, so the text
			// offset below still includes the full icon area.
			Rectangle iconAreaRect = this.MenuItem.GetAdjustedPopupMenuItemImageRect( this );

			// include the image adjustment inside the popup menu item text area
			int imageAndMarginAreaWidth = iconAreaRect.Width;

			// The old collection is kept in oldElements and the field is nulled. Each child added
			// below is either pulled out of oldElements by ExtractExistingElement or created new.
			UIElementsCollection oldElements = this.ChildElements;

			this.childElementsCollection = null;

			// Show Add/Remove Buttons
			if (MenuAgent.ShowAddRemoveCheckColumn)
			{
				Size checkmarkElementSize = this.ToolbarsManager.CheckMarkElementSize ;

				if (this.MenuItem.IsCheckedAsVisible)
				{
					Rectangle checkmarkRect = this.Rect;
					checkmarkRect.Size = checkmarkElementSize;
					// The check is one pixel from the left and centred vertically. For example, a
					// 13 pixel check in a 22 pixel row is offset by (22 - 13) / 2 = 4.
					checkmarkRect.Offset(1, (this.Rect.Height - checkmarkElementSize.Height) / 2);

					CheckMarkUIElement checkmarkElement = (CheckMarkUIElement)UIElement.ExtractExistingElement( oldElements, typeof( CheckMarkUIElement ), true );

					if ( checkmarkElement == null )
						checkmarkElement = new CheckMarkUIElement ( this, this.ToolbarsManager );

					checkmarkElement.SetActiveState( this.MenuItem.DrawAsActive );
					checkmarkElement.Rect = checkmarkRect;

					this.ChildElements.Add( checkmarkElement );
				}

				// The image area moves right past the check column. For example, a 13 pixel check
				// shifts it by 14, or by 15 in OfficeXP, and narrows it by the same amount.
				int xDelta = checkmarkElementSize.Width + 1;

				// Office XP has a line around the checkmark area
				if (this.ToolbarsManager.Style == ToolbarStyle.OfficeXP)
					xDelta++;

				iconAreaRect.X += xDelta ;
				iconAreaRect.Width -= xDelta;
			}

			// In OfficeXP a checkmark-style item draws its checked state as a checkmark in the
			// icon rect. In Office2000 the PopupMenuItemImageAreaUIElement is used instead; only
			// if neither applies is the real image considered.
			if ( this.ToolbarsManager.Style == ToolbarStyle.OfficeXP &&
				this.MenuItem.DrawStateUsingCheckmark )
			{
				if (this.MenuItem.DrawAsPressed)
				{
					CheckMarkUIElement checkmarkElement = (CheckMarkUIElement)UIElement.ExtractExistingElement( oldElements, typeof( CheckMarkUIElement ), true );

					if ( checkmarkElement == null )
						checkmarkElement = new CheckMarkUIElement ( this, this.ToolbarsManager );
					
					checkmarkElement.SetActiveState( this.MenuItem.DrawAsActive );
					// The checkmark fills the whole remaining icon rect, after any add/remove
					// column shift.
					checkmarkElement.Rect = iconAreaRect;

					// add the child element to the child elements collection
					this.ChildElements.Add( checkmarkElement );
				}
			}
			else if ( this.ToolbarsManager.Style == ToolbarStyle.Office2000 && 
				this.MenuItem.DrawStateUsingCheckmark && this.MenuItem.DrawAsPressed )
			{
				// Office2000 uses this same image area element for the checked state and for items
				// with an image.
				PopupMenuItemImageAreaUIElement imageElement = (PopupMenuItemImageAreaUIElement)UIElement.ExtractExistingElement( oldElements, typeof( PopupMenuItemImageAreaUIElement ), true );

				if ( imageElement == null )
					imageElement = new PopupMenuItemImageAreaUIElement ( this );

				imageElement.Rect = iconAreaRect;
				
				// add the child element to the child elements collection
				this.ChildElements.Add( imageElement );
			}
			// if we should show images AND the item returns true for DisplayImage
			else if ( this.MenuAgent.ShowImages && this.MenuItem.DisplayImage )
			{
				// Image and alignment are resolved with the item's active state. If no image
				// results from the appearance or its ImageList, no image child is added.
				AppearanceData appearance = new AppearanceData();
				AppearancePropFlags flags = AppearancePropFlags.Image | AppearancePropFlags.ImageHAlign |
					AppearancePropFlags.ImageVAlign;
				
				this.MenuItem.InitAppearance( ref appearance, ref flags, this.MenuItem.DrawAsActive );

				if ( appearance.Image != null )
				{
					Image image = appearance.GetImage( this.MenuItem.ImageList );

					if ( image != null )
					{
						if ( this.ToolbarsManager.Style == ToolbarStyle.OfficeXP )
						{
							ImageAndTextUIElementEx imageElement = (ImageAndTextUIElementEx)UIElement.ExtractExistingElement( oldElements, typeof( ImageAndTextUIElementEx ), true );

							if ( imageElement == null )
								imageElement = new ImageAndTextUIElementEx( this );

							// Shadow space is always reserved, so the image does not move when an
							// active item draws its shadow.
							imageElement.Image = image;
							imageElement.ReserveShadowSpace = true;
							imageElement.ShadowImage = (bool)this.MenuItem.DrawAsActive;
							imageElement.ImageHAlign = HAlign.Center;
							imageElement.ImageVAlign = VAlign.Middle;
							
							Size imageSize = this.MenuAgent.ImageBaseSize;

							imageElement.ScaledImageSize = imageSize;
							// The image is scaled to the agent's base size only when the manager
							// reports that the sizes differ; otherwise it is drawn as is.
							imageElement.ScaleImage = this.ToolbarsManager.ImagesDiffer(image.Size, imageSize) ? ScaleImage.Always : ScaleImage.Never;	

							ColorMap colorMap = null;

							// system menu commands
							PopupMenuItem.StyleComboBoxTool tool = this.MenuItem.Tool as PopupMenuItem.StyleComboBoxTool;

							// For the listed system menu commands, Magenta pixels are drawn in
							// ControlText. All other items fall back to the manager's color map
							// for this image, which may be none.
							if ( tool != null )
							{
								switch( tool.MenuID )
								{
									case SystemMenuMinimize:
									case SystemMenuClose:
									case SystemMenuRestore:
										colorMap = new ColorMap();
										
										colorMap.NewColor = SystemColors.ControlText;
										colorMap.OldColor = Color.Magenta;
										break;
								}
							}

							if ( colorMap == null )
								colorMap = this.ToolbarsManager.GetImageColorMap( appearance.Image, false );

							// At most one color map is applied to the inner image element.
							if ( colorMap != null )
							{
								ColorMap[] colorMaps = new ColorMap[1];

								colorMaps[0] = colorMap;

								imageElement.ImageElement.ColorMaps = colorMaps;
							}

							// A pressed item without the add/remove column gets a solid frame. The
							// rect grows one pixel on each side so the frame sits around the icon
							// area; for example, 20 by 20 becomes 22 by 22.
							if ( this.MenuItem.DrawAsPressed && this.MenuAgent.ShowAddRemoveCheckColumn == false )
							{
								imageElement.BorderStyle = UIElementBorderStyle.Solid;
								iconAreaRect.Inflate( 1, 1 );
							}

							// set the rect
							imageElement.Rect = iconAreaRect;
							
							// add the child element to the child elements collection
							this.ChildElements.Add( imageElement );
						}
						else
						{

							// The Office2000 image area element receives only its rect here, not
							// the resolved image.
							PopupMenuItemImageAreaUIElement imageElement = (PopupMenuItemImageAreaUIElement)UIElement.ExtractExistingElement( oldElements, typeof( PopupMenuItemImageAreaUIElement ), true );

							if ( imageElement == null )
								imageElement = new PopupMenuItemImageAreaUIElement ( this );

							imageElement.Rect = iconAreaRect;
							
							// add the child element to the child elements collection
							this.ChildElements.Add( imageElement );

						}
					}
				}
			}
			
			contentRect = textArea;

			// With the check column and no images, only the text padding is used. Otherwise the
			// margin is 2 * image padding + text padding, plus 2 more for inactive Office2000
			// items with images.
			int textLeftMargin = 0;

			// since we are always reserving space for the check marks, reserve
			// it now
			if (this.MenuAgent.ShowAddRemoveCheckColumn && this.MenuAgent.ShowImages == false)
			{
				textLeftMargin = this.MenuAgent.Metrics.MenuitemTextPaddingLeft;				
			}
			else
				// otherwise, use the standard margins
				textLeftMargin = 2 * this.MenuAgent.Metrics.MenuitemImagePaddingLeftRight +  
					this.MenuAgent.Metrics.MenuitemTextPaddingLeft;

			// if we are not active and we have images
			// we offset from the edge of the menu icon area so we need to add
			// that to the left offset
			if ( this.ToolbarsManager.Style == ToolbarStyle.Office2000
				&& this.MenuItem.DrawAsActive == false 
				&& this.MenuAgent.ShowImages
				&& this.MenuAgent.ShowAddRemoveCheckColumn == false)
				textLeftMargin += 2;
	
			// For example, a 24 pixel icon area plus a margin of 2*2 + 6 = 10 moves the text 34
			// pixels right and narrows it by 34.
			contentRect.X += textLeftMargin + imageAndMarginAreaWidth;
			contentRect.Width -= textLeftMargin + imageAndMarginAreaWidth;

			// When the agent enforces IsVisibleOnMenus and the tool is hidden from menus, layout
			// stops here. Any check or image children already added are kept, but no text, editor,
			// shortcut or arrow is added.
			if (this.MenuAgent.EnforceIsVisibleOnMenus
				&& this.MenuItem.Tool != null
				&& this.MenuItem.Tool.IsVisibleOnMenus == false)
				return;

			string text = this.MenuItem.Text;

			// now see if there are any child elements to recycle.
			TextUIElement textUIElement = (TextUIElement)UIElement.ExtractExistingElement( oldElements, typeof( TextUIElement ), true );

			// Text may be null or empty here; the editor branch below treats empty text as having
			// no label.
			if ( null == textUIElement )
				textUIElement = new TextUIElement( this, text );
			else
				textUIElement.Text = text;	

			// Indicate that '&' is used for accelerator keys
			//
			textUIElement.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show;

			// position the text ui element
			textUIElement.Rect = contentRect;


			// add the child element to the child elements collection
			this.ChildElements.Add( textUIElement );

			// When editing, don't show the shortcut text.
			//
			if ( null != this.MenuItem.Editor )
			{
				// An old element of the editor's embeddable type is offered back to the editor,
				// which returns the element to use, possibly a new one or null.
				EmbeddableUIElementBase embeddableElement = (EmbeddableUIElementBase)
					UIElement.ExtractExistingElement( oldElements, this.MenuItem.Editor.GetEmbeddableElementType(), true );

				embeddableElement = this.MenuItem.Editor.GetEmbeddableElement( 
					this, this.ToolbarsManager.EmbeddableEditorOwner, this.MenuItem.Tool, true, true, true, embeddableElement );

				// Don't attempt to add if we didn't get one.
				//
				if ( null != embeddableElement )
				{
					// leave room for the label if there is some text.
					if (text != null && text.Length > 0)
					{
						// now deflate the content rect by the width plus a margin
						Size span = this.MenuItem.Tool.GetEditorLabelSize();
						// With a caption, the editor starts after the tool's label width plus
						// EditorLabelPadding. For example, a 60 pixel label with 4 pixels of
						// padding moves it 64 to the right.
						contentRect.X += span.Width + this.ToolbarsManager.Metrics.EditorLabelPadding;
						contentRect.Width -= span.Width + this.ToolbarsManager.Metrics.EditorLabelPadding;
					}

					// Don't add the element if it has no room. This can be the case if the menu label overlaps into 
					// the edit area.
					if (contentRect.IsEmpty == false)
					{
						// set the rect
						embeddableElement.Rect = contentRect;
						// If the label consumed all the width, the rect is empty and no editor is
						// added. Either way the method returns below, so editor items never get a
						// shortcut or an arrow.
						this.ChildElements.Add(embeddableElement);
					}
				}

				// NOTE: when in edit mode, we're not going to draw the text 
				// hence we'll exit at this point
				//
				return;
			}

			// A second TextUIElement, if oldElements still holds one, is reused for the shortcut.
			// Null shortcut text is not equal to an empty string, so it would enter this branch.
			if ( this.MenuItem.ShortcutText != string.Empty )
			{
				// There may already be a text element defined, so try to reuse it
				// instead of creating a new one.
				//
				TextUIElement shortcutElement = (TextUIElement)UIElement.ExtractExistingElement( oldElements, typeof( TextUIElement ), true );
							
				if ( null == shortcutElement )
					shortcutElement = new TextUIElement( this, this.MenuItem.ShortcutText );
				else
					shortcutElement.Text = this.MenuItem.ShortcutText;

				shortcutElement.TextHAlign = Infragistics.Win.HAlign.Left;

				AppearanceData appearanceData = new AppearanceData();
				AppearancePropFlags appearanceFlags = AppearancePropFlags.FontData | AppearancePropFlags.ForeColor | AppearancePropFlags.FontName;
				
				this.MenuItem.InitAppearance( ref appearanceData, ref appearanceFlags, this.MenuItem.DrawAsActive );

				// The width is measured with the item's font and color in its current active
				// state.
				int width = this.ToolbarsManager.CalculatePreferredSize(appearanceData, null, this.MenuItem.ShortcutText).Width;

				// since this is to go at the right, we want to make sure we have enough room
				Rectangle shortcutArea = textArea;
				// The shortcut ends the arrow area's width before the right edge and runs to the
				// inside right border. For example, with right 200, arrow area 20 and text width
				// 50, X is 130; with an inside right edge of 199, the width is 69.
				shortcutArea.X = shortcutArea.Right - this.MenuAgent.Metrics.MenuitemArrowAreaWidth - width;
				shortcutArea.Width = rectInsideBorders.Right - shortcutArea.Left;

				// position the text ui element
				shortcutElement.Rect = shortcutArea;

				// add the child element to the child elements collection
				this.ChildElements.Add( shortcutElement );
			}

			// no arrow use the rest of it
			if ( this.MenuItem.IsPopup == false )
				return;

			// From here on the code runs only for submenu items; the arrow's color follows the
			// item's active state.
			AppearanceData arrowAppearanceData = new AppearanceData();
			AppearancePropFlags arrowFlags = AppearancePropFlags.ForeColor;
			
			this.MenuItem.InitAppearance( ref arrowAppearanceData, ref arrowFlags, this.MenuItem.DrawAsActive );

			ArrowUIElement.ArrowOrientation orientation;
			ArrowUIElement.ArrowSize size;
			
			// The add/remove buttons entry gets a small down arrow. Ordinary submenu items get a
			// medium right arrow.
			if ( this is AddRemoveButtonsUIElement )
			{
				orientation = ArrowUIElement.ArrowOrientation.Down;
				size = ArrowUIElement.ArrowSize.Small;
			}
			else
			{
				orientation = ArrowUIElement.ArrowOrientation.Right;
				size = ArrowUIElement.ArrowSize.Medium;
			}

			// A reused arrow is reinitialized, because the orientation and size can differ from
			// the last layout.
			ArrowUIElement arrowElement = (ArrowUIElement)UIElement.ExtractExistingElement( oldElements, typeof( ArrowUIElement ), true );

			// create the arrow element, if we didn't get one.
			// otherwise, notify it to change its properties around
			if ( null == arrowElement )
				arrowElement = new ArrowUIElement( this, this.ToolbarsManager, orientation, size );
			else
				arrowElement.Initialize( orientation, size );

			// The arrow's image size drives its rect, so it must be read after Initialize.
			Size arrowSize = arrowElement.Image.Size;

			// now we want to draw an arrow indicating that there is a submenu
			// the left of the arrow should be arrowAreaWidth / 2 to the left
			// of the new window... this will put the arrow in the middle of the
			// arrow area
			Rectangle arrowArea = textArea;
			// For example, with right 200, arrow area 20 and a 4 pixel arrow, X is 186. With a 22
			// pixel row and a 7 pixel arrow, Y moves down by (22 - 7) / 2 + 1 = 8.
			arrowArea.X  = textArea.Right - this.MenuAgent.Metrics.MenuitemArrowAreaWidth / 2 - arrowSize.Width;
			arrowArea.Width = arrowSize.Width;
			arrowArea.Y += (textArea.Height - arrowSize.Height) / 2 + 1;
			arrowArea.Height = arrowSize.Height;

			// position the arrow in the arrow area
			arrowElement.Rect = arrowArea;
			
			// add the child element to the child elements collection
			this.ChildElements.Add( arrowElement );

			// if we are open, we probably just expanded a menu (which may have included removing or adding
			// new items) and therefore we have to position the popup again
			if ( this.MenuItem.IsOpen ) 
				this.MenuItem.RepositionPopup( Control.PointToScreen( this.GetPoint() ), Control.RectangleToScreen( this.GetRect() ) );
		}

		#endregion
	} 

	#endregion //	PopupMenuItemUIElement class
	
	#region AddRemoveButtonsUIElement Class

	/// <summary>
	/// A UIElement used for the add/remove buttons menu item.
	/// </summary>
	public class AddRemoveButtonsUIElement : PopupMenuItemUIElement
	{		
		/// <summary>
		/// Set and cleared by this class's enter and leave overrides. It is set even when the base
		/// enter returned early during customizing, and BorderStyle uses it to frame the entry on
		/// hover.
		/// </summary>
		private bool mouseEntered = false;

		/// <summary>
		/// The item must be a PopupMenuAddRemoveButtonsItem, because Toolbar reads its owning
		/// toolbar from that type.
		/// </summary>
		internal AddRemoveButtonsUIElement( UIElement parent, PopupMenuAddRemoveButtonsItem menuItem ) : base( parent, menuItem )
		{
		}

		/// <summary>
		/// Retrieves the border sides.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				// The open-menu case applies only in OfficeXP. There one side is left out
				// depending on the drop-down location, for example Top for AboveLeftAligned and
				// Left for LeftAlignedDown.
				UltraToolbarBaseTool bitBucketTool = this.Toolbar.QuickCustomizeTool;
                
				if( bitBucketTool != null &&
                    this.Toolbar.QuickCustomizeTool.IsAddRemoveButtonsMenuOpen &&
					bitBucketTool.ToolbarsManager.Style == ToolbarStyle.OfficeXP )
				{
					// Locations not listed here fall back to the PopupMenuItemUIElement rules.
					switch( bitBucketTool.DropDownLocation )
					{
						case ToolDropDownLocation.AboveLeftAligned:
						{
							return 
								Border3DSide.Left | 
								Border3DSide.Right | 
								Border3DSide.Bottom;
						}
						
						case ToolDropDownLocation.BelowLeftAligned:
						{
							return 
								Border3DSide.Left | 
								Border3DSide.Top | 
								Border3DSide.Right;
						}
						
						case ToolDropDownLocation.LeftAlignedDown:
						{
							return 
								Border3DSide.Top | 
								Border3DSide.Right | 
								Border3DSide.Bottom;
						}
						
						case ToolDropDownLocation.RightAlignedDown:
						{
							return 
								Border3DSide.Left | 
								Border3DSide.Top | 
								Border3DSide.Bottom;
						}

						default:
						{
							return base.BorderSides;
						}
					}
				}

				// When the add/remove menu is closed, or the style is not OfficeXP, all four sides
				// are drawn.
				return Border3DSide.All;
			}
		}

		/// <summary>
		/// Returns the border style for this UIElement
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				// Open menus decide first: an open add/remove menu in Office2000 gives an inset,
				// and an open toolbar picker menu in other styles gives no border. Otherwise hover
				// or the active state frames the entry.
				if ( this.ToolbarsManager.Style == ToolbarStyle.Office2000 )
				{
					if ( this.Toolbar.QuickCustomizeTool.IsAddRemoveButtonsMenuOpen )
						return UIElementBorderStyle.InsetSoft;
				}
				else if ( this.Toolbar.QuickCustomizeTool.IsToolbarPickerMenuOpen )
					return UIElementBorderStyle.None;

				// Unlike the base class, hover alone also frames this entry: an inset in
				// Office2000 and solid in other styles.
				if ( this.MenuItem.DrawAsActive || this.mouseEntered )
				{
					if ( base.ToolbarsManager.Style == ToolbarStyle.Office2000 )
						return UIElementBorderStyle.InsetSoft;
					else
						return UIElementBorderStyle.Solid;
				}

				return UIElementBorderStyle.None;
			}
		}

		/// <summary>
		/// Called when the element is double clicked with the left mouse button.
		/// </summary>
		/// <param name="adjustableArea"> True if the point is in the element's adjustable area.</param>
		protected override void OnDoubleClick( bool adjustableArea )
		{
			// ignore the double click
		}

		/// <summary>
		/// Called when the mouse pointer has entered this item.
		/// </summary>
		protected override void OnMouseEnter( )
		{
			// The flag is set after the base enter runs, so the hover submenu logic runs before
			// BorderStyle sees it.
			base.OnMouseEnter();

			this.mouseEntered = true;
		}

		/// <summary>
		/// Called when the mouse leaves this element.
		/// </summary>
		protected override void OnMouseLeave()
		{
			// The flag is cleared after the base leave has recomputed the appearance.
			base.OnMouseLeave();

			this.mouseEntered = false;
		}

		/// <summary>
		/// The toolbar associated with the add/remove buttons item
		/// </summary>
		public UltraToolbar Toolbar
		{
			get 
			{ 
				// Returns null when the context is not a PopupMenuAddRemoveButtonsItem.
				// BorderSides and BorderStyle read QuickCustomizeTool from this result without a
				// null check.
				PopupMenuAddRemoveButtonsItem item = this.PrimaryContext as PopupMenuAddRemoveButtonsItem;
				return item != null ? item.Toolbar : null;
			}
		}
	} 

	#endregion //	AddRemoveButtonsUIElement Class
}
