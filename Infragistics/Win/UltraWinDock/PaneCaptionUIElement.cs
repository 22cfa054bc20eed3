/*
 * Draws a pane's title bar and turns mouse input on it into pane actions. Border style and
 * appearance come from the pane's resolved settings. Layout places each enabled caption button as
 * a square cut from one end of the inside rectangle, then gives what is left to one lazily created
 * text-area child. A left press activates the pane and may start a drag. The same press sets a
 * flag that a later double-click needs before it toggles the docked state of the pane or its tab
 * or sliding group. With themes, the caption is drawn as a window title bar; without them, the VC6
 * style adds lines beside the text.
 */
using Infragistics.Win;

using Infragistics.Win.UltraWinDock.AutoHide;


namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Represents the element that displays a <see cref="Pane"/>'s caption.
	/// </summary>
	public class PaneCaptionUIElement : UIElement
	{
		#region Private Vars
		
		/// <summary>
		/// Created on first use by ImageAndTextElement and kept for the element's lifetime, so
		/// every layout reuses the same text-area child instead of building a new one.
		/// </summary>
		private ImageAndTextUIElementEx imageAndTextElement = null;
		/// <summary>
		/// Set by a left-button press while a pane is found, cleared by a press of another button
		/// or by a left-button release. OnDoubleClick toggles docking only while it is true, so a
		/// double-click must follow a left press on this caption.
		/// </summary>
		private bool mouseDown = false;
		
		#endregion Private Vars

		#region Constructor

		/// <summary>
		/// Create a new instance of PaneCaptionUIElement.
		/// </summary>
		/// <param name="parent"></param>
		public PaneCaptionUIElement( UIElement parent ) : base( parent )
		{
		}
	
		#endregion Constructor

		#region Private/Internal Properties

		private DockablePaneBase Pane
		{
			// Looked up from the element context on every access rather than cached, so it
			// reflects the pane currently bound to this element and can be null.
			get { return base.GetContext(typeof(DockablePaneBase), true) as DockablePaneBase; }
		}

		#endregion Private/Internal Properties
	
		#region Public/Protected Properties

		#region BorderStyle

		/// <summary>
		/// Specifies the border style of the associated UI element. Not applicable to all element types.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				// With no pane context, the caption falls back to a solid border.
				DockablePaneBase	pane = this.Pane;

				if ( null != pane )
					return pane.SettingsResolved.BorderStyleCaption;

				return UIElementBorderStyle.Solid;
			}
		}

		#endregion BorderStyle

		#region ImageAndTextElement

		/// <summary>
		/// Returns the element that displays the caption's image and text.
		/// </summary>
		protected internal ImageAndTextUIElementEx ImageAndTextElement
		{
			get
			{
				// The parent passed is this caption; the child is built once here and re-added to
				// ChildElements on each layout.
				if ( null == this.imageAndTextElement )
				{
					this.imageAndTextElement = new PaneCaptionTextAreaUIElement( this );
				}

				return this.imageAndTextElement;
			}
		}
	
		#endregion ImageAndTextElement

		#region DockManager

		private UltraDockManager DockManager
		{
			// Null when the owning control is not an UltraDockManager; DrawChildElements checks
			// for that before using it.
			get { return this.ControlElement.UltraControl as UltraDockManager; }
		}
		#endregion DockManager

		#region ClipRectChildren

		/// <summary>
		/// Returns the rectangle that will constrain the clipping of the child Elements contained by this Element.
		/// </summary>
		protected override System.Drawing.Rectangle ClipRectChildren
		{
			// Children are clipped to the area inside the border, so buttons and text placed near
			// the edges cannot paint over the caption border.
			get { return this.RectInsideBorders; }
		}

		#endregion ClipRectChildren

		#region ClipChildren

		/// <summary>
		/// Specifies if the children Elements will be clipped to this Element's clipping rectangle.
		/// This value is relative to the top-most clipping Element, since the clipping is not
		/// performed if a parent or sibling Element is non-clipped. The default is false.
		/// </summary>
		protected override bool ClipChildren
		{
			get { return true; }
		}

		#endregion ClipChildren

		#endregion Public/Protected Properties

		#region InitAppearance

		/// <summary>
		/// This method allows to to initialize appearance properties. appearance is passed by reference. 
		/// requestedProps provides a list of the properties which need to be resolved.
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param>
		/// <remarks>
		/// <p class="body">
		/// The control's DrawFilter is not called for the element deriving from UIElement ( i.e. for elements other than BorderElement, TextUIElement etc. ) 
		/// </p>
		/// <seealso cref="UIElement.DrawFilter"/>
		/// </remarks>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			DockablePaneBase	pane = this.Pane;

			if ( null != pane )
			{
				// The pane text is copied into the text child whenever the caption's appearance is
				// resolved, so a renamed pane shows its new text on the next paint.
				this.ImageAndTextElement.Text	= pane.Text;

				pane.SettingsResolved.ResolvePaneCaptionAppearance( ref appearance, ref requestedProps );
			}

			// Runs after the pane's caption appearance, so the pane settings get the first chance
			// to fill the requested properties.
			base.InitAppearance( ref appearance, ref requestedProps );
		}
		#endregion InitAppearance

		#region PositionChildElements

		/// <summary>
		/// Primarily used internally to position the children of this Element.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// Note: It is not recommended to call this method directly unless it is unavoidable since
		/// it may not be optimized to only reposition the children if necessary.  
		/// </p>
		/// </remarks>
		protected override void PositionChildElements()
		{
			// The old children are taken before the collection is dropped, so PositionButton can
			// pull existing button elements out of them for reuse instead of creating new ones.
			UIElementsCollection	elements = this.ChildElements;

			// UIElementsCollection should be instantiated only when there are child elements.
			this.childElementsCollection = null;

			DockablePaneBase		pane = this.Pane;

			// Without a pane or a manager the caption is left with no children at all.
			if ( null == pane || null == pane.Manager )
				return;

			// This rectangle shrinks as each button takes its slice; whatever remains at the end
			// becomes the text area.
			System.Drawing.Rectangle rect = this.RectInsideBorders;
			Location	location = pane.CaptionLocation;

			// Order sets the visual sequence: Close is placed first, so it sits outermost at the
			// aligned edge, and Pin, Maximize and Minimize follow inward. With far alignment on a
			// horizontal caption, for example, Close is at the right edge and Pin is just to its
			// left.
			this.PositionButton( PaneButton.Close, pane, location, ref rect, elements );
			this.PositionButton( PaneButton.Pin, pane, location, ref rect, elements );
			this.PositionButton( PaneButton.Maximize, pane, location, ref rect, elements );
			this.PositionButton( PaneButton.Minimize, pane, location, ref rect, elements );

			// Make sure we still have a remaining area for the caption text.
			//
			if ( rect.Width <= 0 || rect.Height <= 0 )
				return;

			// Added support for setting the size of images.
			//
			this.ImageAndTextElement.ScaledImageSize = pane.Manager.ImageSizeCaptionResolved;
			// Image size and scaling come from the manager, so all pane captions share them.
			this.ImageAndTextElement.ScaleImage		 = pane.Manager.ScaleImages;

			// A fresh AppearanceData is used, and only the four alignment flags are requested.
			// This copies the caption's alignments onto the text child without touching this
			// element's own resolved appearance.
			AppearanceData appData = new AppearanceData();
			AppearancePropFlags propFlags = AppearancePropFlags.ImageHAlign | 
				AppearancePropFlags.ImageVAlign |
				AppearancePropFlags.TextHAlign |
				AppearancePropFlags.TextVAlign;

			pane.SettingsResolved.ResolvePaneCaptionAppearance( ref appData, ref propFlags );

			this.ImageAndTextElement.ImageHAlign		= appData.ImageHAlign;
			this.ImageAndTextElement.ImageVAlign		= appData.ImageVAlign;

			this.ImageAndTextElement.TextHAlign			= appData.TextHAlign;
			this.ImageAndTextElement.TextVAlign			= appData.TextVAlign;

			// The text area gets exactly the rectangle left after the buttons; if that is empty,
			// the earlier return leaves the caption with buttons only.
			this.ImageAndTextElement.Rect = rect;
			// Because the collection was set to null above, this Add brings it back, holding the
			// buttons and then the text area.
			this.ChildElements.Add( this.ImageAndTextElement ); 
		}

		/// <summary>
		/// Determine if a button is enabled for a given pane.
		/// </summary>
		/// <param name="paneButton"></param>
		/// <param name="pane"></param>
		/// <param name="location"></param>
		/// <param name="rect"></param>
		/// <param name="elements"></param>
		private void PositionButton( PaneButton paneButton, 
			DockablePaneBase pane, 
			Location location, 
			ref System.Drawing.Rectangle rect, 
			UIElementsCollection elements )
		{
			// A disabled button takes no space, so the buttons after it move toward the edge.
			if ( false == pane.IsPaneButtonEnabled( paneButton ) )
				return;

			// Earlier buttons may already have used up the rectangle; the rest are then skipped.
			if ( rect.Width <= 0 || rect.Height <= 0 )
				return;
		
			// Calculate the buttons width and height using the pixel
			// size value, preserving the original width and height.
			//
			bool vertical			= ( location == Location.Left || location == Location.Right );

			// Height is either caption height or caption width.
			//
			int wWidth				= vertical ? rect.Width : rect.Height;
			// Buttons are square and two pixels thinner than the caption. A horizontal caption 18
			// pixels tall gives 16 by 16 buttons, and each one uses 16 + 2 = 18 pixels of caption
			// length.
			wWidth					-= 2;	// supply some padding from the border

			// A caption two pixels thick or less gets no buttons.
			if ( wWidth <= 0 )
				return;

			System.Drawing.Size size			= new System.Drawing.Size( wWidth, wWidth );

			System.Drawing.Point location1		= System.Drawing.Point.Empty;

			if ( vertical )
			{
				// On a vertical caption, near alignment stacks buttons up from the bottom by
				// shrinking the height; far alignment stacks them down from the top by shrinking
				// the height and moving Y down.
				if ( pane.Manager.CaptionButtonAlignment == CaptionButtonAlignment.Near )
				{
					// Example: rect at (0,0) with height 100 and width 18 gives wWidth 16, a
					// button at (1, 82), and a remaining height of 82.
					location1 = new System.Drawing.Point( rect.Left + 1, rect.Bottom - ( wWidth + 2 ) );
					rect.Height		-= wWidth + 2;
				}
				else
				{
					location1 = new System.Drawing.Point( rect.Left + 1, rect.Top + 2 );

					rect.Height		-= wWidth + 2;
					rect.Y			+= wWidth + 2;
				}
			}
			else
			{
				if ( pane.Manager.CaptionButtonAlignment == CaptionButtonAlignment.Near )
				{
					// On a horizontal caption, near alignment places buttons from the left and
					// moves the text rectangle's X to the right past each one.
					location1 = new System.Drawing.Point( rect.Left + 2, rect.Top + 1 );

					rect.X			+= wWidth + 2;
					rect.Width		-= wWidth + 2;
				}
				else
				{
					// Far alignment places buttons from the right. Example: Right 200 and wWidth
					// 16 put the button at x 182, and the width shrinks by 18.
					location1 = new System.Drawing.Point( rect.Right - ( wWidth + 2 ), rect.Top + 1 );
					rect.Width		-= wWidth + 2;
				}
			}

			// Attempt to reusue a similar button if possible
			//
			PaneCaptionButtonUIElement buttonElement = UIElement.ExtractExistingElement( elements, typeof( PaneCaptionButtonUIElement ), true ) as PaneCaptionButtonUIElement;

			// Otherwise create a new button
			if ( null == buttonElement )
				buttonElement = new PaneCaptionButtonUIElement( this );
			else
                buttonElement.InvalidateItemAllState();

			// A reused element may have stood for a different button in the last layout, so its
			// PaneButton and Rect are always set again.
			buttonElement.PaneButton	= paneButton;
			buttonElement.Rect = new System.Drawing.Rectangle( location1, size );
			this.ChildElements.Add( buttonElement );
		}

		#endregion PositionChildElements

		#region OnMouseDown

		/// <summary>
		/// When overridden in a derived class, notifies objects that the mouse button has been pressed over this element
		/// </summary>
		/// <param name="e">Contains data about the event.</param>
		/// <param name="adjustableArea">A boolean value that is true if the DockableControlPane has an AdjustableArea.</param>
		/// <param name="captureMouseForElement">A parameter that allows us to specify if an element wants to capture the mouse.</param>
		/// <returns>True if the event should stop propagating.</returns>
		/// <remarks>
		/// <p>Any class that derives from UIElement should override this method to handle mouse down events.</p>
		/// <p class="body">Please be aware that UIElements are sparse objects nested within a UIElementsCollection off the ControlUIElement. Wherever possible, care should be taken in subclasses of UIElement to release BOTH object references and discrete event handlers regardless of whether you are rendering in the context of the design surface or at run-time so as not to impose an unnecessary burden on the .NET memory management scheme. This will mostly impact you in that you should avoid storing a reference to the ControlUIElement, as well as calls to AddHandler from PositionChildElements and any of the overrides (which should be used only as protected methods of the containing control).</p>
		/// </remarks>
		protected override bool OnMouseDown(System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			DockablePaneBase pane = this.Pane;
			if ( null != pane )
			{
				// The pane is activated on any mouse button, before any drag handling.
				pane.Activate();
			
				// If this is the left button, check for drags
				if( ( e.Button & System.Windows.Forms.MouseButtons.Left ) == System.Windows.Forms.MouseButtons.Left )
				{
					// Set for every left press, even when no drag starts. Unpinned panes are never
					// dragged from here, and a drag that starts returns true and skips the base
					// handler.
					this.mouseDown = true;

					// Dont allow dragging of unpinned panes inside their tempoarily docked state
					if ( pane.IsUnpinned == false )
					{
						// Try to start a pane drags
						if ( this.DockManager.DragManager.TryBeginPaneDrag( this, e ) )
							return true;
					}
				}
				else
					this.mouseDown = false;
			}

			// Reached with no pane, with a non-left button, with an unpinned pane, or when
			// TryBeginPaneDrag declines.
			return base.OnMouseDown (e, adjustableArea, ref captureMouseForElement);
		}

		#endregion OnMouseDown

		#region OnMouseUp

		/// <summary>
		/// When overridden in a derived class, notifies objects that the mouse button has been released over this element
		/// </summary>
		/// <param name="e">Contains data about the event.</param>
		/// <returns>True if the event should stop propagating.</returns>
		/// <remarks>
		/// <p>Any class that derives from UIElement should override this method to handle mouse up events.</p>
		/// <p class="body">Please be aware that UIElements are sparse objects nested within a UIElementsCollection off the ControlUIElement. Wherever possible, care should be taken in subclasses of UIElement to release BOTH object references and discrete event handlers regardless of whether you are rendering in the context of the design surface or at run-time so as not to impose an unnecessary burden on the .NET memory management scheme. This will mostly impact you in that you should avoid storing a reference to the ControlUIElement, as well as calls to AddHandler from PositionChildElements and any of the overrides (which should be used only as protected methods of the containing control).</p>
		/// </remarks>
		protected override bool OnMouseUp(System.Windows.Forms.MouseEventArgs e)
		{
			// Only a left-button release clears the flag; releasing another button leaves it as it
			// was.
			if ( this.mouseDown && (0 != ( e.Button & System.Windows.Forms.MouseButtons.Left ) ))
			{
				this.mouseDown = false;
			}
	
			return base.OnMouseUp (e);
		}

		#endregion OnMouseUp
		
		#region OnCaptureAborted

		/// <summary>
		/// Overriden. Called when Mouse Capture is aborted.
		/// </summary>
		protected override void OnCaptureAborted()
		{
			// Only forwards to the base; mouseDown is not changed here.
			base.OnCaptureAborted ();
		}
		#endregion OnCaptureAborted

		#region DrawTheme

		/// <summary>
		/// Method called to draw the background of the element + its border
		/// Return true to prevent the default behavior.
		/// </summary>
		/// <param name="drawParams">Parameters used to draw the element.</param>
		/// <returns>True to prevent derived elements from being drawn.</returns>
		protected override bool DrawTheme(ref UIElementDrawParams drawParams)
		{
			DockablePaneBase pane = this.Pane;
			System.Drawing.Rectangle captionRect = this.Rect;
			System.Drawing.Size borderSize;
			// In a floating window, the caption rectangle is grown into the frame border on every
			// side, and its height is then cut by one border thickness. With a 4 by 4 border, the
			// rect starts 4 pixels higher and further left and ends 4 pixels further right. Its
			// bottom stays where it was: +8 height, -4 height, with Y moved up 4.
			if ( this.DockManager.IsPaneInFloatingWindow( pane ) )
			{
				borderSize = System.Windows.Forms.SystemInformation.FrameBorderSize;
				captionRect.Inflate( borderSize );
				captionRect.Height -= borderSize.Height;
			}

			Infragistics.Win.ThemedWindow.WindowEnabledState captionState;
			// Disabled takes priority over active; any enabled pane that is not active draws as
			// inactive.
			if ( !this.Enabled )
				captionState = Infragistics.Win.ThemedWindow.WindowEnabledState.TitleBarCaptionDisabled;
			else if ( pane.IsActive )
				captionState = Infragistics.Win.ThemedWindow.WindowEnabledState.TitleBarCaptionActive;
			else
				captionState = Infragistics.Win.ThemedWindow.WindowEnabledState.TitleBarCaptionInactive;

			// Always drawn as a non-maximized window caption. The return value of
			// DrawWindowCaption becomes the DrawTheme result, which tells the framework whether
			// default drawing is replaced.
			return XPThemes.Window.DrawWindowCaption( true, Infragistics.Win.ThemedWindow.WindowState.NotMaximized, 
				captionState, ref drawParams, captionRect, drawParams.InvalidRect );
		}

		#endregion DrawTheme

		#region OnClick

		/// <summary>
		/// Called when this element has been clicked.
		/// </summary>
		protected override void OnClick()
		{
			base.OnClick ();

			// Activate the pane if possible, this will possibly dirty the child elements
			// if we are in a tabgroup.

			DockablePaneBase pane = this.Pane;
			// Base handling runs first. The children are marked dirty only when Activate reports
			// true, so they are laid out again, for example when activation changes the selected
			// pane in a tab group.
			if ( null != pane && pane.Activate() )
				this.DirtyChildElements();
		}
		#endregion OnClick

		#region OnDoubleClick

		/// <summary>
		/// Called when this object has been double-clicked.
		/// </summary>
		protected override void OnDoubleClick(bool adjustableArea)
		{
			DockablePaneBase pane = this.Pane;

			// Toggling needs a left press recorded on this caption and a pinned pane; unpinned
			// panes never toggle from a caption double-click.
			if ( this.mouseDown && null != pane && pane.IsUnpinned == false )
			{
				DockableGroupPane parentGroup = pane.Parent;
				// The parent group's ChildPaneStyle decides whether the double-click acts on the
				// whole group or only on this pane.
				ChildPaneStyle parentStyle = null != parentGroup ? parentGroup.ChildPaneStyle : pane.PaneStyle;

				// Inside a sliding or tab group, the group's own DoubleClickAction is consulted
				// and the whole group toggles; any other pane toggles by itself according to its
				// own setting.
				if ( null != parentGroup && 
						( ChildPaneStyle.SlidingGroup == parentStyle || 
							ChildPaneStyle.TabGroup == parentStyle ) )
				{
					if ( parentGroup.SettingsResolved.DoubleClickAction == PaneDoubleClickAction.ToggleDockedState )
						parentGroup.ToggleDockState( );
				}
				else if ( pane.SettingsResolved.DoubleClickAction == PaneDoubleClickAction.ToggleDockedState )
					pane.ToggleDockState( );			
			}
	
			// The base handler runs whether or not a toggle happened.
			base.OnDoubleClick( adjustableArea );
		}

		#endregion OnDoubleClick

		#region DrawChildElements
		/// <summary>
		/// Helper method to draw the children elements. By default asks the parent to draw its children using
		/// Parent.DrawChildElement methods.
		/// </summary>
		/// <param name="drawParams">Parameters used to draw the element.</param>
		protected override void DrawChildElements(ref UIElementDrawParams drawParams)
		{
			// Children are drawn first, so the VC6 lines below are painted on top of the text
			// area.
			base.DrawChildElements (ref drawParams);

			// Only draw the border if we are not using themes
			//
			if ( drawParams.UsesThemes == true )
				return;

			// Nothing extra is drawn without a dock manager, without a pane, or for a pane in a
			// floating window.
			UltraDockManager dockManager = this.DockManager;

			if ( null == dockManager || null == this.Pane )
				return;

			// Only draw the borders if necessary
			if ( dockManager.IsPaneInFloatingWindow( this.Pane ) )
				return;

			// Only the VC6 caption style adds drawing; every other style relies on the element's
			// normal rendering.
			switch ( dockManager.CaptionStyleResolved )
			{
				case CaptionStyle.Windows:
				case CaptionStyle.VSNet:
				case CaptionStyle.Default:
					// Don't do anything for system based themes. 
					break;
				case CaptionStyle.VC6:
					System.Drawing.Color highlight = drawParams.AppearanceData.BorderColor3DBase;
					bool vertical = this.Pane.HasVerticalCaption;

					// The lines follow the text area, inset by 2 pixels at each end along the
					// caption's length. For a horizontal caption, a text rect 100 wide becomes 96
					// wide, starting 2 pixels further right.
					System.Drawing.Rectangle rect = this.ImageAndTextElement.Rect;
					if (vertical)
						rect.Inflate(0, -2);
					else
						rect.Inflate(-2, 0);

					Utilities.DrawVC6Lines(drawParams.Graphics, rect, highlight, vertical);
					break;
				default:
					break;
			}
		}
		#endregion DrawChildElements
	}
}
