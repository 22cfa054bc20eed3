/*
 * Shows one unpinned pane as a flyout from the edge of its unpinned tab area and hides it again,
 * with an optional sliding animation. ShowFlyout sizes the flyout and starts two timers. The
 * animation timer steps animationStep between SHOW_FIRST_STEP and SHOW_SECOND_STEP. The hide timer
 * checks the mouse, the tab and focus, and moves state among Shown, StayClosing, Closing and
 * Reopening. Once it sees no interest for AutoHideDelay, it starts CloseFlyout. HideFlyoutNow is
 * the single place where the timers stop, handlers are unhooked and the pane is released. The
 * nested designer classes let the splitter be dragged and show the context menu at design time.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;
using Infragistics.Win.UltraWinDock.Design;

namespace Infragistics.Win.UltraWinDock
{
	#region AutoHideControl Class
	/// <summary>
	/// A control that displays the associated UIElement.
	/// </summary>
	[ToolboxItem(false)]
	[Designer(typeof(AutoHideContainerDesigner), typeof(IDesigner))]
	public partial class AutoHideControl : DockControlBase , IDockingArea
	{
		#region Member Variables

		/// <summary>
		/// Used as the animation timer's Interval; nothing in this class assigns it.
		/// </summary>
		private int						animationTicks = 0;
		/// <summary>
		/// Created lazily by ControlUIElement, and only once the owner is an UltraDockManager.
		/// </summary>
		private AutoHideControlUIElement uiElement = null;
		private DockableControlPane		flyoutPane = null;
		private UnpinnedTabArea			autoHideTab = null;
		/// <summary>
		/// Copied from the tab area's Dock in ShowFlyout. It picks the edge used by layout,
		/// animation, DisplayRectangle and IsVertical.
		/// </summary>
		private DockStyle				dockLocation = DockStyle.None;

		// timers
		private Timer					hideTimer = null;
		/// <summary>
		/// This field is the animation timer, used for both opening and closing, despite its name.
		/// </summary>
		private Timer					showTimer = null;
		/// <summary>
		/// Written by ShowFlyout, the timer ticks, CloseFlyout, ProceedToSecondStepAnimation,
		/// OnSizeChanged and HideFlyoutNow, and read by both timer handlers.
		/// </summary>
		private AutoHideState			state = AutoHideState.Hidden;

		/// <summary>
		/// Filled on first use by the handler properties, so each += and later -= passes the same
		/// delegate instance.
		/// </summary>
		private EventHandler			tabAreaResizeHandler = null;
		private EventHandler			showTimerTickHandler = null;
		private EventHandler			hideTimerTickHandler = null;

		// save the pane we're showing the autohide contol for
		private DockableControlPane		savedAutoHidePane = null;
		/// <summary>
		/// Time at which the flyout entered StayClosing. The hide timer compares it with
		/// AutoHideDelay to decide when to close.
		/// </summary>
		private DateTime				savedMouseArriveTime = DateTime.MaxValue;
		/// <summary>
		/// The amount added to the flyout's size on each animation tick; it is negated while
		/// closing.
		/// </summary>
		private Size					lastSize = Size.Empty;
		/// <summary>
		/// Opening counts up from SHOW_FIRST_STEP, and closing counts down from SHOW_SECOND_STEP.
		/// Reaching either end ends the animation.
		/// </summary>
		private int						animationStep = 0;

		// showing animates from SHOW_FIRST_STEP up to SHOW_SECOND_STEP,
		// closing animates from SHOW_SECOND_STEP down to SHOW_FIRST_STEP
		private readonly int			SHOW_FIRST_STEP = 1;
		/// <summary>
		/// With steps 1 to 10, opening takes nine ticks: ticks that bring the step to 2 through 9
		/// move the bounds, and the tick that reaches 10 snaps to the full size.
		/// </summary>
		private int						SHOW_SECOND_STEP = 10;

		/// <summary>
		/// Full target size of the flyout, including the splitter bar strip added in ShowFlyout. It
		/// is applied in ProceedToSecondStepAnimation and updated by OnSizeChanged.
		/// </summary>
		private Size					flyoutSize = Size.Empty;

		// whether the flyout pane is treated as active
		//
		private bool					isControlActive = true; 

		/// <summary>
		/// The form's active control recorded when the flyout opened or began closing. While
		/// isControlActive is false, a change from this control re-enables the focus check.
		/// </summary>
		private Control					lastActiveControl = null;

		// set when the hide timer starts so that the first tick skips the active control check
		private bool					mouseBeingCaptured = false;

		#endregion // Member Variables

		#region Constructor
		/// <summary>
		/// Initializes an instance of an AutoHideControl object.
		/// </summary>
		public AutoHideControl() 
		{
			// set the style to non selectable
			//
			this.SetStyle(ControlStyles.Selectable, false);
		}
		#endregion Constructor

		#region Overrides

		#region ControlUIElement

		/// <summary>
		/// Returns the main control element that will get displayed.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			// Returns null until the owner is an UltraDockManager. After that the same element is
			// always returned.
			get
			{
				// only allow UIElement creation if our ownerControl is a valid DockManager
				//
				if (this.uiElement == null && this.Owner is UltraDockManager )
					this.uiElement = new AutoHideControlUIElement(this, this.Owner as UltraDockManager);

				return this.uiElement;
			}
		}
		#endregion ControlUIElement

		#region Dispose

		/// <summary>
		/// Releases the resources used by the AutoHideControl.
		/// </summary>
		/// <param name="disposing">Indicates whether being called from the Dispose method (true) or a finalizer (false).</param>
		protected override void Dispose(bool disposing)
		{
			// Stopping both timers first keeps their Tick handlers from running against a disposed
			// control.
			this.StopHideTimer();
			this.StopAnimationTimer();

			base.Dispose(disposing);
		}
		#endregion Dispose

		#region Event Handler Properties

		/// <summary>
		/// These three properties create their delegate once and then return the cached instance.
		/// </summary>
		private EventHandler TabAreaResizeHandler
		{
			get
			{
				if ( this.tabAreaResizeHandler == null )
					this.tabAreaResizeHandler = new EventHandler( this.OnTabAreaResizeOrLocationChange );

				return this.tabAreaResizeHandler;
			}
		}

		private EventHandler HideTimerTickHandler
		{
			get
			{
				if ( this.hideTimerTickHandler == null )
					this.hideTimerTickHandler = new EventHandler( this.OnHideTimerTick );

				return this.hideTimerTickHandler;
			}
		}

		private EventHandler AnimationTimerTickHandler
		{
			get
			{
				if ( this.showTimerTickHandler == null )
					this.showTimerTickHandler = new EventHandler( this.OnAnimationTimerTick );

				return this.showTimerTickHandler;
			}
		}

		#endregion // Event Handler Properties

		#region TabAreaResizeHandler

		private void OnTabAreaResizeOrLocationChange(object sender, EventArgs e)
		{
			this.LayoutAutoHideBounds( );
		}


		/// <summary>
		/// Keeps the flyout's current thickness and stretches it along the whole inner tab area,
		/// pinned to the docked edge. For example, with Right and inner bounds (0,0,800,600) and a
		/// width of 200, Bounds becomes (600,0,200,600). Any style other than Top, Bottom or Right
		/// is laid out as Left.
		/// </summary>
		internal void LayoutAutoHideBounds( )
		{
			Rectangle innerBounds = this.Manager.InnerUnpinnedTabAreaBounds;

			switch ( this.DockLocation )
			{
				case DockStyle.Top:
					this.Bounds = new Rectangle(innerBounds.X, innerBounds.Y, innerBounds.Width, this.Size.Height);
					break;
				case DockStyle.Bottom:
					this.Bounds = new Rectangle(innerBounds.X, innerBounds.Bottom - this.Size.Height, innerBounds.Width, this.Size.Height);
					break;
				case DockStyle.Right:
					this.Bounds = new Rectangle(innerBounds.Right - this.Size.Width, innerBounds.Y, this.Size.Width, innerBounds.Height);
					break;
				case DockStyle.Left:
				default:
					this.Bounds = new Rectangle(innerBounds.X, innerBounds.Y, this.Size.Width, innerBounds.Height );
					break;
			}
		}
		#endregion TabAreaResizeHandler

		#region HideTimerTickHandler

		/// <summary>
		/// Runs every AutoHideDelay milliseconds while a flyout is up. It decides from mouse
		/// position and pane activation whether to keep the flyout, start or cancel closing, or
		/// close it. Focus counts only when isControlActive is true, or once the form's active
		/// control has changed since it was recorded.
		/// </summary>
		private void OnHideTimerTick(object sender, EventArgs e)
		{
			// When the flyout was opened without activation, the pane's active state is ignored
			// until the user moves focus somewhere.
			bool isActive = this.isControlActive && this.IsFlyoutPaneActive;

			// When we show the autohided window, a mouse move is sent. So ignore that event
			//
			if ( !this.mouseBeingCaptured )
			{
				// A change of the form's active control since the flyout opened turns the focus
				// check back on and takes a new snapshot of the control.
				if ( !this.isControlActive && this.lastActiveControl != this.CurrentActiveControl )
				{
					this.isControlActive = true;
					isActive = this.IsFlyoutPaneActive;
					this.lastActiveControl = this.CurrentActiveControl;
				}
			}

			// Only the first tick after StartHideTimer skips the focus-change check; later ticks
			// always run it.
			this.mouseBeingCaptured = false;

			switch (this.State)
			{
				// No flyout is shown, so this timer has nothing left to do.
				case AutoHideState.Hidden:
					// kill the control just to make sure
					//
					this.StopHideTimer();
					break;
				// While closing, renewed interest switches to Reopening. The animation timer then
				// counts up again, so the slide changes direction mid-way.
				case AutoHideState.Closing:
					if ( this.IsMouseOverTab || this.IsMouseOverControl || isActive )
						this.state = AutoHideState.Reopening;
					break;
				// Losing interest during Reopening switches back to Closing, and the animation
				// turns around again.
				case AutoHideState.Reopening:
					if ( !( this.IsMouseOverTab || this.IsMouseOverControl || isActive ) )
						this.state = AutoHideState.Closing;
					break;
				// While the mouse is over the flyout or its tab, or the pane is active, the flyout
				// stays Shown. Otherwise the countdown starts from now.
				case AutoHideState.Shown:
					if ( isActive || this.IsMouseOverTab || this.IsMouseOverControl)
					{
						this.state = AutoHideState.Shown;
					}
					else
					{
						this.savedMouseArriveTime = DateTime.Now;
						this.state = AutoHideState.StayClosing;

						// When focus is not being counted, the current active control is recorded
						// so a later change of it can be detected in StayClosing.
						if ( this.isControlActive == false )					
							this.lastActiveControl = this.CurrentActiveControl;
					}
					break;
				// Waiting state. Any renewed interest, a running pane drag or mouse capture on
				// this control returns to Shown; otherwise the flyout closes once AutoHideDelay
				// has passed since savedMouseArriveTime.
				case AutoHideState.StayClosing:

					if ( !this.isControlActive && this.lastActiveControl != this.CurrentActiveControl )
					{
						this.isControlActive = true;
						isActive = this.IsFlyoutPaneActive;
					}

					if (this.IsMouseOverTab ||
						this.IsMouseOverControl || 
						isActive)
					{
						this.state = AutoHideState.Shown;
					}
					else if ( this.Manager.DragManager.IsDragging || this.Capture )
					{
						this.state = AutoHideState.Shown;
					}
					else
					{
						// The timer interval equals the delay, so closing usually happens on the
						// tick after StayClosing began. If the timer fires early, it happens one
						// tick later.
						TimeSpan ts = DateTime.Now.Subtract(this.savedMouseArriveTime);

						// close the flyout once the delay has passed
						if (ts.TotalMilliseconds >= this.Manager.AutoHideDelay)							
							this.CloseFlyout(this.Manager.AnimationEnabled);
					}
					break;
				// No decisions are taken while the opening slide runs.
				case AutoHideState.Showing:
					break;
			}
		}
		#endregion HideTimerTickHandler

		#region AnimationTimerTickHandler

		/// <summary>
		/// Advances one animation step. Showing and Reopening grow by lastSize, and Closing shrinks
		/// by it. Any other state stops the timer. Nothing moves while a pane drag is under way.
		/// </summary>
		private void OnAnimationTimerTick(object sender, EventArgs e)
		{			
			if ( this.Manager.DragManager.IsDragging )
				return;

			// Size is a struct, so negating deltaSize below does not change lastSize.
			Size deltaSize = this.lastSize;
            int increment = 1;

			switch (this.State)
			{
				case AutoHideState.Closing:
					deltaSize.Width = deltaSize.Width * -1;
					deltaSize.Height = deltaSize.Height * -1;
                    increment = -1;
					break;
				case AutoHideState.Showing:
				case AutoHideState.Reopening:
					break;
				default:
					this.StopAnimationTimer();
					return;
			}			
            
            // For Right and Bottom, the origin moves by the same amount the size changes, so the
            // flyout stays fixed to the far edge while it grows or shrinks.
            Rectangle bounds = this.Bounds;

            switch (this.DockLocation)
			{
				case DockStyle.Left:
                    bounds.Width += deltaSize.Width;
					break;
				case DockStyle.Right:   
                    bounds.Width += deltaSize.Width;
                    bounds.X -= deltaSize.Width;
					break;
				case DockStyle.Top:					
                    bounds.Height += deltaSize.Height;
					break;
				case DockStyle.Bottom:
                    bounds.Height += deltaSize.Height;
                    bounds.Y -= deltaSize.Height;
					break;
			}

            // Step trace while closing: from 10 the step goes to 9 through 2, each tick moving the
            // bounds, and the tick that reaches 1 hides the flyout at once.
            animationStep += increment;			
            
			// This test comes first, so a closing flyout is hidden before any step-10 check.
			if ( this.animationStep <= this.SHOW_FIRST_STEP )
			{				
				// the closing animation is over
				this.HideFlyoutNow();
				return;
			}
			
			// is the showing animation over?
			if (this.animationStep >= this.SHOW_SECOND_STEP)
			{
				// Opening is done: the full size and Shown state are applied, and the animation
				// timer is no longer needed.
				this.ProceedToSecondStepAnimation();

				// stop the animation timer
				this.StopAnimationTimer();
			}
			else
			{				
				// bring the window to front
				this.BringToFront();
				// Each mid-animation tick keeps the flyout on top and visible before the new
				// bounds are applied.
				this.Visible = true;

				// set the bounds to the last calculated 
				this.Bounds = bounds;
			}
		}
		#endregion AnimationTimerTickHandler

		#region void StartHideTimer()
		/// <summary>
		/// Does nothing while a hide timer exists, so repeated ShowFlyout calls keep a single
		/// timer. The interval equals AutoHideDelay.
		/// </summary>
		private void StartHideTimer()
		{
			// make sure timer is initialized
			if (this.hideTimer != null)
				return;			

			// Marks the first tick so it skips the focus-change check (see OnHideTimerTick).
			this.mouseBeingCaptured = true;

			// initialize a new timer
			this.hideTimer = Infragistics.Win.Utilities.CreateTimer();
			this.hideTimer.Interval = this.Manager.AutoHideDelay;
			this.hideTimer.Tick += this.HideTimerTickHandler;
			this.hideTimer.Start();			
		}
		#endregion void StartHideTimer()

		#region void StopHideTimer()
		/// <summary>
		/// Stops, unhooks and disposes the timer, then nulls it so StartHideTimer can create a
		/// fresh one later.
		/// </summary>
		private void StopHideTimer()
		{
			// stop the timer
			if (this.hideTimer == null)
				return;

			this.hideTimer.Stop();
			this.hideTimer.Tick -= this.HideTimerTickHandler;
			this.hideTimer.Dispose();
			this.hideTimer = null;
		}
		#endregion void StopHideTimer()

		#region IsShowingPane

		/// <summary>
		/// Reference comparison; with no flyout shown, only a null pane matches.
		/// </summary>
		internal bool IsShowingPane(DockableControlPane pane)
        {			
            return pane == this.flyoutPane;
        }

		/// <summary>
		/// IsMouseOverTab uses the stored pane only when there is no dock manager. ClearLastPane
		/// clears it whatever pane is passed.
		/// </summary>
		internal void SetLastPane( DockableControlPane pane )
        {			
			this.savedAutoHidePane = pane;			
		}

		internal void ClearLastPane( DockableControlPane pane )
		{
			this.savedAutoHidePane = null;
		}

		#endregion // IsShowingPane

		#region OnSubObjectPropChanged

		/// <summary>
		/// Gets notified whenever properties or items (for collections) of this object change.
		/// </summary>
		/// <param name="propChange">Object that contains information about the property change.</param>
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			// Closes without animation as soon as the shown pane reports it is closed.
			if ( this.flyoutPane.Closed )
				this.CloseFlyout( false );
		}
		#endregion // OnSubObjectPropChanged

		/// <summary>
		/// Closes any current flyout and lets BeforeShowFlyout cancel. It then records the pane,
		/// tab area and edge, and works out the target size from the pane's FlyoutSize and the
		/// inner tab area. The flyout starts at zero thickness and either slides open or jumps to
		/// full size. The hide timer starts in both cases.
		/// </summary>
		internal void ShowFlyout( DockableControlPane pane, UnpinnedTabArea container, bool animate, DefaultableBoolean setActive )
		{
			// Showing the pane that is already shown changes nothing, including its timers.
			if ( this.IsShowingPane( pane ) )
				return;

			// Only one flyout exists at a time, so the previous one is removed at once, without
			// animation.
			this.CloseFlyout( false );

			if ( null != pane )
			{
				CancelableControlPaneEventArgs e = new CancelableControlPaneEventArgs( pane );
				// The event arguments are read after the call; Cancel set there stops the flyout
				// before any state changes.
				this.Manager.axm(DockManagerEventIds.BeforeShowFlyout, e );

				// we want to cancel out of showing the container so get out
				//
				if ( e.Cancel )
					return;
			}

			// do not activate if showing the container from clicking its tab.									
			this.isControlActive = pane.IsUnpinned && !pane.IsActive;

			// An explicit True or False overrides the value derived from the pane; Default keeps
			// it.
			switch ( setActive )
			{
				case DefaultableBoolean.False :
					this.isControlActive = false;
					break;
				case DefaultableBoolean.True :
					this.isControlActive = true;
					break;
				case DefaultableBoolean.Default :
					break;
			}

			// Snapshot taken for the hide timer's focus-change test.
			this.lastActiveControl = this.CurrentActiveControl;

			this.state = AutoHideState.Showing;

			this.autoHideTab = container;
			this.flyoutPane = pane;
			// The tab area's Dock decides which edge the flyout slides from.
			this.dockLocation = container.Dock;
            
            pane.Tab.TabInfo.SelectedTab = pane.Tab;

			// keep the flyout positioned when the tab area is resized or moved
			//
			container.Resize += this.TabAreaResizeHandler;
			container.LocationChanged += this.TabAreaResizeHandler;

			// Subscribes OnSubObjectPropChanged for this pane; HideFlyoutNow removes the
			// subscription.
			pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			Size	size = pane.FlyoutSize;
			bool	isVertical = this.IsVertical;
			int splitterBarWidth = this.Manager.SplitterBarWidth;

			// A FlyoutSize component of zero or less means no size has been stored, so the pane's
			// DisplaySize is used for the thickness.
			if (isVertical && size.Width <= 0)
				size.Width = pane.DisplaySize.Width;
			else if (!isVertical && size.Height <= 0)
				size.Height = pane.DisplaySize.Height;
			
			// The length across the tab area always comes from the inner bounds, and the thickness
			// is limited to leave room for the splitter.
			Rectangle innerBounds = this.Manager.InnerUnpinnedTabAreaBounds;

			// set the appropriate height
			//
			if (isVertical)
				size.Height = innerBounds.Height;
			else
				size.Width = innerBounds.Width;
			
			// Ensure the user isn't sizing the control larger than the container
			// since that will make no sense.
			//
			if (isVertical && size.Width > innerBounds.Width - splitterBarWidth)
				size.Width = innerBounds.Width - splitterBarWidth;
			else if (!isVertical && size.Height > innerBounds.Height - splitterBarWidth)
				size.Height = innerBounds.Height - splitterBarWidth;

			// Example for Left with inner bounds 500×400 and a splitter of 4: a stored width of
			// 600 is cut to 496, the height becomes 400, and adding the splitter gives flyoutSize
			// 500×400.
			this.flyoutSize = size;
            // A zero size makes LayoutAutoHideBounds place a zero-thick strip on the docked edge,
            // which is where the slide starts.
            this.Size = Size.Empty;
			
			this.LayoutAutoHideBounds( );
            
            // The splitter strip is added after layout, so the stored FlyoutSize covers only the
            // pane's area; OnSizeChanged removes the strip again through DisplayRectangle.
            if ( isVertical )
				this.flyoutSize.Width += splitterBarWidth;
			else 
				this.flyoutSize.Height += splitterBarWidth;

            this.LockControlPaneDockLocation();
			
            // Opening counts up from here. The pane's container is made visible before the flyout
            // appears.
            this.animationStep = SHOW_FIRST_STEP;
			((Control)pane.Container).Visible = true;

            // showing the control by animation
            if (animate)
            {
                // Animated: the flyout is shown at once and the timer makes it grow.
                this.Visible = true;
                this.StartAnimationTimer();
            }
            else
            {
                // Not animated: the full size and Shown state are applied straight away.
                this.ProceedToSecondStepAnimation();
            }

			// The hide timer runs in both cases; it does nothing while the state is Showing.
			this.StartHideTimer();
		}
        
        #region ProceedToSecondStepAnimation()

        // called when animation is over
        private void ProceedToSecondStepAnimation()
        {
            // The state is set to Shown before the size changes, so OnSizeChanged stores the final
            // size back into the pane's FlyoutSize.
            this.state = AutoHideState.Shown;

			if ( this.flyoutPane != null )
                ((Control)this.flyoutPane.Container).Dock = DockStyle.Fill;

			this.Size = this.flyoutSize;
			this.LayoutAutoHideBounds( );

			// show the control
			this.Visible = true;

			// but make sure it is on front
			this.BringToFront();            
        }
        #endregion //ProceedToSecondStepAnimation

        /// <summary>
        /// Without animation, or with no pane, the flyout is hidden now. Otherwise the state
        /// becomes Closing and the animation counts down from the top step until HideFlyoutNow
        /// runs.
        /// </summary>
        internal void CloseFlyout( bool animate )
		{
			// Close right away if animation is not avilable or
			// if the pane is null
			//
			if (!animate || this.flyoutPane == null)
			{
				this.HideFlyoutNow();
				return;
			}            
            
            this.LockControlPaneDockLocation();

			this.state = AutoHideState.Closing;
			// Starting at the top step gives the full count of closing ticks. StartAnimationTimer
			// does nothing if the opening slide is still running.
			this.animationStep = SHOW_SECOND_STEP;
			this.StartAnimationTimer();
		}
		
		#region HideFlyoutNow

		/// <summary>
		/// Ends every flyout activity. It stops both timers, hides the control, detaches the pane
		/// and tab area handlers, hides the pane's container if this control holds it, and then
		/// hands AfterHideFlyout to the manager's axm. It is safe to call when nothing is shown.
		/// </summary>
		internal void HideFlyoutNow()
        {            
			// The pane and tab area are saved first because the fields are cleared before they are
			// unhooked.
			DockableControlPane saveFlyoutPane = this.flyoutPane;
			UnpinnedTabArea saveTabArea = this.TabArea;

			this.state = AutoHideState.Hidden;

			// Stopping the timers first keeps a pending tick from acting on a half-cleared flyout.
			this.StopAnimationTimer();
            this.StopHideTimer();
			this.Visible = false;			
			this.flyoutPane = null;

			if ( null != saveFlyoutPane )
			{
				saveFlyoutPane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

				// The container is reset only while it is still a child of this control; a
				// container already moved elsewhere is left alone.
				if ( this.Contains( (Control)saveFlyoutPane.Container ) )
				{
					((Control)saveFlyoutPane.Container).Dock = DockStyle.None;
					((Control)saveFlyoutPane.Container).Visible = false;
					saveFlyoutPane.HideControls();
				}
			}
			this.autoHideTab = null;

			if ( null != saveTabArea )
			{
				saveTabArea.Resize -= this.TabAreaResizeHandler;
				saveTabArea.LocationChanged -= this.TabAreaResizeHandler;
			}

			// AfterHideFlyout is passed on only when a pane was actually shown.
			if ( null != saveFlyoutPane )
			{
				ControlPaneEventArgs e = new ControlPaneEventArgs( saveFlyoutPane );
				this.Manager.axm(DockManagerEventIds.AfterHideFlyout, e );
			}
        }
		#endregion // HideFlyoutNow

		#region AnimationTimer

		/// <summary>
		/// Does nothing while an animation timer exists, so a reversal between Closing and
		/// Reopening keeps the same timer and its current step.
		/// </summary>
		private void StartAnimationTimer()
		{
			if (this.showTimer != null)
				return;			

			// initialize a new timer
			this.showTimer = Infragistics.Win.Utilities.CreateTimer();
			this.showTimer.Interval = this.animationTicks;
			this.showTimer.Tick += this.AnimationTimerTickHandler;
			this.showTimer.Start();			
		}


		private void StopAnimationTimer()
		{
			if (this.showTimer == null)
				return;

			this.showTimer.Stop();
			this.showTimer.Tick -= this.AnimationTimerTickHandler;
			this.showTimer.Dispose();
			this.showTimer = null;
		}
		#endregion // AnimationTimer

		#region IsMouseOverTab

		/// <summary>
		/// With a dock manager, true only when the element under the cursor lies inside a tab item
		/// whose pane context is the shown flyout pane. With no manager, it compares the shown pane
		/// with the pane stored by SetLastPane.
		/// </summary>
		private bool IsMouseOverTab
		{
			get
			{
				if (this.Manager != null)
				{
					UIElement e = this.Manager.ElementFromPoint(Control.MousePosition);

					if (e != null && e.GetAncestor(typeof(TabItemUIElement)) != null)
					{
						object context = e.GetContext(typeof(DockablePaneBase));

						// The hover must be on this pane's own tab; hovering another tab in the
						// same area gives false.
						return context == (object)this.flyoutPane;
					}

					return false;
				}
				else
				{
					// since even if the control is not on a form this property
					// will return whether the pane is the savedAutoHidePane or not
					//
					return this.flyoutPane == this.savedAutoHidePane;
				}
			}
		}
		#endregion IsMouseOverTab

		#region IsFlyoutPaneActive
		/// <summary>
		/// False when no pane is shown.
		/// </summary>
		private bool IsFlyoutPaneActive
		{
			get
			{
				return null != this.flyoutPane && this.flyoutPane.IsActive;
			}
        }
		#endregion // IsFlyoutPaneActive

		#region CurrentActiveControl

		/// <summary>
		/// Null when the application has no active form, which never equals a recorded non-null
		/// control.
		/// </summary>
		private Control CurrentActiveControl
		{
			get
			{
				Form form = Form.ActiveForm;

				return null != form ? form.ActiveControl : null;
			}
		}
		#endregion // CurrentActiveControl

		#region IsMouseOverControl

		/// <summary>
		/// The hit test uses the base DisplayRectangle in client coordinates, and is false whenever
		/// the flyout is hidden.
		/// </summary>
		private bool IsMouseOverControl
		{
			get
			{
                // If the auto-hide control is not visible then do not check any further.
                // 
                if ( ! this.Visible )
                    return false;

                Point mouse = Control.MousePosition;
				// Control.MousePosition is in screen coordinates, so it is converted before the
				// client-area test.
				mouse = this.PointToClient(mouse);
				return base.DisplayRectangle.Contains(mouse);						
			}
		}
		#endregion // IsMouseOverControl

		#region DisplayRectangle

		/// <summary>
		/// Gets the <see cref="Rectangle"/> representing the display area of the control.
		/// </summary>
		public override Rectangle DisplayRectangle
		{
			get
			{
				// Cuts the splitter strip off the edge facing away from the tab area. For example,
				// Right with a splitter of 4 turns (0,0,200,300) into (4,0,196,300). Without a tab
				// area or manager, the base rectangle is returned.
				Rectangle rect = base.DisplayRectangle;
				UnpinnedTabArea tabArea = this.TabArea;

				if (tabArea == null || this.Manager == null)
					return rect;

				int width = this.Manager.SplitterBarWidth;

				switch (this.DockLocation)
				{
					case DockStyle.Left:
						rect.Width -= width;
						break;
					case DockStyle.Right:
						rect.X += width;
						rect.Width -= width;
						break;
					case DockStyle.Top:
						rect.Height -= width;
						break;
					case DockStyle.Bottom:
						rect.Height -= width;
						rect.Y += width;
						break;
				}

				return rect;
			}
		}
		#endregion // DisplayRectangle

		#region OnSizeChanged

		/// <summary>
		/// Overridden. Stores the new size of a shown flyout as the flyout size of its pane.
		/// </summary>
		protected override void OnSizeChanged(EventArgs e)
		{
			// User resizing of a shown flyout is remembered. A resize during StayClosing also
			// returns the flyout to Shown, which restarts the close countdown. Resizes during the
			// slides are not stored.
			if ( this.State == AutoHideState.Shown || this.State == AutoHideState.StayClosing )
			{
				this.state = AutoHideState.Shown;

				if ( this.flyoutPane != null )
				{
					// Only the thickness is stored, without the splitter, so ShowFlyout rebuilds
					// the same size next time.
					Size size = this.flyoutPane.FlyoutSize;

					if ( this.IsVertical )
						size.Width = this.DisplayRectangle.Width;
					else
						size.Height = this.DisplayRectangle.Height;

					this.flyoutPane.FlyoutSize = size;
					// The full size, splitter included, is kept for the next
					// ProceedToSecondStepAnimation.
					this.flyoutSize = this.Size;
				}
			}

			base.OnSizeChanged(e);
		}
		#endregion // OnSizeChanged

		#endregion // Overrides

        #region IDockingArea Interface

		/// <summary>
		/// Always 0 for this docking area.
		/// </summary>
		int IDockingArea.PriorityLevel
		{
			get
            { 
                return 0; 
            }
		}
		#endregion IDockingArea Interface

        #region Flyout related

		/// <summary>
		/// The location of the unpinned tab area. Is left, right, top or bottom.
		/// </summary>
		internal DockStyle DockLocation
		{
			get
			{
				return this.dockLocation;
			}
		}

		#endregion // Flyout related

        #region Drag UI

        private UltraDockManager Manager
        {
            get
            {
                return this.Owner as UltraDockManager;
            }
        }
        #endregion // Drag UI
		
		#region Internal Properties

		/// <summary>
		/// True for Left and Right, where thickness is width. Top, Bottom and None count as
		/// horizontal.
		/// </summary>
		internal bool IsVertical
		{
			get
			{
				switch (this.DockLocation)
				{
					case DockStyle.Left:
					case DockStyle.Right:
						return true;
					default:
						return false;
				}			
			}
		}

		#region FlyoutPane

		internal DockableControlPane FlyoutPane
		{
			get
			{
				return this.flyoutPane;
			}
		}
		#endregion // FlyoutPane

		#region TabArea

		internal UnpinnedTabArea TabArea
		{
			get
			{
				return this.autoHideTab;
            }
		}
		#endregion // TabArea

		#region State

		internal AutoHideState State
		{
			get
			{
				return this.state;
			}
		}
		#endregion // State
       
		#endregion // Internal Properties
	}
	#endregion // AutoHideControl Class

	namespace Design
	{
	#region DockableControlDesignerBase
	/// <summary>
	/// A base class for those dockable controls that implement different interactions with
	/// the designer.
	/// </summary>
	public abstract class DockableControlDesignerBase : System.Windows.Forms.Design.ParentControlDesigner
	{
		#region Member Variables

		/// <summary>
		/// Set by GetHitTest when the control takes the mouse. It gates the forwarding in
		/// OnMouseDragMove and is cleared when a designer drag begins or ends.
		/// </summary>
		private bool isInDrag = false;
		/// <summary>
		/// Keeps StartIntercountingKeyboardEvents and StopIntercountingKeyboardEvents from adding
		/// or removing the key hook twice.
		/// </summary>
		private bool intercountingKeyboardEvents = false;

		#endregion // Member Variables

		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="DockableControlDesignerBase"/> class.
		/// </summary>
		public DockableControlDesignerBase()
		{
		}

		#endregion // Constructor

		#region Abstract Methods

		/// <summary>
		/// Determines if the specified point is active in the element.
		/// </summary>
		/// <param name="element">The element.</param>
		/// <param name="pt">The point to check (in the control coodinates).</param>
		/// <returns>True if the point is active.</returns>
		protected abstract bool IsPointActive(UIElement element, Point pt);

		#endregion // Abstract Methods

		#region GetHitTest

		/// <summary>
		/// Returns whether or not the cursor should be captured.
		/// </summary>
		/// <param name="point">The point in screen coordinates.</param>
		/// <returns>True if the control handles the mouse at the point.</returns>
		protected override bool GetHitTest(Point point)
		{
			// Returning true makes the designer pass the mouse to the control rather than select
			// or move it. That happens only over an element that IsPointActive accepts, and only
			// when the dock manager is not inherited read-only.
			IUltraControlElement controlUI = this.Control as IUltraControlElement;
			if (controlUI != null)
			{
				Point clientPt = this.Control.PointToClient(point);
				UIElement element = controlUI.MainUIElement;

				if (element != null)
				{
					element = element.ElementFromPoint(clientPt);

					// The hit test runs on the deepest element under the point, not on the
					// control's main element.
					if (element != null && !this.IsDockManagerReadOnly && 
						this.IsPointActive(element, clientPt))
					{
                        // Set the isInDrag flag to true so OnMouseDragMove and OnMouseDragEnd
                        // know what to do.
                        this.isInDrag = true;

                        // Start intercepting the keyboard events if we are in a drag so we don't
                        // miss any.
                        // 
                        this.StartIntercountingKeyboardEvents( );

						return true;
					}
				}
			}

			// Everywhere else the designer's normal hit testing applies.
			return base.GetHitTest( point );
		}
		#endregion // GetHitTest

		#region IsInDrag

		/// <summary>
		/// Returns whether this pane is being dragged in the designer.
		/// </summary>
		protected bool IsInDrag
		{
			get
			{
				return this.isInDrag;
			}
		}

		#endregion // IsInDrag

		#region DockManager

		internal UltraDockManager DockManager
		{
			get
			{
				// Null when the designed control is not a managed container or its owner is not an
				// UltraDockManager.
				ManagedContainerControlBase cc = this.Control as ManagedContainerControlBase;

				if (cc != null)
					return cc.Owner as UltraDockManager;

				return null;
			}
		}
		#endregion // DockManager

		#region IsDraggingPane

		private bool IsDraggingPane
		{
			get
			{
				UltraDockManager dm = this.DockManager;

				// True while the manager's drag is pending or running.
				return dm != null && ( dm.DragManager.IsDragging || dm.DragManager.IsDragPending );
			}
		}
		#endregion // IsDraggingPane

		#region Overridden Methods

		#region OnMouseDragBegin
		/// <summary>
		/// Indicates that the user has clicked and is holding the mouse down over a component, the user has either moved &gt; 5 pixels or they have held the mouse down for &gt; 5 ticks.  Returns true if the item was found and dragging is allowed.  This method can be overridden to provide custom validation for the start of a drag operation.  Note that DrawDragBorder must also be overridden to provide custom feedback about whether the tool can be dropped at this location because this method is ONLY called on the component being dragged.
		/// </summary>
		/// <param name="x">The x coordinate of the mouse.</param>
		/// <param name="y">The y coordinate of the mouse.</param>
		protected override void OnMouseDragBegin(int x, int y)
		{
			// A drag the designer starts itself clears the flag, so OnMouseDragMove does not
			// forward its moves to the control.
			this.isInDrag = false;

			base.OnMouseDragBegin (x, y);
		}
		#endregion // OnMouseDragBegin

		#region OnMouseDragEnd
		/// <summary>
		/// Called when the user releases the mouse after clicking and dragging an object.
		/// </summary>
		/// <param name="cancel">True if the drag was cancelled.</param>
		protected override void OnMouseDragEnd( bool cancel )
		{
			// The flag and the key hook are always cleared first, whether the drag was cancelled
			// or completed.
			this.isInDrag = false;

            // Stop intercepting keyboard events because the we are not in drag anymore.
            // 
            this.StopIntercountingKeyboardEvents();

			// Terminate the pane drag in case we captured the mouse before.
			// 
			if ( cancel && this.IsDraggingPane )
				this.DockManager.DragManager.om( );
			else
			{
				// When the drag is not cancelled, a left-button release is built at the current
				// cursor and routed through IMouseRouter.L; on DockControlBase that reaches
				// OnMouseUp and so the drag manager.
				IMouseRouter ctl = this.Control as IMouseRouter;

				if ( null != ctl )
				{
					Point pt = this.Control.PointToClient( Control.MousePosition );
					// Control.MousePosition is in screen coordinates, so it is converted to the
					// control's client coordinates first.
					MouseEventArgs args = new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0);

					ctl.L( args );	
				}
			}

			base.OnMouseDragEnd( cancel );
		}
		#endregion // OnMouseDragEnd

		#region OnMouseDragMove
		/// <summary>
		/// Called as the mouse is being dragged.
		/// </summary>
		/// <param name="x">The x coordinate of the mouse.</param>
		/// <param name="y">The y coordinate of the mouse.</param>
		protected override void OnMouseDragMove( int x, int y )
        {
			// Only call into our methods if we are in drag. This is for the inherited scenario.
			//
			if ( this.isInDrag )
			{
				IMouseRouter ctl = this.Control as IMouseRouter;

				if ( null != ctl )
				{
					// The designer gives x and y in screen coordinates, so they are converted
					// before being routed through IMouseRouter.K.
					Point pt = this.Control.PointToClient(new Point( x, y ));
					// The currently pressed buttons are used, so the routed move shows the real
					// button state.
					MouseEventArgs args = new MouseEventArgs(Control.MouseButtons, 1, pt.X, pt.Y, 0);

					ctl.K( args );	
				}
            }

			base.OnMouseDragMove (x, y);
		}

		#endregion // OnMouseDragMove

        #region CanForwardKeyMessage

        /// <summary>
        /// Returns whether or not to forward the key message to the dock manager in the process keypressing.
        /// </summary>
        /// <param name="keyArgs">Key arguments that represents the key event.</param>
        /// <returns>Returns true if the message should be forwarded otherwise returns false.</returns>
        protected bool CanForwardKeyMessage(KeyEventArgs keyArgs)
        {
            // Every key is allowed through; the method is not virtual, so derived designers cannot
            // change this.
            return true;
        }

		#endregion // CanForwardKeyMessage

        #region OnKeyboardHappening

        private void OnKeyboardHappening(object sender, Infragistics.Win.KeyHookArgs b)
        {										
            IUltraControlElement ctl = this.Control as IUltraControlElement;

            // Hooked keys go to the control's main UIElement with this designer as the sender.
            // Nothing happens if the control has no such element.
            if (null != ctl && null != ctl.MainUIElement && this.CanForwardKeyMessage(b))
                ctl.MainUIElement.ProcessKeyDown(this, b);
        }
        #endregion // OnKeyboardHappening

        #region StartIntercountingKeyboardEvents
		
		private void StartIntercountingKeyboardEvents()
        {
            // Guards against subscribing twice when GetHitTest fires again during one drag.
            if (this.intercountingKeyboardEvents)
                return;

            this.intercountingKeyboardEvents = true;

            Infragistics.Win.KeyHookSource.KeyHook += new Infragistics.Win.KeyHookHandler( this.OnKeyboardHappening );
        }
		#endregion // StartIntercountingKeyboardEvents

		#region StopIntercountingKeyboardEvents

		private void StopIntercountingKeyboardEvents()
        {			
            // are we not intercounting
            //
            if (!this.intercountingKeyboardEvents)
                return;

            // Removing with a new delegate works because delegates with the same target and method
            // compare equal.
            this.intercountingKeyboardEvents = false;

            // no longer intercounting the key messages
            //
            Infragistics.Win.KeyHookSource.KeyHook -= new Infragistics.Win.KeyHookHandler( this.OnKeyboardHappening );
        }
		#endregion // StopIntercountingKeyboardEvents

		#region Dispose

		/// <summary>
		/// Releases the resources used by the designer.
		/// </summary>
		/// <param name="disposing">Indicates whether being called from the Dispose method (true) or a finalizer (false).</param>
		protected override void Dispose(bool disposing)
		{
            // Removes the key hook and the MouseUp handler that Initialize attached.
            this.StopIntercountingKeyboardEvents();

			if (disposing && this.Control != null)
            {
                this.Control.MouseUp -= new MouseEventHandler(this.OnMouseUpAtDesignTime);
            }

			base.Dispose(disposing);
		}
		#endregion //Dispose

		#region CanParent

		/// <summary>
		/// Returns whether control can be parented
		/// </summary>
		/// <param name="control">The control to check parent for</param>
		/// <returns>True if the control is a DockableWindow.</returns>
		public override bool CanParent(Control control)
		{
			// Only DockableWindow controls may be parented onto the surface.
			if (control is DockableWindow )
				return true;

			return false;
        }

		#endregion // CanParent

		#region EnableDragRect

		/// <summary>
		/// Determines if the drag rectangle of the control is shown by the designer. 
		/// </summary>
		protected override bool EnableDragRect
		{
			get
            {
                return false;
            }
		}

		#endregion // EnableDragRect

		#region OnMouseUpAtDesignTime

		// used to show the context menu
		private void OnMouseUpAtDesignTime(object sender, MouseEventArgs args)
		{			
			// Only a single right-button click opens the menu.
			if ( args.Button != MouseButtons.Right || args.Clicks != 1)
				return;

			UltraDockManager manager = this.DockManager;

			// No menu opens while a pane drag is pending or running, or when the control has no
			// dock manager.
			if ( manager == null || manager.DragManager.IsDragging || manager.DragManager.IsDragPending )
				return;

			if (this.Control == null)
				return;

			// get the pointer location
			Point pt = this.Control.PointToScreen(new Point(args.X, args.Y));

			// set the selection to the manager control
			ISelectionService sel = this.GetService(typeof(ISelectionService)) as ISelectionService;

			if (sel == null)
				return;

			// Selecting the dock manager makes the menu show the dock manager's commands rather
			// than this container's.
			sel.SetSelectedComponents(new object[]{ this.DockManager }, SelectionTypes.Replace);
						
			// invoke the view context menu
			IMenuCommandService mcs = this.GetService(typeof(IMenuCommandService)) as IMenuCommandService;			

			if (mcs == null)
				return;
									
			// The menu opens at the click point in screen coordinates.
			mcs.ShowContextMenu(System.Windows.Forms.Design.MenuCommands.SelectionMenu, pt.X, pt.Y);						
        }
		#endregion // OnMouseUpAtDesignTime

		#region Initialize

		/// <summary>
		/// Initializes the designer with the specified component
		/// </summary>
		/// <param name="component">The component to attach</param>
		public override void Initialize(System.ComponentModel.IComponent component)
		{
			// The MouseUp handler is attached after base initialization; Dispose removes it.
			base.Initialize( component );
			
			// attach to the mouse up event
			//
			if (this.Control != null)
				this.Control.MouseUp += new MouseEventHandler(this.OnMouseUpAtDesignTime);

			// DrawGrid's getter always returns false, so this only passes false on to the base
			// setter.
			this.DrawGrid = false;
		}

		#endregion // Initialize

		#region OnDragOver

		/// <summary>
		/// Overridden. Prevents the forms designer from participating in the drag.
		/// </summary>
		protected override void OnDragOver( DragEventArgs de )
		{
			// We don't want to allow the windows form designer to participate during
			// the drag. Set the DragEffect to none here.
			//
			de.Effect = DragDropEffects.None;
		}

		#endregion // OnDragOver

		#region OnMouseHover

        /// <summary>
        /// Overridden. Ignores the mouse hover.
        /// </summary>
		protected override void OnMouseHover()
		{
		}
		
		#endregion // OnMouseHover

		#region DrawGrid

		/// <summary>
		/// Indicates whether or not to show the gridlines on the container.  This cannot be true or you might run the risk of an infinite recursson.
		/// </summary>
		protected override bool DrawGrid
		{
			get
			{
				// Always false, whatever was set.
				return false;
			}
			set
			{
				base.DrawGrid = value;
			}
		}

		#endregion // DrawGrid

		#region AllowCreateTool

		/// <summary>
		/// Indicates if the design allows creating items on the curent control surface.
		/// </summary>
		protected virtual bool AllowCreateTool
		{
			get
			{
				return false; 
			}
		}

		#endregion // AllowCreateTool

		#region CreateToolCore

		/// <summary>
		/// Overridden. Disables all controls from being dropped onturning them into a child control.
		/// </summary>
		protected override IComponent[] CreateToolCore( ToolboxItem tool, int x, int y, int width, int height, bool hasLocation, bool hasSize)
		{
			// AllowCreateTool is false here, so dropping a toolbox item on the container always
			// throws.
			if (!this.AllowCreateTool)
				throw new NotSupportedException("UltraDockManager container controls do not support creating toolbox controls.");
			
			return base.CreateToolCore(tool, x, y, width, height, hasLocation, hasSize);
		}

				#endregion // CreateToolCore

		#endregion // Overridden Methods

		#region Other

		internal bool IsInheritedControl
		{
			get
			{
				return this.Inherited;
			}
		}
		internal bool IsDockManagerReadOnly
		{
			get
			{
				// With no inheritance service the manager is treated as editable; with no dock
				// manager it is treated as read-only.
				IInheritanceService iserv = this.GetService(typeof(IInheritanceService)) as IInheritanceService;

				if (iserv == null)
					return false;

				UltraDockManager manager = this.DockManager;

				if ( null == manager )
					return true;

				InheritanceAttribute attr = iserv.GetInheritanceAttribute(manager);

				// Only InheritedReadOnly counts; other inheritance levels stay editable.
				return attr == InheritanceAttribute.InheritedReadOnly;
			}
		}

		#endregion // Other
    }
	#endregion // DockableControlDesignerBase

	#region AutoHideContainerDesigner
	/// <summary>
	/// A designer for the AutoHideControl.
	/// </summary>
	public class AutoHideContainerDesigner : DockableControlDesignerBase
	{
		#region Overridden Methods

		#region Constructor

		/// <summary>
		/// Initializes an instance of the AutoHideContainerDesigner class.
		/// </summary>
		public AutoHideContainerDesigner(){}
		#endregion // Constructor

		#region IsPointActive
       
		/// <summary>
		/// Determines if the UIElement clicked, is one that allows drag
		/// </summary>
		/// <param name="element">The element being checked</param>
		/// <param name="pt">The point to check (in the control coodinates).</param>
		/// <returns>True if the element is the auto-hide splitter.</returns>
		protected override bool IsPointActive(UIElement element, Point pt)
		{
			// Only the splitter strip starts a drag at design time; the pane area is left to the
			// designer.
			return element is AutoHideSplitterUIElement;
		}
		#endregion // IsPointActive

        #region CanParent

        /// <summary>
		/// Returns whether control can be parented
		/// </summary>
		/// <param name="control">The control to check parent for</param>
		/// <returns>True if the control is a DockableWindow.</returns>
		public override bool CanParent(Control control)
		{
			return control is DockableWindow;
		}
		#endregion // CanParent

		#endregion // Overridden Methods
	}
	#endregion // AutoHideContainerDesigner
	}
}
