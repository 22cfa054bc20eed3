/*
 * Draws one toolbar inside a dock area or floating window as a UI element. It takes its border and
 * appearance from the toolbar and manager, builds child elements for the grab handle, row and
 * group separators, tools and an empty placeholder, and turns mouse input into drag, dock and
 * float actions. OnMouseDown and OnMouseUp record the left and right buttons involved, and a later
 * double-click reads that record before toggling between floating and docked.
 * PositionChildElements walks the rows of the toolbar's cached layout, advancing along each row
 * and then to the next row.
 */
using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;



namespace Infragistics.Win.UltraWinToolbars
{
	#region ToolbarUIElement Class
	/// <summary>
	/// UI Element for the <see cref="UltraToolbar"/>.
	/// </summary>
	/// <seealso cref="ToolbarsManagerUIElement"/>
	/// <seealso cref="ControlPanelToolbarsUIElement"/>
	/// <seealso cref="PopupControlPanelUIElement"/>
	/// <seealso cref="PopupMenuToolUIElement"/>
	/// <seealso cref="PreviewPopupMenuToolUIElement"/>
	/// <seealso cref="ToolListUIElement"/>
	/// <seealso cref="ToolbarUIElement"/>
	/// <seealso cref="UltraToolbarsDockAreaUIElement"/>
	public class ToolbarUIElement : UIElement
	{
		#region Member Variables

		/// <summary>
		/// The dock area hosting this element; its DockedPosition decides the border and whether
		/// every row is laid out, and its IsVertical decides the direction in which tools and rows
		/// advance.
		/// </summary>
		private UltraToolbarsDockArea				toolbarsDockArea = null;

		/// <summary>
		/// Left and right buttons from the latest mouse down or up on this element;
		/// ToolbarDoubleClick acts only when Left is present.
		/// </summary>
		private MouseButtons toolbarMouseButtons = System.Windows.Forms.MouseButtons.None;

		#endregion Member Variables

		#region Constructor

		internal ToolbarUIElement(UIElement parent, UltraToolbar toolbar, UltraToolbarsDockArea ultraToolbarsDockArea) : base(parent)
		{
			this.toolbarsDockArea = ultraToolbarsDockArea;

			// The toolbar is held as PrimaryContext rather than in a field, so Toolbar,
			// ToolbarsManager and SetToolbar all go through it.
			this.PrimaryContext = toolbar;
		}
		#endregion Constructor

		#region Properties

		#region BorderStyle
		/// <summary>
		/// Overriden. Returns the border style of the <see cref="UltraToolbar"/> by calling the <see cref="ToolbarSettingsResolved"/>.<see cref="ToolbarSettingsResolved.BorderStyleDockedResolved"/> method.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get 
			{ 
				// Uses the dock area's position, not the toolbar's, so an element in a floating
				// host always has no border of its own and a docked one uses the resolved docked
				// style.
				if ( this.toolbarsDockArea.DockedPosition != DockedPosition.Floating )
				{
					return this.Toolbar.SettingsResolved.BorderStyleDockedResolved; 
				}
				else
				{
					return UIElementBorderStyle.None;
				}
			}
		}
		#endregion BorderStyle
		
		#region Toolbar
		/// <summary>
		/// Returns the <see cref="UltraToolbar"/> associated with this UIElement.
		/// </summary>
		public UltraToolbar Toolbar
		{
			// The cast relies on PrimaryContext having been set from an UltraToolbar by the
			// constructor or by SetToolbar.
			get { return (UltraToolbar)this.PrimaryContext;  }
		}
		#endregion Toolbar

		#region ToolbarsManager
		/// <summary>
		/// Returns the <see cref="UltraToolbarsManager"/> for the <see cref="UltraToolbar"/> associated with this UI Element.
		/// </summary>
		public UltraToolbarsManager ToolbarsManager
		{
			get { return this.Toolbar.ToolbarsManager; }
		}
		#endregion ToolbarsManager

		#endregion Properties

		#region Methods

		#region Internal Methods

		#region SetToolbar

		internal void SetToolbar(UltraToolbar toolbar)
		{
			// Lets an existing element be pointed at another toolbar without building a new one;
			// the dock area stays the same.
			this.PrimaryContext = toolbar;
		}

		#endregion SetToolbar

		#endregion Internal Methods

