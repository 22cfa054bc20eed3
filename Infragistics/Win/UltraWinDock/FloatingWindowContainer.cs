/*
 * Hosts a floating dock area pane in a borderless, self-painted form and keeps the form and the
 * pane in step. AttachDockAreaPane stores the pane and manager, and SyncWithPane sets the form's
 * bounds from the pane's FloatingLocation and Size plus the frame thickness. When the user moves
 * or resizes the form, OnLocationChanged and OnSizeChanged write the new values back to the pane,
 * and a shared isAdjusting flag keeps these two directions from feeding each other.
 * FloatingWindowContainerUIElement paints the frame, finds the resize zones on the edges and hands
 * an edge drag to a WindowResizeState. KeepOnScreen moves the form back whenever the pane caption
 * lies completely outside the screen's working area.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Main UI element of the floating form: it hit-tests the frame edges for resizing, chooses
	/// resize cursors, supplies frame widths and colors, and draws a themed frame when a theme is
	/// available.
	/// </summary>
	public class FloatingWindowContainerUIElement : Infragistics.Win.ControlUIElementBase
	{
		/// <summary>
		/// Created on first use by ResizeData and kept for the element's lifetime, so one resize
		/// state spans mouse down, move, up or abort.
		/// </summary>
		private WindowResizeState resizeData = null;

		public FloatingWindowContainerUIElement(FloatingWindowContainer floatingWindow, UltraDockManager manager) : base(floatingWindow, manager){}

        public DockAreaPane DockAreaPane
        {
            // Reads through to the owning container, so it is null until a pane has been attached.
            get { return ((FloatingWindowContainer)this.Control).DockAreaPane; }
        }

		public override bool Adjustable
		{
			get
			{
				// Resizing from the edges is offered only when the resolved AllowResize is
				// explicitly True; a missing pane also turns it off.
				DockAreaPane dap = this.DockAreaPane;
				return dap != null && dap.SettingsResolved.AllowResize == DefaultableBoolean.True;
			}
		}

		public override Rectangle RectInsideBorders
		{
			get
			{
				// The form's DisplayRectangle is already shrunk by the frame size on every side,
				// so children are laid out inside the frame.
				return this.Control.DisplayRectangle;
			}
		}

		private WindowResizeState ResizeData
		{
			get 
			{
				// The element's control is always the FloatingWindowContainer, which is a Form, so
				// the cast holds.
				if ( this.resizeData == null )
					this.resizeData = new WindowResizeState( (Form)this.Control );

				return this.resizeData;
			}
		}

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.RaisedSoft;
			}
		}

		/// <summary>
		/// Maps a point in the form's coordinates to the edge or corner it falls on. The bands
		/// along each side are FrameBorderSize thick, measured from the element's Rect, and top is
		/// tested before bottom, left before right.
		/// </summary>
		private ResizeArea GetFloatingResizeLocation(Point mousePosition)
		{
			if (!this.Adjustable)
				return ResizeArea.None;

			// Frame bands are measured from the element's own rectangle, so the point must be in
			// the same coordinates as Rect.
			System.Drawing.Size borderSize = SystemInformation.FrameBorderSize;
			Rectangle frameRect = this.Rect;
			
			bool atTop = mousePosition.Y <= frameRect.Y + borderSize.Height;
			bool atBottom = mousePosition.Y >= frameRect.Bottom - borderSize.Height;
			bool atLeft = mousePosition.X <= frameRect.X + borderSize.Width;
			bool atRight = mousePosition.X >= frameRect.Right - borderSize.Height;

			// On the top or bottom band, the corner zone reaches a caption button's width past the
			// side band. Example: border 4, button width 16, Rect.X 0 and mouse X 15 on the top
			// band gives 15 <= 20, so the result is NorthWest.
			if ( (atBottom || atTop) && !atLeft && !atRight )
			{
				// Check the nearby corners.
				Size cornerSize = SystemInformation.ToolWindowCaptionButtonSize;

				atLeft = mousePosition.X <= frameRect.X + borderSize.Width + cornerSize.Width;
				atRight = mousePosition.X >= frameRect.Right - borderSize.Height - cornerSize.Width;
			}
			else if ( (atLeft || atRight) && !atTop && !atBottom )
			{
				// Check the nearby corners.
				Size cornerSize = SystemInformation.ToolWindowCaptionButtonSize;

				atTop = mousePosition.Y <= frameRect.Y + borderSize.Height + cornerSize.Height;
				atBottom = mousePosition.Y >= frameRect.Bottom - borderSize.Height - cornerSize.Height;
			}

			// A point in two bands at once gives a corner; otherwise the single band it is in
			// decides the edge.
			if (atTop)
			{
				if (atLeft)
					return ResizeArea.NorthWest;

				if (atRight)
					return ResizeArea.NorthEast;

				return ResizeArea.North;
			}
			else if (atBottom)
			{
				if (atLeft)
					return ResizeArea.SouthWest;

				if (atRight)
					return ResizeArea.SouthEast;

				return ResizeArea.South;
			}
			else if (atLeft)
				return ResizeArea.West;

			else if (atRight)
				return ResizeArea.East;

			// Points inside the frame, or any point when resizing is off, give None.
			return ResizeArea.None;
		}

		/// <summary>
		/// Returns the cursor used for Adjustable elements.
		/// </summary>
		public override Cursor GetAdjustableCursor(Point point )
		{
			// Can't adjust so return null.
			if (!this.Adjustable)
				return null;
			
			// Opposite edges and diagonal corners share a cursor; None falls through to null.
			ResizeArea resizeLocation = GetFloatingResizeLocation(point);
			switch (resizeLocation)
			{
				case ResizeArea.North:
				case ResizeArea.South:
					return Cursors.SizeNS;
				case ResizeArea.NorthWest:
				case ResizeArea.SouthEast:
					return Cursors.SizeNWSE;
				case ResizeArea.NorthEast:
				case ResizeArea.SouthWest:
					return Cursors.SizeNESW;
				case ResizeArea.East:
				case ResizeArea.West:
					return Cursors.SizeWE;
			}

			return null;
		}

		/// <summary>
		/// Returns true if the point is in the adjustable area, false if it's not.
		/// </summary>
		public override bool PointInAdjustableArea ( Point point )
		{
			// Can't adjust, so return false.
			if ( !this.Adjustable )
				return false;

			// The same edge test that OnMouseDown later uses to choose which side to drag.
			return this.GetFloatingResizeLocation(point) != ResizeArea.None;
		}

		/// <summary>
		/// Draws the borders for this element instance.
		/// </summary>
		/// <param name="drawParams">Contains information/settings about how drawing is taking place.</param>
		/// <remarks>
		/// <p class="body">This method will only be called if the element's border style 
		/// (<b>BorderStyle</b>) is Solid, Dashed, Etched, and one of the systems supported border styles. </p>
		/// <seealso cref="DrawBorders"/>
		/// <seealso cref="UIElementBorderStyle"/>
		/// <seealso cref="GetBorderWidths"/>
		/// <seealso cref="DrawFocus"/>
		/// <seealso cref="PerAppThemeAttribute"/>
		/// <seealso cref="UltraControlBase.ApplicationStyle"/>
		/// <seealso cref="UltraControlBase.VisualStyle"/>
		/// <seealso cref="UltraControlBase.CustomTheme"/>
		/// </remarks>
		protected override void DrawBorders( ref UIElementDrawParams drawParams )
		{
			// Only forwards to the base; the frame widths come from GetBorderWidths.
			base.DrawBorders (ref drawParams);
		}

		/// <summary>
		/// Returns the widths for the borders of this element instance.
		/// </summary>
		/// <param name="style">The <see cref="Infragistics.Win.UIElementBorderStyle"/> to obtain the widths for but may or may not be this elements border style <see cref="Infragistics.Win.UIElementBorderStyle"/></param>
		/// <param name="sides">The sides to get the border widths for expressed as a <see cref="System.Windows.Forms.Border3DSide"/> enumeration.</param>
		/// <returns>A <see cref="UIBorderWidths"/> structure that contains the widths for the left, top, right and bottom widths for this instance.</returns>
		/// <remarks>
		/// <p class="body">This method provides the interface for obtaining the border widths for the element. The argument specified can be a different style than the <see cref="BorderStyle"/> of this element to allow the application to determine how much space would be taken if the style was not the current style.</p>
		/// <p class="note"><b>Note: </b>Because of the multiple border styles possible for Element's and the rich set of border sides for an Element, we decided to use fairly typical flags representation for the sides as a standard System.Windows.Forms.Border3DSide enumeration. If for some reason this enumeration needs to be changed, the argument type may change.</p>
		/// <seealso cref="DrawBorders"/>
		/// <seealso cref="UIElementBorderStyle"/>
		/// <seealso cref="UIBorderWidths"/>
		/// <seealso cref="Border3DSide"/>
		/// <seealso cref="DrawFocus"/>
		/// <seealso cref="UltraControlBase.ApplicationStyle"/>
		/// <seealso cref="UltraControlBase.VisualStyle"/>
		/// <seealso cref="UltraControlBase.CustomTheme"/>
		/// <seealso cref="PerAppThemeAttribute"/>
		/// </remarks>
		public override UIElementBorderWidths GetBorderWidths( UIElementBorderStyle style, Border3DSide sides )
		{
			// The widths come only from the system frame border size, whatever style and sides are
			// passed: horizontal thickness for left and right, vertical for top and bottom.
			UIElementBorderWidths widths = new UIElementBorderWidths();

			System.Drawing.Size frameSize = SystemInformation.FrameBorderSize;
			
			widths.Left = widths.Right = frameSize.Width;
			widths.Top = widths.Bottom = frameSize.Height;

			return widths;
		}

		/// <summary>
		/// Initializes the appearance for this element instance.
		/// </summary>
		/// <param name="appearance">The <see cref="AppearanceData "/> structure to update. This is an output only parameter. The <b>AppearanceData </b>is pre-initialized with Default values except where those Default values are overridden in the element's<b> Appearance</b> instance.</param>
		/// <param name="requestedProps">OutArg:bitflags indicating which properties to resolve. </param>
		/// <remarks>
		/// <br></br>
		/// <p class="body">Most all element drawing is handled based on UIElement.Appearance. 
		/// The derived element may need to override InitAppearance to inject computed data 
		/// or to resolve property values from sources other than UIElement.Appearance instance.</p>
		/// <p class="note"><b>Note: </b>This method should always make a call to the base implementation.</p>
		/// </remarks>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// Whenever we ask for border color alone, in theory we should use the properties which the borders draw based on 
			// the application style; however, since we are overriding border widths etc., 
			// we need to use the default color for borders.
			if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) &&
				( requestedProps & AppearancePropFlags.BorderColor ) == AppearancePropFlags.BorderColor )
			{
				// Focus decides between the active and inactive system border colors, so
				// OnActivated and OnDeactivate invalidate the element to repaint them.
				if ( this.Control.Focused )
					appearance.BorderColor = SystemColors.ActiveBorder;
				else
					appearance.BorderColor = SystemColors.InactiveBorder;

				// The flag is cleared so the base does not resolve the border color again over the
				// one set here.
				requestedProps = (requestedProps & ~(Infragistics.Win.AppearancePropFlags.BorderColor));
			}

			base.InitAppearance (ref appearance, ref requestedProps);
		}

		/// <summary>
		/// Called when the mouse pointer is over the control's client area.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseMove( MouseEventArgs e )
		{
			// The cursor changes only while this element holds the mouse capture, that is after
			// OnMouseDown started a resize; the point goes to the resize state in screen
			// coordinates.
			if ( this.HasCapture )
				this.ResizeData.SetResizeCursor( this.Control.PointToScreen( new Point( e.X, e.Y ) ) );

			base.OnMouseMove( e );
		}

		/// <summary>
		/// Process MouseUp messages for the element.
		/// </summary>
		/// <param name="e">A <see cref="MouseEventArgs"/> that contains information about the text box the mouse was up on.</param>
		/// <returns>True if the mouse-up is allowed or relavent, false otherwise.</returns>
		/// <remarks>
		/// <p class="body">The element area takes a request to provide notification of mouse message when the mouse is on the element. This call will then occur instead of the notification of MouseMove and any other mouse message if the mouse is over the element. The element is inspected for sub-elements when a mouse message occurrs. If the mouse is over a sub-element, the sub-elements area has preference.</p>	
		/// <p class="note"><b>Note: </b>If the element is interested in tooltips (see <b>LookupNeededForToolTips, </b>it will get <b>OnMouseEnter</b> and <b>OnMouseMove</b> notifications regardless of if it is interested in the other mouse messages.</p>	
		/// <p class="body">The return result from this mouse message has more ramifications than to other messages because the element referenced is used from then on via <b>UltraControlBase.MouseCaptureElement</b> to indicate the object that wished to capture the mouse. This will only be of interest if the element also returned true to <b>ElementWantsMouseCapture.</b> This element is then referenced via <b>UltraControlBase.MouseCaptureElement.</b> The MouseCaptureElement allows an object to say where the mouse has been when the releases the mouse capture. The implications are that then the object gets the <b>OnMouseDown</b> then any subsequent mouse messages go to the element which requested the capture. The capture element may be a element which could take the focus with a mouse-up. As a consequence, if there is a focusable element, it gets the focus before the MouseDown message get dispatched. As a result of getting mouse messages, the control asks for focus via its element. In turn, other elements that could have focus and do, get <b>XXXXX.</b>	
		/// </p>
		/// </remarks>
		protected override bool OnMouseUp( MouseEventArgs e )
		{
			// Hands the release point, in screen coordinates and with false, to the resize state
			// on every mouse up.
			this.ResizeData.Resize( this.Control.PointToScreen( new Point( e.X, e.Y ) ), false );

			return base.OnMouseUp( e );
		}

		/// <summary>
		/// Called by the control when the control is requested to abort capturing the mouse cursor.
		/// </summary>
		/// <remarks>
		/// <p class="body">This method provides an opporunity to cleanup any state that was tracking a mouse sequence that started in OnMouseDown. The extending element should call the base class implementation of this method to ensure that the element capture cursor is cleared correctly.</p>
		/// </remarks>
		protected override void OnCaptureAborted()
		{
			// An aborted capture calls the same Resize with an empty point and true, so the resize
			// state can close the operation without a real position.
			this.ResizeData.Resize( Point.Empty, true );
			base.OnCaptureAborted();
		}

		/// <summary>
		/// Process MouseDown messages for an element.
		/// </summary>
		/// <param name="e">A <see cref="MouseEventArgs"/> that contains the information about the control's position.</param>
		/// <param name="adjustableArea">Indicates that the mouse is in an Adjustable area.</param>
		/// <param name="captureMouseForElement">OutArg: Since the MouseDown can change the position of the control and change the element the mouse is over, the element must indicate up front (if it wishes the mouse down) whether it wants the mouse stream from this time onwards to be sent to itself. If this element wants the capture, set this out argument to reference the element. If this element is not interested in capturing the mouse, set this argument to null.</param>
		/// <returns>True, if the element has handled the mouse down and wishes the application to not pass the mouse down to this element's parent. False, otherwise.</returns>
		/// <remarks>
		/// <p class="body">Most commonly, occurs when the user is interested in doing begin a capture to do a drag or some other module (one that can effect a change in position in a control) and wants to a mouse move stream to have a view of what is happening. This would be something like making a window larger or making a sash adjustment. The element captures the mouse by specifying itself in the OutArg of this message to indicate the element interest in the mouse messages. If the element takes the mouse down, input messages to UltraControlBase will be routed to the capture element. The element capturing the mouse will take the mouse messages until the capture is released. The mouse is released when the user releases the mouse or the app cancels capture. <b>OnCaptureAborted</b> is called when the app cancels capture and the element should do any internal cleanup.</p>
		/// <p class="note"><b>Note: </b>If the element does not request the mouse and return true, the ultraControlBase object will not give the element any further mouse messages. <b>bool adjustableArea</b> indicates that <b>PointInAdjustableArea</b> was true for the element first hit tested for. The adjustableArea arg is true if either this element or a child element the mouse was over, indicated adjustable area.</p>
		/// </remarks>
		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref Infragistics.Win.UIElement captureMouseForElement )
		{
			// Only do stuff if this is a left mouse down on the adjustable area.
			if ( !adjustableArea || ((int)e.Button & (int)MouseButtons.Left) != (int)MouseButtons.Left )
				return base.OnMouseDown( e, adjustableArea, ref captureMouseForElement );

			// The point stays in form coordinates for the edge test and is turned into screen
			// coordinates only for BeginResize.
			Point mousepoint = new Point( e.X, e.Y );
			ResizeArea resizeLocation = GetFloatingResizeLocation( mousepoint );

			DockAreaPane dap = this.DockAreaPane;

			// Only an explicit False stops the drag here; the edge itself already had to pass the
			// Adjustable check in the hit test.
			if (dap != null && dap.SettingsResolved.AllowResize!=DefaultableBoolean.False)
			{
				// need to get the minimum and maximum sizes for the pane and add to it the the size of the frame. 
				Size minimumSize = dap.MinimumSizeResolved;
				// The pane's limits cover its content only, so the frame is added to get limits
				// for the whole window.
				Size maximumSize = dap.MaximumSizeResolved;
				// The difference between the form size and its DisplayRectangle is the total frame
				// thickness across both sides of each axis.
				Size fullBorderWidth	= new Size( this.Control.Width - this.Control.DisplayRectangle.Width, this.Control.Height - this.Control.DisplayRectangle.Height );
				
				// A minimum of zero or less stays as it is, with no frame added. Example: minimum
				// width 50 and a frame total of 8 give 58.
				if ( minimumSize.Width > 0 )
					minimumSize.Width += fullBorderWidth.Width;
				if ( minimumSize.Height > 0 )
					minimumSize.Height += fullBorderWidth.Height;
				// A maximum of zero or less is read as no limit and replaced by the system's
				// largest trackable window size.
				if ( maximumSize.Width > 0 )
					maximumSize.Width += fullBorderWidth.Width;
				else
					maximumSize.Width = SystemInformation.MaxWindowTrackSize.Width;
				if ( maximumSize.Height > 0 )
					maximumSize.Height += fullBorderWidth.Height;
				else
					maximumSize.Height = SystemInformation.MaxWindowTrackSize.Height;

				// The element takes the mouse capture only when the resize state agrees to start;
				// otherwise the base handles the press.
				if ( this.ResizeData.BeginResize( this.Control.PointToScreen( mousepoint ), resizeLocation, minimumSize, maximumSize ) )
				{
					captureMouseForElement = this;
					return true;
				}
			}
			return base.OnMouseDown( e, adjustableArea, ref captureMouseForElement );
		}

		/// <summary>
		/// Draws the element using the <see cref="System.Windows.Forms.VisualStyles.VisualStyleRenderer"/> class.
		/// </summary>
		/// <param name="drawParams">Contains information/settings about how drawing is taking place.</param>
		/// <returns>True if the element is drawn, false if it wasn't.</returns>
		/// <remarks>
		/// <p class="body">This method is used when an element is drawing using XPTheme rendering. The element will have 
		/// this method called if it overrides the call to get its Draw Phases. The author of the call should be using the 
		/// <see cref="DrawParams.XPThemeClass "/> method in <b>UIElementDrawParams</b>. This method is passed in a base 
		/// drawing delegate in the <b>UIElementDrawParams </b>so an element can easily delegate back to the base element the 
		/// class rendering when our code detects that a theme is not available to use.</p>
		/// </remarks>
		protected override bool DrawTheme ( ref UIElementDrawParams drawParams )
		{
			// The theme's active state follows the pane's IsActive, not the form's focus.
			FloatingWindowContainer fwc	=	(FloatingWindowContainer)this.Control;

			bool	active	=	fwc.DockAreaPane != null && fwc.DockAreaPane.IsActive;

			Rectangle rect = this.Rect;
			// Each frame strip is cut from the element rectangle using these widths. Example: Rect
			// 200 wide with right width 4 gives a right strip at Right - 4, 4 wide.
			UIElementBorderWidths borderWidths = this.GetBorderWidths(this.BorderStyle, Border3DSide.All);
			rect.Width = borderWidths.Left;

			// The left strip is drawn first and acts as a test: if the theme does not handle it,
			// false is returned so the caller draws the frame without themes.
			bool handled = Infragistics.Win.XPThemes.Window.DrawWindowFrame(true, ThemedWindow.FramePart.Left, active, ref drawParams, rect, drawParams.InvalidRect);

			if (handled == false)
				return false;

			rect = this.Rect;
			rect.X = rect.Right - borderWidths.Right;
			rect.Width = borderWidths.Right;
			// The results of the right and bottom strips are ignored; once the left strip
			// succeeded the drawing is treated as themed.
			Infragistics.Win.XPThemes.Window.DrawWindowFrame(true, ThemedWindow.FramePart.Right, active, ref drawParams, rect, drawParams.InvalidRect);

			rect = this.Rect;
			rect.Y = rect.Bottom - borderWidths.Bottom;
			rect.Height = borderWidths.Bottom;
			Infragistics.Win.XPThemes.Window.DrawWindowFrame(true, ThemedWindow.FramePart.Bottom, active, ref drawParams, rect, drawParams.InvalidRect);

			rect = this.Rect;
			// The top strip is as tall as the top border width and is drawn as a caption rather
			// than a frame part.
			rect.Height = borderWidths.Top;

			ThemedWindow.WindowEnabledState state;
			// Disabled takes precedence, then the pane's active state decides between Active and
			// Inactive.
			if (!this.Enabled)
				state = ThemedWindow.WindowEnabledState.Disabled;
			else if (active)
				state = ThemedWindow.WindowEnabledState.Active;
			else
				state = ThemedWindow.WindowEnabledState.Inactive;
			Infragistics.Win.XPThemes.Window.DrawWindowCaption(true, ThemedWindow.WindowState.Normal, state, ref drawParams, rect, drawParams.InvalidRect);
			
			// Only the frame strips and top caption are drawn here, and true reports the element
			// as drawn.
			return true;
		}
	}

	/// <summary>
	/// Storage for Resize data
	/// </summary>
	internal partial class WindowResizeState
	{
		#region Fields

			#region Private Fields
		
		/// <summary>
		/// Every field starts empty, None or false, so a new instance describes no active resize.
		/// </summary>
		private Rectangle	resizeFrame	= Rectangle.Empty;
		private Point		resizePoint = Point.Empty;
		private Point		startPoint	= Point.Empty;
		private Rectangle	oldFrame	= Rectangle.Empty;
		private ResizeArea resizeLocation = ResizeArea.None;
		/// <summary>
		/// Read from the system setting when the instance is created, not on each drag.
		/// </summary>
		private bool dragRectangle = SystemInformation.DragFullWindows;
		private Form frm = null;
		private bool isSizing = false;
		/// <summary>
		/// Default track limits come from the system values at construction.
		/// </summary>
		private Size minimumWindowTrackSize = SystemInformation.MinWindowTrackSize;
		private Size maximumWindowTrackSize = SystemInformation.MaxWindowTrackSize;
		private IAsyncResult asyncResult = null;

			#endregion Private Fields

		#endregion Fields

		#region Constructors

		internal WindowResizeState(Form frm)
		{
			// A form is required; a null argument throws before any state refers to it.
			if (frm == null)
				throw new ArgumentNullException(ResourceStrings.GetString("LE_V2_Exception_30"));

			this.frm = frm;
		}
		#endregion Constructors
	}

	/// <summary>
	/// Form that hosts a floating dock area pane.
	/// </summary>
	[ToolboxItem(false)]
	public class FloatingWindowContainer : System.Windows.Forms.Form, Infragistics.Win.IUltraControlElement, IMouseRouter
	{
		/// <summary>
		/// Borderless form that the dock manager uses as the window of a floating pane.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Null until AttachDockAreaPane; most members check for this and do nothing while it is
		/// null.
		/// </summary>
		private DockAreaPane dockAreaPane = null;
		private UltraDockManager manager = null;
		private FloatingWindowContainerUIElement controlUIElement = null;
		private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
		/// <summary>
		/// Re-entrancy guard shared by UpdatePosition, OnLocationChanged and OnSizeChanged. While
		/// it is set, changes the form makes to its own bounds are not copied back into the pane.
		/// </summary>
		private bool isAdjusting = false;
		/// <summary>
		/// Also records whether the static key hook is attached, so it is added and removed only
		/// once.
		/// </summary>
		private bool isDesignMode = false;

		internal FloatingWindowContainer()
		{ 
			this.InitializeComponent();

			// The form paints all of itself through the UI element, with no background erase and
			// no opaque fill from Windows Forms, and it cannot take focus by selection.
			this.SetStyle( ControlStyles.UserPaint, true );
			this.SetStyle( ControlStyles.AllPaintingInWmPaint, true );
			this.SetStyle( ControlStyles.Opaque, true );
			this.SetStyle( ControlStyles.UserMouse, true );
			this.SetStyle( ControlStyles.Selectable, false );
			this.SetStyle( ControlStyles.SupportsTransparentBackColor, false );
			// Applies the style bits set above to the window.
			this.UpdateStyles();
		}

		/// <summary>
		/// The pane must not be null, because its Manager is read at once.
		/// </summary>
		internal void AttachDockAreaPane( DockAreaPane dockAreaPane )
		{
			// Get rid of old subscribers
			//
			this.Unhook();

			// Store a references
			//
			this.dockAreaPane = dockAreaPane;
			// The manager has to be set before SyncWithPane, which reads the manager's visibility
			// and Enabled state.
			this.manager = dockAreaPane.Manager;

			// Position the container
			//
			this.SyncWithPane();

			// Hook into events
			//
			((SubObjectBase)this.dockAreaPane).SubObjectPropChanged += this.SubObjectPropChangeHandler;

			// Hooks the key hook again only if the manager is in design mode; Unhook above removed
			// any previous hook first.
			this.DesignModeHook();
		}

		/// <summary>
		/// Copies the pane's position, size, visibility and enabled state onto the form; it does
		/// nothing before a pane is attached.
		/// </summary>
		internal void SyncWithPane()
		{
			if ( null == this.dockAreaPane )
				return;

			// Zero minimum and maximum sizes remove the form's own size limits, so the size
			// UpdatePosition assigns is not clamped.
			this.MaximumSize = new Size( 0, 0);
			this.MinimumSize = new Size( 0, 0);
			this.UpdatePosition( true );
			// Visibility and enabled state are taken from the manager on every sync, not just at
			// attach time.
			this.Visible = this.Manager.IsVisible( this );
			this.Enabled = this.Manager.Enabled;
		}

		/// <summary>
		/// No system border or caption, and no taskbar entry, so all chrome is drawn by the UI
		/// element.
		/// </summary>
		private void InitializeComponent()
		{
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FloatingWindowContainer";
			this.ShowInTaskbar = false;
			this.Text = "";
		}

		/// <summary>
		/// Gets or sets the cursor used to display the currently moused-over object.
		/// If you set this peroperty to De-values Cursor then the container will return
		/// the ultraControlBase'sCursor property.
		/// </summary>
		public override Cursor Cursor
		{
			// The cursor of the element under the mouse comes first, such as a resize cursor over
			// the frame, then the manager's cursor, and the form's own cursor last.
			get
			{
				// get the cursor for the element being moused-over
				if ( null != this.ControlUIElement )
				{
					Cursor cursor = this.ControlUIElement.CurrentCursor;
					
					if ( null != cursor )
						return cursor;
				}

				// default to the dock manager's cursor
				if ( null != this.manager )
					return this.manager.Cursor;

				return base.Cursor;
			}
			set
			{
				// The set value is returned only when no element cursor and no manager are
				// present.
				base.Cursor = value;
			}
		}

		public override Rectangle DisplayRectangle
		{
			// Shrinks the base rectangle by FrameSize on each side. Example: a 208x108 base with a
			// 4x4 frame gives 200x100 starting at (4, 4).
			get
			{
				Rectangle displayRect = base.DisplayRectangle;
				Size frameSize = this.FrameSize;
				displayRect.Inflate( -frameSize.Width, -frameSize.Height );

				return displayRect;
			}
		}

		/// <summary>
		/// Returns the UltraDockManager to which this container belongs. Read-only.
		/// </summary>
		public UltraDockManager Manager
		{
			get { return this.manager; }
		}

		/// <summary>
		/// Gets the DockAreaPane form which the control is floating.
		/// </summary>
		public DockAreaPane DockAreaPane
		{
			get { return this.dockAreaPane; }
		}

		internal WindowDockingArea DockingArea
		{
			// Null while no pane is attached; otherwise the pane's Container.
			get
			{
				DockAreaPane pane = this.DockAreaPane;

				if (pane == null)
					return null;

				return pane.Container;
			}
		}

		/// <summary>
		/// Returns the main UI element of the control
		/// </summary>
		protected virtual Infragistics.Win.ControlUIElementBase ControlUIElement
		{
			// Created only once a manager is known, so it stays null before AttachDockAreaPane and
			// callers check for null.
			get 
			{
				if ( null == this.controlUIElement && null != this.Manager )
					this.controlUIElement = new FloatingWindowContainerUIElement( this, this.Manager );
				
				return this.controlUIElement;
			}
		}

		/// <summary>
		/// Event handler called by control when a subobject property change notification is recieved
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			// Cached so the same delegate instance is used each time the pane's change event is
			// subscribed.
			get 
			{ 
				if ( null == this.subObjectPropChangeHandler )
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( OnSubObjectPropChanged );
				
				return this.subObjectPropChangeHandler; 
			}
		}

		/// <summary>
		/// returns a size struct whose with and height values are the size of the floatingwindow minus
		/// the size of the display rectangle
		/// </summary>
		private Size FrameSize
		{
			// No pane means no frame. A resizable pane uses the sizing frame thickness and any
			// other setting uses the fixed frame thickness.
			get
			{
				if ( null == this.dockAreaPane )
					return Size.Empty;

				if ( this.dockAreaPane.SettingsResolved.AllowResize == DefaultableBoolean.True )
					return SystemInformation.FrameBorderSize;				
				else
					return SystemInformation.FixedFrameBorderSize;				
			}
		}

		/// <summary>
		/// Only key-down messages are handed to the UI element, and only while the hook is attached
		/// in design mode.
		/// </summary>
		private void OnAppKeyHook(object sender, Infragistics.Win.KeyHookArgs e)
		{
			if (e.EventType == WM.KEYDOWN && this.ControlUIElement != null)
				this.ControlUIElement.ProcessKeyDown(this, e);
		}

		/// <summary>
		/// Hooks keys at most once, and only when a manager exists and reports design mode.
		/// </summary>
		private void DesignModeHook()
		{
			if (this.isDesignMode)
				return;

			if (this.Manager == null)
				return;

			if (this.Manager.IsDesignMode == false)
				return;

			this.isDesignMode = true;
			this.HookKeys();
		}

		private void HookKeys()
		{
			// KeyHookSource.KeyHook is static, so the form stays referenced until UnhookKeys runs.
			Infragistics.Win.KeyHookSource.KeyHook += new Infragistics.Win.KeyHookHandler(this.OnAppKeyHook);
		}

		private void UnhookKeys()
		{
			// A new delegate for the same instance and method equals the one added, so this
			// removes it.
			Infragistics.Win.KeyHookSource.KeyHook -= new Infragistics.Win.KeyHookHandler(this.OnAppKeyHook);
		}

		/// <summary>
		/// Removes the pane's property change handler, then removes the key hook only if
		/// DesignModeHook attached it, and clears the flag so a later attach can hook again.
		/// </summary>
		private void Unhook()
		{
			if (null != this.dockAreaPane && null != this.subObjectPropChangeHandler)
				((SubObjectBase)this.dockAreaPane).SubObjectPropChanged -= this.subObjectPropChangeHandler;

			if (this.isDesignMode == false)
				return;

			this.isDesignMode = false;
			this.UnhookKeys();
		}

		/// <summary>
		/// Overridden. Called to handle the Form's OnPaint event.
		/// </summary>
		/// <param name="pe">Paint event arguments</param>
		protected override void OnPaint( System.Windows.Forms.PaintEventArgs pe )
		{
			// If we have a control element and manager, draw
			//
			if ( null != this.ControlUIElement && null != this.manager && !this.manager.IsUpdating )
			{
				this.SuspendLayout();
				// The third argument is true when the DoubleBuffer style is not set, and alpha
				// blending follows the manager.
				this.ControlUIElement.Draw( pe.Graphics, pe.ClipRectangle, ! base.GetStyle(ControlStyles.DoubleBuffer), this.manager.AlphaBlendEnabled );
				this.ResumeLayout(true);
			}

			base.OnPaint(pe);
		}

		/// <summary>
		/// Releases the unmanaged resources used by the <see cref="FloatingWindowContainer"/> and optionally releases the managed resources.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing == true && this.components != null)
				this.components.Dispose(); 

			// Runs whether or not disposing is true, so the static key hook always lets go of this
			// form.
			this.Unhook();

			base.Dispose( disposing );
		}

		/// <summary>
		/// Ensure that the container remains visible.
		/// </summary>
		internal void KeepOnScreen()
		{
			// Ensuring visibility of a container only makes
			// sense for floating panes
			//
			PaneCaptionUIElement element = this.GetPaneCaptionUIElement();

			if ( null == element || null == element.Control )
				return;

			// Avoid moving off-screen docked AnchoredControlHost for AutoHide floating window.
			if (-10000 == element.Control.Left)
				return;

			// Get the bounding rects of the element (parent control)
			Rectangle elementRect = element.Control.RectangleToScreen( element.Rect );
			
			if ( elementRect.IsEmpty )
				return;

			// Get the current working area
			Rectangle workingArea = Screen.GetWorkingArea( elementRect );

			// Get our bounds
			Rectangle containerRect = this.Bounds;

			// Do we need to be moved?
			//
			if ( !workingArea.IntersectsWith( elementRect ) )
			{
				if ( elementRect.Top < workingArea.Top )
					this.Top = workingArea.Top;
				else if ( elementRect.Top >= workingArea.Bottom )
					this.Top = workingArea.Bottom - containerRect.Height;
				else if ( elementRect.Left < workingArea.Left )
					this.Left = workingArea.Left;
				else if ( elementRect.Left >= workingArea.Right )
					this.Left = workingArea.Right - containerRect.Width;
			}
		}

		/// <summary>
		/// Finds the caption element used by KeepOnScreen: first in the pane's containing control,
		/// then by child pane style.
		/// </summary>
		private PaneCaptionUIElement GetPaneCaptionUIElement()
		{
			if ( null == this.dockAreaPane )
				return null;

			DockControlBase containingControl = this.dockAreaPane.ContainingControl;

			// First check the containing control.
			//
			PaneCaptionUIElement element = GetCaptionFromContainingControl( containingControl );

			if ( null != element )
				return element;

			// Should only need to check the group pane case here.
			//
			DockAreaPane dap = this.dockAreaPane;
			
			// Every branch returns, so only the first child pane is looked at, and a pane with no
			// children gives null.
			foreach( DockablePaneBase pane in dap.Panes )
			{
				switch ( dap.ChildPaneStyle )
				{
					// A tab group takes the caption from the selected tab's control instead of the
					// pane in the loop.
					case ChildPaneStyle.TabGroup:
					{
						DockablePaneBase selected = dap.SelectedTabPane;

						if ( null == selected )
							return null;

						return GetCaptionFromContainingControl( selected.ContainingControl );
					}
					case ChildPaneStyle.SlidingGroup:
						return null;
					default:
					{
						if ( pane is DockableControlPane )
						{
							// A control pane whose control is not inside the area's containing
							// control gives no caption.
							if ( !containingControl.Contains( pane.ContainingControl ) )
								return null;

							return GetCaptionFromContainingControl( pane.ContainingControl );
						}
						else
							return null;
					}
				}
			}

			return null;
		}

		private PaneCaptionUIElement GetCaptionFromContainingControl( DockControlBase containingControl )
		{
			if ( null == containingControl )
				return null;

			// Searches the control's main element tree for the first descendant of the caption
			// element type.
			UIElement element = ((Infragistics.Win.IUltraControlElement)containingControl).MainUIElement;

			if ( null == element )
				return null;

			return element.GetDescendant( typeof( PaneCaptionUIElement ) ) as PaneCaptionUIElement;
		}

		/// <summary>
		/// Overridable, raisese the location changed event
		/// </summary>
		/// <param name="e">event arguments</param>
		protected override void OnLocationChanged( System.EventArgs e )
		{
			// Update the dap with the new location
			// but don't reset the location since we're 
			// already here!
			//
			if ( null != this.dockAreaPane )
			{
				// A move made by the user is bound to the screen and then recorded; KeepOnScreen
				// may change Location again, and that nested event falls into the branch below.
				if ( !this.isAdjusting )
				{
					this.isAdjusting = true;

					// Bind the floating window to the working area.
					//
					this.KeepOnScreen();

					// Recorded after KeepOnScreen so the pane keeps the corrected position.
					this.dockAreaPane.FloatingLocation = this.Location;

					this.isAdjusting = false;
				}
				else if ( this.dockAreaPane.FloatingLocation == DockAreaPane.UseSystemDefaults )
				{
					this.dockAreaPane.FloatingLocation = this.Location;
				}
			}

			base.OnLocationChanged( e );
		}

		/// <summary>
		/// Returns the client size of a proposed window size, based on the FrameSize of this window
		/// </summary>
		/// <param name="windowSize">Size of the window</param>
		/// <returns>Client size of the window (lesser of both dimensions)</returns>
		private Size GetClientSizeFromWindowSize( Size windowSize )
		{
			// Removes the frame from both sides of each axis, with no lower bound, so a small
			// window can give a negative client size.
			Size ffSize = this.FrameSize;

			windowSize.Width = windowSize.Width - ( ffSize.Width * 2 );
			windowSize.Height = windowSize.Height - ( ffSize.Height * 2 );

			return windowSize;
		}

		/// <summary>
		/// Returns the window size of a proposed client size, based on the FrameSize of this window
		/// </summary>
		/// <param name="clientSize">Size of the client</param>
		/// <returns>Window size of a client</returns>
		private Size GetWindowSizeFromClientSize( Size clientSize )
		{
			// Adds the frame to both sides of each axis. Example: a 200x100 client with a 4x4
			// frame gives a 208x108 window.
			Size ffSize = this.FrameSize;

			clientSize.Width = clientSize.Width + ( ffSize.Width * 2 );
			clientSize.Height = clientSize.Height + ( ffSize.Height * 2 );

			return clientSize;
		}

		/// <summary>
		/// Updates the position of the container
		/// </summary>
		/// <param name="useStartPosition">Determines if we use our internal defaults (false) or start position of the form</param>
		private void UpdatePosition( bool useStartPosition )
		{
			// Set a lock with Y so we don't evaluate/process
			// the following methods and properties
			//
			if ( true == this.isAdjusting )
				return;

			this.isAdjusting = true;

			// Store where the container was positioned
			//
			Point pt = this.dockAreaPane.FloatingLocation;

			if ( useStartPosition )
			{
				// A pane without a stored location lets Windows choose the bounds; any other value
				// is used exactly.
				if ( pt == DockAreaPane.UseSystemDefaults )
					this.StartPosition = FormStartPosition.WindowsDefaultBounds;
				else
					this.StartPosition = FormStartPosition.Manual;
			}

			// Synch the sizes
			Size sz = this.dockAreaPane.Size;

			// Account for the size of the frame
			sz = this.GetWindowSizeFromClientSize( sz );

			// Have things changed?
			bool locChanged = pt != this.Location;
			// Compares against the window size, after the frame has been added to the pane size.
			bool sizeChanged = this.Size != sz;

			// Set the location of the container
			//
			if ( locChanged && sizeChanged )
				this.Bounds = new Rectangle(pt, sz);
			else if ( locChanged )
				this.Location = pt;
			else if ( sizeChanged )
				this.Size = sz;

			// Ok, we can resume evaluation
			//
			if ( locChanged )
				this.KeepOnScreen();

			this.isAdjusting = false;
		}

		/// <summary>
		/// Event handler called when a subobject property is changed
		/// </summary>
		/// <param name="propChange">Information about the property change.</param>
		protected virtual void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			// Sync the border styles and position
			this.SyncWithPane();
		}

		/// <summary>
		/// Overridable, raises the sizechanged event
		/// </summary>
		/// <param name="e">event arguments</param>
		protected override void OnSizeChanged( System.EventArgs e )
		{
			// The base runs first, so SizeChanged subscribers are notified even when the size is
			// not written back.
			base.OnSizeChanged( e );
			
			// Don't update position/size
			// if we don't have a reference to the dap
			//
			if ( this.isAdjusting || null == this.dockAreaPane )
				return;

			Size frameSize = this.FrameSize;
			Size newSize = this.Size;

			// Turns the window size back into a pane size. Example: 208x108 with a 4x4 frame gives
			// 200x100, and a 6x6 window gives -2 on each axis, which is raised to 0 below.
			newSize.Width -= ( frameSize.Width * 2 );
			newSize.Height -= ( frameSize.Height * 2 );

			if ( newSize.Width < 0 )
				newSize.Width = 0;

			if ( newSize.Height < 0 )
				newSize.Height = 0;

			// Setting the pane size can raise the pane's property change, which runs SyncWithPane;
			// the size it then applies matches this one.
			this.dockAreaPane.Size = newSize;
		}

		/// <summary>
		/// called when the window is activated or deactivated. We want to invalidate the area occupied by
		/// our 3d borders.
		/// </summary>
		/// <param name="e">provides information about the event</param>
		protected override void OnActivated( System.EventArgs e )
		{
			base.OnActivated (e);

			// Lets the manager refresh its floating detection areas whenever this form becomes
			// active.
			if ( this.Manager != null )
				this.Manager.InvalidateFloatingDetectionAreas();

			// Pulls the form back onto the screen each time it is activated, not just after moves.
			this.KeepOnScreen();

			// Repaints the frame so its color and theme state follow the new state.
			if ( null != this.ControlUIElement )
				this.ControlUIElement.Invalidate();
		}


		/// <summary>
		/// called when the window is deactivated. We want to invalidate the area occupied by
		/// our 3d borders.
		/// </summary>
		/// <param name="e">provides information about the event</param>
		protected override void OnDeactivate( System.EventArgs e )
		{
			base.OnDeactivate (e);

			// Same refresh as on activation, but the form is not moved when it loses activation.
			if ( this.Manager != null )
				this.Manager.InvalidateFloatingDetectionAreas();

			if ( null != this.ControlUIElement )
				this.ControlUIElement.Invalidate();
		}

		#region IUltraControlElement Members
		
		Infragistics.Win.ControlUIElementBase Infragistics.Win.IUltraControlElement.MainUIElement
		{
			get
			{
				// Hands out the lazily created element, which is null until a manager is attached.
				return this.ControlUIElement;
			}
		}
		#endregion // IUltraControlElement

		#region IMouseRouter Members

		void IMouseRouter.OnAppCommandMouseDown(MouseEventArgs e) 
		{
			// Routed application mouse events go to the form's own mouse handlers, the same path
			// as direct input.
			this.OnMouseDown( e);
		}

		void IMouseRouter.OnAppCommandMouseMove(MouseEventArgs e)
		{
			this.OnMouseMove(e);
		}
	  
		void IMouseRouter.OnAppCommandMouseUp(MouseEventArgs e)
		{
			this.OnMouseUp(e);
		}

		void IMouseRouter.OnAppCommandDoubleClick(MouseEventArgs e)
		{
			// The double click is raised with empty EventArgs, so the mouse position and button
			// are not passed on.
			this.OnDoubleClick( System.EventArgs.Empty );
		}

		void IMouseRouter.J(MouseEventArgs e) { ((IMouseRouter)this).OnAppCommandMouseDown(e); }
		void IMouseRouter.K(MouseEventArgs e) { ((IMouseRouter)this).OnAppCommandMouseMove(e); }
		void IMouseRouter.L(MouseEventArgs e) { ((IMouseRouter)this).OnAppCommandMouseUp(e); }
		void IMouseRouter.I(MouseEventArgs e) { ((IMouseRouter)this).OnAppCommandDoubleClick(e); }
		#endregion
	}
}