		#region Private Methods

		#region InitAppearance

		/// <summary>
		/// Appearance resolution is left entirely to the manager, which receives the toolbar and
		/// the requested property flags.
		/// </summary>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// resolve the appearance
			//
			this.ToolbarsManager.ResolveToolbarAppearance( this.Toolbar, ref appearance, ref requestedProps );
		}

		#endregion
		
		#region OnDoubleClick

		protected override void OnDoubleClick(bool adjustableArea)
		{
			// Every double-click goes to ToolbarDoubleClick, which applies its own lock,
			// design-mode and button checks.
			this.ToolbarDoubleClick();
		}

		#endregion OnDoubleClick

		#region OnMouseDown

		protected override bool OnMouseDown(System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			// Recorded first, so a later double-click sees this press even when a drag starts
			// below.
			this.SaveToolbarMouseButtons(e.Button);

			// Dragging is allowed when toolbars are not locked, and always for a floating toolbar
			// even when they are locked.
			if (!this.ToolbarsManager.LockToolbars || this.Toolbar.DockedPosition == DockedPosition.Floating)
			{
				// user doesnt release yet
				if ((e.Button & System.Windows.Forms.MouseButtons.Left) == System.Windows.Forms.MouseButtons.Left)
				{
					UltraToolbarsDockAreaUIElement dockAreaElement = 
						this.GetAncestor(typeof(UltraToolbarsDockAreaUIElement)) as UltraToolbarsDockAreaUIElement;

					// Without a dock area ancestor, or inside a popup area, no drag starts and
					// base handling runs instead.
					if (dockAreaElement != null && !dockAreaElement.IsPopupArea)
					{
						// The dock area element, not this element, takes mouse capture, so it
						// keeps receiving input while the toolbar moves.
						captureMouseForElement = dockAreaElement;

						// The offset is taken from this element's Rect and the toolbar's size
						// before the anchoring dock area is set and the drag begins.
						Point toolbarTopLeftToMouse = ToolbarUIElement.GetToolbarAndMouseOffset(this.Toolbar, this, new Point(e.X, e.Y));

						dockAreaElement.SetAnchoringDockArea(this.Toolbar);

						this.ToolbarsManager.DoDragDrop(this.Toolbar, toolbarTopLeftToMouse);

						// Returning true reports the press as handled, so base handling is
						// skipped.
						return true;
					}
				}
			}
			return base.OnMouseDown (e, adjustableArea, ref captureMouseForElement);
		}

		#endregion OnMouseDown

		#region OnMouseUp

		protected override bool OnMouseUp(System.Windows.Forms.MouseEventArgs e)
		{
			// Overwrites the mouse-down record, so the saved buttons now come from this release.
			this.SaveToolbarMouseButtons(e.Button);
			return base.OnMouseUp(e);
		}

		#endregion OnMouseUp

		#region PositionChildElements
		
		/// <summary>
		/// Positions the child ui elements
		/// </summary>
		protected override void PositionChildElements()
		{

			// Reused as the rectangle for each tool and then for the empty placeholder; its
			// along-the-row coordinate is set before its size, so the spacing carries into the
			// tool's position.
			Rectangle lastGrabHandleLocation    = new Rectangle( 0, 0, 0, 0);
			Rectangle toolInsideBorders         = this.RectInsideBorders;

			UltraToolbar.ToolbarLayout toolbarLayout = UltraToolbar.ToolbarLayout.GetToolbarLayout( this.Toolbar, this.Rect );
			Rectangle      toolbarRect           = toolbarLayout.ContainerRect;
			Point          location             = toolbarLayout.ToolCounterOriginPoint;

			UIElementsCollection childElements = this.ChildElements;

			// The existing children stay in the local childElements list, so the code below can
			// take elements of a matching type from it for reuse and create new ones only when
			// none are found.
			this.childElementsCollection = null;
	
			// add grab handle ui element
			if ( this.Toolbar.GrabHandleWidth > 0 )
			{
				// A handle is placed only when GrabHandleWidth is positive, in the rect the layout
				// computed for it; a reused handle is re-associated with the current toolbar.
				GrabHandleUIElement grabHandleUIElement = 
					(GrabHandleUIElement)UIElement.ExtractExistingElement(childElements, typeof(GrabHandleUIElement),true);
	
				if (grabHandleUIElement == null)
				{
					grabHandleUIElement = new GrabHandleUIElement(this, this.Toolbar, this.toolbarsDockArea);
				}
				else
				{	
					grabHandleUIElement.AssociateWithToolbar(this.Toolbar);
				}

				grabHandleUIElement.Rect= toolbarLayout.GrabHandleRect;
				this.ChildElements.Add( grabHandleUIElement );
			}

			ToolbarSettingsResolved toolbarSettingsResolved = this.Toolbar.SettingsResolved;
			bool isFloating = this.toolbarsDockArea.DockedPosition == DockedPosition.Floating;

			UltraToolbar.ToolRow[] toolRows = toolbarLayout.CachedToolbarLayout.GetToolRows();

			// Rows are centered across the toolbar unless its tearaway owner is a control
			// container, and only a spare of 2 or more pixels is used. For example, a horizontal
			// toolbar 30 high with a layout 24 high leaves 6, so the area shrinks by 6 and moves
			// down 3.
			if(	(this.Toolbar.TearawayToolOwner == null || !this.Toolbar.TearawayToolOwner.IsControlContainer) )
			{
				if(this.Toolbar.IsVertical)
				{
					// In a vertical toolbar the spare width shifts the area and start point left
					// by half, since rows there advance right to left.
					int remainingHorizontalSpace = this.Rect.Width - toolbarLayout.CachedToolbarLayout.Size.Height;
					if(remainingHorizontalSpace > 1)
					{
						toolbarRect.Width -= remainingHorizontalSpace;

						toolbarRect.X -= remainingHorizontalSpace/2;
						location.X    -= remainingHorizontalSpace/2;
					}
				}
				else
				{
					int remainingVerticalSpace = this.Rect.Height - toolbarLayout.CachedToolbarLayout.Size.Height;
					if(remainingVerticalSpace > 1)
					{
						toolbarRect.Height  -= remainingVerticalSpace;

						toolbarRect.Y += remainingVerticalSpace/2;
						location.Y    += remainingVerticalSpace/2;
					}
				}
			}

			// Start coordinate along a row, restored at the beginning of each row.
			int orgLoc;
			if(this.toolbarsDockArea.IsVertical)
				orgLoc = location.Y;
			else
				orgLoc = location.X;

			int toolCount = 0;

			// Collects the tool and separator elements that must shift together to the far end of
			// the current row; cleared for each row.
			ArrayList rightAlignedChildElements = new ArrayList( 10 );

			// loop over the tool rows in the layout object
			for( int i = 0; i < toolRows.Length; i++ )
			{
				// reset the y and increment the 
				// x by the height of the tool row
				// (its possible to have text below the tool)
				if(this.toolbarsDockArea.IsVertical)
					location.Y = orgLoc;
				else
					location.X = orgLoc;

				Size toolSize = toolRows[i].Size;

				// see if we need to add a separator
				if ( toolRows[i].NeedsHorizontalSeparator )
				{
					// A row separator spans the toolbar between rows and pushes the row start by
					// its thickness; in a vertical dock area it sits to the left of the row and
					// location.X moves left.
					ToolSeparatorUIElement separatorUIElement = 
						(ToolSeparatorUIElement)UIElement.ExtractExistingElement(childElements, typeof(ToolSeparatorUIElement),true);

					if (separatorUIElement == null)
					{
						separatorUIElement = new ToolSeparatorUIElement(this);
					}
					
					separatorUIElement.Initialize(this.toolbarsDockArea.IsVertical, this.ToolbarsManager.Style);

					Rectangle newRect = toolInsideBorders;

					// Adjust the point and save the next separator point
					if(this.toolbarsDockArea.IsVertical)
					{	
						newRect.X   = location.X - UltraToolbar.DEFAULT_HORIZONTAL_SEPARATOR_WIDTH;
						newRect.Y   = location.Y;
						newRect.Width  = UltraToolbar.DEFAULT_HORIZONTAL_SEPARATOR_WIDTH;
						newRect.Height = toolbarRect.Height - 2;;

						location.X -= UltraToolbar.DEFAULT_HORIZONTAL_SEPARATOR_WIDTH; 
					}
					else
					{	
						newRect.X   = location.X; 
						newRect.Y   = location.Y;
						newRect.Width  = toolbarRect.Width - 2; 
						newRect.Height = UltraToolbar.DEFAULT_VERTICAL_SEPARATOR_HEIGHT;
	
						if ( ToolbarsManager.Style == ToolbarStyle.WindowsXP )
							newRect.Y += 1;


						location.Y += UltraToolbar.DEFAULT_VERTICAL_SEPARATOR_HEIGHT; 
					}

					separatorUIElement.Rect = newRect;
					this.ChildElements.Add(separatorUIElement);
				}

				// get the tools for this row
				ToolBase [] tools = toolRows[i].GetTools();
				int tallestToolInRow = 0;

				rightAlignedChildElements.Clear();

				for( int j = 0; j < tools.Length; j++ )
				{					
					ToolBase tool = tools[j];
					Debug.Assert( tool != null, "A ToolBase in the ToolRow.Tools list cannot be null!" );

					int toolHeight   = tool.Height;

					// The tallest height counts only this and earlier tools in the row, hidden
					// ones included, so a FullRowHeightTool takes the height of the tools before
					// it.
					tallestToolInRow = Math.Max( tallestToolInRow, toolHeight );

					// continue if the tools is not 'visible'
					if ( !tool.VisibleResolved )
						continue;

					UIElement toolUIElement;

					if ( this.Toolbar.IsVertical )
					{		
						// Each tool reports the element type it uses on vertical or horizontal
						// toolbars; it may return null, and the tool is then skipped without
						// advancing the position.
						toolUIElement  = (UIElement)UIElement.ExtractExistingElement(childElements, tool.GetVerticalToolbarUIElementType(),true);		
						toolUIElement = tool.GetVerticalToolbarUIElement( this, toolUIElement, tool.DrawAsActive, tool.IsPressed );
					}
					else
					{
						toolUIElement  = (UIElement)UIElement.ExtractExistingElement(childElements, tool.GetToolbarUIElementType(),true);		
						toolUIElement = tool.GetToolbarUIElement( this, toolUIElement, tool.DrawAsActive, tool.IsPressed );
					}



					if (toolUIElement == null)
						continue;

					toolUIElement.Enabled = tool.EnabledResolved;

					// Only the toolbar's own MDI close tool gets the extra gap before it.
					if ( tool is MdiCloseWindowTool && 
						 tool == this.Toolbar.CloseWindowTool ) 
					{
						if (this.toolbarsDockArea.IsVertical)
							location.Y += UltraToolbar.DEFAULT_CLOSE_WINDOW_TOOL_SPACING;
						else
							location.X += UltraToolbar.DEFAULT_CLOSE_WINDOW_TOOL_SPACING;
					}

					// where to position the first tool in the row
					// depends if the toolbar is vertical
					if ( j == 0 )
					{	
						// The first tool in a row starts right at location, with no spacing and no
						// group separator.
						if (this.toolbarsDockArea.IsVertical)
							lastGrabHandleLocation.Y = location.Y;
						else
							lastGrabHandleLocation.X = location.X;
					}
					else // only pad after the first tool
					{						
						// A group separator goes between groups; Initialize gets the opposite of
						// the dock area's orientation so the line runs across the row. In a
						// horizontal row it is one pixel taller than the row and starts one pixel
						// higher.
						if ( tool.IsFirstInGroupResolved  )
						{
							ToolSeparatorUIElement separatorUIElement = 
                                (ToolSeparatorUIElement)UIElement.ExtractExistingElement(childElements, typeof(ToolSeparatorUIElement), true);

							if (separatorUIElement == null)
							{
								separatorUIElement = new ToolSeparatorUIElement(this);
							}
						
							separatorUIElement.Initialize(!this.toolbarsDockArea.IsVertical,this.ToolbarsManager.Style);


							Rectangle newRect = toolInsideBorders;

							// Adjust the point and save the next separator point

							if(this.toolbarsDockArea.IsVertical)
							{
								newRect.X   = location.X - ( toolSize.Height + 1 );
								newRect.Y   = location.Y;
								newRect.Width  = (toolSize.Height + 1);
								newRect.Height = UltraToolbar.DEFAULT_VERTICAL_SEPARATOR_HEIGHT;

								location.Y += UltraToolbar.DEFAULT_VERTICAL_SEPARATOR_HEIGHT;
							}
							else
							{
								newRect.X   = location.X; 
								newRect.Y   = location.Y - 1;
								newRect.Width  = UltraToolbar.DEFAULT_HORIZONTAL_SEPARATOR_WIDTH;
								newRect.Height = ( toolSize.Height + 1 );

								location.X += UltraToolbar.DEFAULT_HORIZONTAL_SEPARATOR_WIDTH;
							}

							separatorUIElement.Rect = newRect;
							this.ChildElements.Add(separatorUIElement);

							// we may need them for alignment
							if ( tool.AlignRightOnToolbar || 
								rightAlignedChildElements.Count > 0 )
							{
								// A separator before a right-aligned tool, or any separator after
								// one in the row, moves with the right-aligned tools.
								rightAlignedChildElements.Add( separatorUIElement );
							}
						}
							
						// only pad after the first tool
						if (this.toolbarsDockArea.IsVertical)
							lastGrabHandleLocation.Y = location.Y + toolbarSettingsResolved.ToolSpacingResolved;
						else
							lastGrabHandleLocation.X = location.X + toolbarSettingsResolved.ToolSpacingResolved;
					}

					// set the bounds of the control element

					if(this.toolbarsDockArea.IsVertical)
					{
						// Vertical: the tool sits left of location.X by the row height, and its
						// resolved width becomes its extent along the column.
						lastGrabHandleLocation.X = location.X - toolSize.Height;
						if ( tool is FullRowHeightTool )
						{   	
							lastGrabHandleLocation.Width   = tallestToolInRow;
						}
						else
						{	
							lastGrabHandleLocation.Width   = tool.Height;
						}

						lastGrabHandleLocation.Height = tool.WidthResolved; 				

						// Add appropriate offset if width is smaller than height
						if ( lastGrabHandleLocation.Width < toolSize.Height)
							lastGrabHandleLocation.Offset((toolSize.Height - lastGrabHandleLocation.Width)/2,0);

						// The next tool starts below this one; any spacing was already added to
						// the rectangle's Y above.
						location.Y = lastGrabHandleLocation.Bottom;

					}
					else
					{		
						lastGrabHandleLocation.Y = location.Y; 

						lastGrabHandleLocation.Width  = tool.WidthResolved; 

						if ( tool is FullRowHeightTool )
						{
							lastGrabHandleLocation.Height = tallestToolInRow;
						}
						else
						{
							// A tool shorter than the row is then centered: a 16-high tool in a
							// 24-high row moves down 4.
							lastGrabHandleLocation.Height = tool.Height;
						}


						// Add appropriate offset if height is smaller than height
						if ( lastGrabHandleLocation.Height < toolSize.Height)
							lastGrabHandleLocation.Offset(0,(toolSize.Height - lastGrabHandleLocation.Height)/2);

						// The next tool starts at this tool's right edge; for example location.X
						// 50, spacing 2 and width 23 place the tool at 52 and move location.X to
						// 75.
						location.X = lastGrabHandleLocation.Right;
						
					}

					// The rectangle is a struct, so the element keeps its own copy while the
					// rectangle is reused for the next tool.
					toolUIElement.Rect = lastGrabHandleLocation; 				

					this.ChildElements.Add(toolUIElement); 

					// For aligning controls to the right on a toolbar
					if ( tool.AlignRightOnToolbar || rightAlignedChildElements.Count > 0 )
					{
						rightAlignedChildElements.Add( toolUIElement );
					}

					// Counts placed tools only; hidden tools and null elements are not counted,
					// which decides whether the empty placeholder is shown below.
					toolCount ++;
				}

				if ( rightAlignedChildElements.Count > 0 )
				{
				
					// ok, this user has set the AlignRightOnToolbar = true on one
					// or more controls.  Align the controls to the right of this toolbar
					// row.
					Size amount = Size.Empty;

					if ( this.toolbarsDockArea.IsVertical )
					{
						// When the row already reaches the far edge, no shift is applied and
						// layout continues with the next row.
						if ( toolbarRect.Bottom > location.Y )
							amount.Height = toolbarRect.Bottom - location.Y;
					}
					else
					{
						// The shift is the space left after the last tool: an area ending at 300
						// with location.X at 240 moves every collected element 60 to the right.
						if ( toolbarRect.Right > location.X )
							amount.Width = toolbarRect.Right - location.X;
					}

					foreach( UIElement element in rightAlignedChildElements )
					{
						element.Offset( amount.Width, amount.Height, false );
					}
				}

				// A docked toolbar shows only its first row unless customizing is on or it is the
				// main menu bar; in a floating dock area every row is laid out.
				if (this.toolbarsDockArea.DockedPosition != DockedPosition.Floating && !ToolbarsManager.Customizing && !Toolbar.IsMainMenuBar)
					break;
				
				// Move to the next row: down for a horizontal dock area, left for a vertical one.
				if (this.toolbarsDockArea.IsVertical)
					location.X -= toolSize.Height;
				else
					location.Y += toolSize.Height;
			} // end for

			// see if we need to draw a spacer 
			if ( toolCount == 0 &&
				ToolbarsManager.Customizing )
			{
				// While customizing, a toolbar with no placed tools gets a placeholder element at
				// the current position, clipped to the area inside the borders.
				EmptyToolbarToolUIElement emptyItemUI = 
					(EmptyToolbarToolUIElement)UIElement.ExtractExistingElement(childElements, typeof(EmptyToolbarToolUIElement), true);

				if ( emptyItemUI == null )
					emptyItemUI = new EmptyToolbarToolUIElement( this, this.Toolbar );
				else
					emptyItemUI.ResetAssociatedTool( this.Toolbar );

				if( this.toolbarsDockArea.IsVertical )
					lastGrabHandleLocation.X = location.X - ToolBase.DEFAULT_EMPTY_TOOL_HEIGHT; 
				else
					lastGrabHandleLocation.X = location.X;

				lastGrabHandleLocation.Y = location.Y; 

				lastGrabHandleLocation.Width  = ToolBase.DEFAULT_EMPTY_TOOL_WIDTH;
				if ( lastGrabHandleLocation.Right > toolInsideBorders.Right )
					lastGrabHandleLocation.Width = toolInsideBorders.Right - lastGrabHandleLocation.X;
				lastGrabHandleLocation.Height = ToolBase.DEFAULT_EMPTY_TOOL_HEIGHT; 
				if ( lastGrabHandleLocation.Bottom > toolInsideBorders.Bottom )
					lastGrabHandleLocation.Height = toolInsideBorders.Bottom - lastGrabHandleLocation.Y;

				emptyItemUI.Rect = lastGrabHandleLocation; 				
				this.ChildElements.Add( emptyItemUI ); 
			}
		}
		#endregion PositionChildElements

		#region SaveToolbarMouseButtons
		private void SaveToolbarMouseButtons(MouseButtons mb)
		{
			// Only the Left and Right bits are kept; Middle and the extended buttons are dropped,
			// so they never satisfy the double-click check.
			this.toolbarMouseButtons = MouseButtons.None;

			if ( (mb & System.Windows.Forms.MouseButtons.Left) == System.Windows.Forms.MouseButtons.Left )
				this.toolbarMouseButtons |= System.Windows.Forms.MouseButtons.Left;

			if ( (mb & System.Windows.Forms.MouseButtons.Right) == System.Windows.Forms.MouseButtons.Right )
				this.toolbarMouseButtons |= System.Windows.Forms.MouseButtons.Right;
		}
		#endregion SaveToolbarMouseButtons
		
		#region ToolbarDoubleClick

		internal void ToolbarDoubleClick()
		{
			// Outside design mode a double-click does nothing when the manager is disabled,
			// toolbars are locked, or a docked toolbar may not float; in design mode none of these
			// checks apply.
			if ( !this.ToolbarsManager.IsDesignMode )
			{
				if ( !this.ToolbarsManager.Enabled || 
					 this.ToolbarsManager.LockToolbars )
					return;

				if ( this.Toolbar.DockedPosition != DockedPosition.Floating && 
					 ! this.Toolbar.SettingsResolved.AllowFloatingResolved )
					return;
			}
			
			// The toggle needs the left button in the latest recorded mouse event.
			if ( (this.toolbarMouseButtons & System.Windows.Forms.MouseButtons.Left) == System.Windows.Forms.MouseButtons.Left )
			{
				ToolbarModifiedEventArgs args;

				if ( this.Toolbar.DockedPosition == DockedPosition.Floating )
				{
					// A floating toolbar goes back to its original dock.
					this.Toolbar.DockBackToOriginalDock();
					args = new ToolbarModifiedEventArgs( this.Toolbar, ToolbarChangeType.Docked );						
				}
				else
				{
					this.Toolbar.DockedPosition = DockedPosition.Floating;
					args = new ToolbarModifiedEventArgs( this.Toolbar, ToolbarChangeType.Undocked );						
					
					// A saved FloatingLocation other than Point.Empty is applied to the new
					// floating window when the manager returns one for this toolbar.
					if ( this.Toolbar.FloatingLocation != Point.Empty )
					{
						FloatingToolbarWindowBase ftw = this.ToolbarsManager.GetFloatingWindowForToolbar( this.Toolbar );

						if ( ftw != null )
						{
							ftw.Location = this.Toolbar.FloatingLocation;
						}
					}
				}

				// ToolbarModified is raised once, with Docked or Undocked matching the direction
				// of the toggle.
				this.ToolbarsManager.OnInvokeToolbarEvents( ToolbarEventIds.ToolbarModified, args );
			}
		}

		#endregion ToolbarDoubleClick
		
		#endregion Private Methods

		#region Internal Methods

		/// <summary>
		/// Returns where the mouse should sit relative to the toolbar's top-left while it is
		/// dragged, using the toolbar's own size rather than the element's where they can differ.
		/// </summary>
		internal static Point GetToolbarAndMouseOffset(UltraToolbar toolbar, ToolbarUIElement toolbarElement, Point mouseOnToolbar)
		{
			Point toolbarMouseOffset;

			if ( toolbar.DockedPosition == DockedPosition.Floating )
			{
				// A floating toolbar is grabbed in its caption: width 100 with caption height 16
				// gives (50, 12), and widths under 40 clamp X to 20.
				int left1 = Math.Max( 20, toolbar.FloatingSize.Width / 2   );
				int top1 = 4 + toolbar.ToolbarsManager.FloatingToolbarCaptionHeight / 2;
				toolbarMouseOffset = new Point( left1, top1 );
			}
			else if ( toolbar.IsVertical )
			{
				// Use the size in the toolbar not the size from the ui element. If the toolbar is not on the screen 
				// then the ui element size will be empty.
				Size tbSize = toolbar.GetSizeOfElements( toolbar.FloatingSize, Size.Empty ).Size;

				// Vertical: grabbed at half the width, and at the mouse's Y offset capped at half
				// the caption height.
				toolbarMouseOffset = new Point( tbSize.Width / 2, 
					Math.Min( toolbar.ToolbarsManager.FloatingToolbarCaptionHeight / 2,
					mouseOnToolbar.Y - toolbarElement.Rect.Y ) );
			}
			else
			{
				// A row-filling element can be wider than the toolbar itself, so the X offset is
				// scaled: mouse 300 into a 600-wide element on a toolbar 200 wide gives
				// 300*200/600 = 100, capped at the width; Math.Max(1, ...) avoids dividing by
				// zero.
				if ( toolbar.SettingsResolved.FillEntireRowResolved )
				{
					// Use the size in the toolbar not the size from the ui element. If the toolbar is not on the screen 
					// then the ui element size will be empty.
					Size buttonSize = toolbar.GetSizeOfElements( toolbar.FloatingSize, Size.Empty ).Size;

					// The drag and drop is making it too picky to have a very small width or height. So in drag
					// and drop cases set a minimum width of 10.
					buttonSize.Width = Math.Max( 10, buttonSize.Width );

					// scale the horizontal offset from the element's width to the toolbar's width
					toolbarMouseOffset = new Point( Math.Min( buttonSize.Width, 
						( mouseOnToolbar.X - toolbarElement.Rect.X ) * buttonSize.Width / Math.Max( 1, toolbarElement.Rect.Width ) ),
						mouseOnToolbar.Y - toolbarElement.Rect.Y );
				}
				else
				{
					// Otherwise the plain offset of the mouse from the element's top-left is used.
					toolbarMouseOffset = new Point( mouseOnToolbar.X - toolbarElement.Rect.X, 
						mouseOnToolbar.Y - toolbarElement.Rect.Y );
				}
			}

			return toolbarMouseOffset;
		}		

		#endregion Internal Methods		

		#endregion Methods
	}
	#endregion ToolbarUIElement Class
}
