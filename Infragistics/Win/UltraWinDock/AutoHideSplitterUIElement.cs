/*
 * Defines splitter bars that let the user drag to resize docked panes, plus an auto-hide variant
 * that resizes a flyout pane's control. The base class links each drag to the dock manager. A
 * left-button press raises a cancellable BeforeSplitterDrag that carries the panes from Panes. A
 * finished or an aborted adjustment raises AfterSplitterDrag with those same panes. Border style
 * and appearance come from the manager when the control element's owner is one. The auto-hide
 * element limits the drag to the manager's inner unpinned tab area and resizes the control from
 * the side opposite its dock edge. It then stores the new size, minus the bar's own thickness, in
 * the pane's FlyoutSize.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Base class for auto-hide splitters.
	/// </summary>
	public abstract class PaneSplitterUIElementBase : SplitterUIElement
	{
		#region Protected Proprties

		/// <summary>
		/// Return the list of panes that are interested in our adjustment notifications.
		/// </summary>
		protected abstract DockablePaneBase[] Panes {
			// Read afresh on each use; Adjustable requires every entry to be a live pane whose
			// resolved settings allow resizing, and the same array goes into the Before and After
			// splitter drag event args.
			get;
		}

		#endregion

		#region Constructor

		/// <summary>
		/// Initializes a new <see cref="PaneSplitterUIElementBase"/>
		/// </summary>
		/// <param name="parent">Parent element</param>
		/// <param name="verticalSplit">True for vertical splitters</param>
		protected PaneSplitterUIElementBase(Infragistics.Win.UIElement parent, bool verticalSplit )
			: base(parent, verticalSplit)
		{
		}

		#endregion

		#region Public properties

		/// <summary>
		/// Returns true if this instance represents a vertical splitter.
		/// </summary>
		public bool IsVerticalSplitterBar
		{
			get
			{
				// A vertical bar is one that moves left and right, so the answer comes from the
				// base class's left-right adjustment support rather than from a separate flag.
				return this.SupportsLeftRightAdjustments;
			}
		} //end IsVerticalSplitterBar

		#endregion //Public properties

		#region Base Class Overrides

		#region BorderSides

		/// <summary>
		/// Specifies if and where the border of the element should be drawn. Read-only.
		/// </summary>
		/// <remarks>
		/// <para>Note that the enum is marked with the Flags attribute that allows you to combine values to specify 
		/// more than one side of the element on which the border is to be drawn. For example, to draw a border
		/// on the left and bottom you can specify <b>BorderSides.Left | BorderSides.Bottom</b>.</para>
		/// </remarks>
		public override Border3DSide BorderSides 
		{
			get 
			{ 
				// A vertical bar draws borders on its left and right edges only, the two long
				// sides of the bar.
				if (this.IsVerticalSplitterBar)
					return (Border3DSide.Left | Border3DSide.Right); 

				// In case of horizontal splitter bars render as though
				// the element has a border on the top and bottom. This
				// means just the margins at the top and bottom of the bar
				return (Border3DSide.Bottom | Border3DSide.Top); 
			}
		}
		#endregion BorderSides

		#region BorderStyle

		/// <summary>
		/// Returns or sets the border style for the element. Returns <b>UIElementBorderStyle.Default</b>
		/// if the BorderStyleResolved is not overriden.
		/// </summary>
		/// <remarks>
		/// <p>Setting this property to UIElementBorderStyle.Default will revert the value to be the same as that inherited from the parent UIElement.</p>
		/// </remarks>
		public override UIElementBorderStyle BorderStyle 
		{
			get 
			{
				UltraDockManager mgr = this.UltraDockManager;
				// Without a hosting dock manager the inherited style is used; otherwise the
				// manager's resolved splitter-bar style wins.
				if (mgr != null)
					return mgr.BorderStyleSplitterBarsResolved;

				return base.BorderStyle;
			}
		}

		#endregion

		#region UltraDockManager
		/// <summary>
		/// Returns the associated <see cref="UltraDockManager"/> for which this instance is being used.
		/// </summary>
		public UltraDockManager UltraDockManager
		{
			get
			{
				// Yields null when the owning control is not an UltraDockManager; the members that
				// raise events or resolve styles check for that.
				return this.ControlElement.UltraControl as UltraDockManager;
			}
		}
		#endregion // UltraDockManager
		
		#region Adjustable

		/// <summary>
		/// Indicates if this UIElement can be adjusted by mouse drag operations.
		/// </summary>
		/// <remarks>
		/// <P>The Adjustable property indicates if it is currently possible for the end user
		/// to drag this UIElement to adjust it. For example, this property may return True for
		/// a resizable dialog but might return False if the dialog cannot currently be resized
		/// because it has been maximized.</P>
		/// </remarks>
		public override bool Adjustable
		{
			get
			{
				DockablePaneBase[] panes = this.Panes;
				// With no panes there is nothing to resize, so the bar cannot be dragged.
				if (panes == null || panes.Length == 0)
					return false;

				foreach (DockablePaneBase pane in panes)
				{
					// A missing or disposed pane, or one without resolved settings, blocks the
					// whole drag; for the auto-hide bar this includes the null entry produced when
					// there is no flyout pane.
					if (pane == null || pane.Disposed || pane.SettingsResolved == null)
						return false;

                    // Only an explicit False blocks resizing, so Default and True both allow it;
                    // one locked pane locks the bar for all of them.
                    if (pane.SettingsResolved.AllowResize == DefaultableBoolean.False)				
						return false;
				}

				return panes.Length > 0;
			}
		}
		#endregion // Adjustable		
  
		#region InitAppearance

		/// <summary>
		/// Called when the base element appearance is to be resolved. This
		/// method gives derived elements a chance to set specific property
		/// values on an appearance object or indicate what properties the
		/// derived element wants initialized.
		/// </summary>
		/// <param name="appearance">AppearanceData containing a pointer to the appearance object containing the accumulated data</param>
		/// <param name="requestedProps">Flags indicating which properties the resolve is looking for</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Container appearance from the manager is applied before the base resolution runs;
			// without a manager only the base values apply.
			UltraDockManager mgr = this.UltraDockManager;
			
			// allow the ultracontrol to set attributes on this appearance
			if (mgr != null)
				mgr.ApplyContainerAppearance(ref appearance, ref requestedProps);  

			base.InitAppearance(ref appearance, ref requestedProps);
		}
		#endregion InitAppearance

		#region InvertLine

		/// <summary>
		/// Calls InvertRect on the rect passed in
		/// </summary>
		/// <param name="rect">The rectangle to pass to InvertRect</param>
		protected override void InvertLine(System.Drawing.Rectangle rect)
		{
			((AdjustableUIElement)this).InvertRect(rect);
		} //end InvertLine

		#endregion //InvertLine

		#region InvertRect

		/// <summary>
		/// Inverts the given rectangle in the coordinate space of the parent.
		/// Call only when adjusting because the area needs to be inverted
		/// back whne the adjustment is over.
		/// </summary>
		/// <param name="rect">element rect</param>
		protected override void InvertRect(Rectangle rect)
		{
			// The rectangle arrives in the control's client coordinates and is mapped to screen
			// coordinates before the reversible frame is drawn.
			rect = this.Control.RectangleToScreen(rect);
			ReversibleFrameDrawer.DrawFrame(rect);
		} //end InvertRect

		#endregion //InvertRect

		#region OnMouseDown
		/// <summary>
		/// Handles adjustment start
		/// </summary>
		/// <param name="e">Describes the mouse event args.</param>
		/// <param name="adjustableArea">True if we are over an area that may be adjustable.</param>
		/// <param name="captureMouseForElement">Set this to the element we may wnat to start adjusting if we are adjustable</param>
		/// <returns>True if the mouse events are to be swallowed</returns>
		protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			// Only a left-button press can start a drag; other buttons return false so the event
			// is not swallowed.
			if (e.Button != MouseButtons.Left)
				return false;
				
			UltraDockManager manager = this.UltraDockManager;

			if (null == manager)
				return false;

			// BeforeSplitterDrag can be cancelled: a handler that sets Cancel stops the drag here,
			// before the base class can capture the mouse, and no AfterSplitterDrag follows.
			CancelablePanesEventArgs args = new CancelablePanesEventArgs(Panes);

			manager.RaiseDockManagerEvent(DockManagerEventIds.BeforeSplitterDrag, args);

			if ( args.Cancel )
				return false;

			return base.OnMouseDown (e, adjustableArea, ref captureMouseForElement);
		}
		#endregion // OnMouseDown

		#region ApplyAdjustment
		/// <summary>
		/// To be overriden in derived classes to specify how to apply an adjustment to the element. Typically
		/// this involves resizing the control that this element represents.
		/// </summary>
		/// <param name="delta">A delta by which the adjustment should be applied. This delta is applied
		/// to the control that the element represents.</param>
		public override void ApplyAdjustment(Point delta)
		{
			// The delta is applied first and AfterSplitterDrag is raised afterwards, so handlers
			// run after the resize.
			base.ApplyAdjustment(delta);
			this.RaiseAfterSplitterDrag();
		}
		#endregion // ApplyAdjustment 

		#region RaiseAfterSplitterDrag
		/// <summary>
		/// Raises AfterSplitterDrag with the current Panes; it is called after both a completed and
		/// an aborted adjustment, so either outcome ends with this event.
		/// </summary>
		private void RaiseAfterSplitterDrag()
		{
			UltraDockManager manager = this.UltraDockManager;

			if (null == manager)
				return;

			PanesEventArgs args = new PanesEventArgs( Panes );
			manager.RaiseDockManagerEvent(DockManagerEventIds.AfterSplitterDrag, args);
		}
		#endregion // RaiseAfterSplitterDrag 

		#region OnElementAdjustmentAborted

		/// <summary>
		/// This method is called on the element that is currently
		/// under adjustment when the adjustment action is cancelled.
		/// </summary>
		public override void OnElementAdjustmentAborted()
		{
			base.OnElementAdjustmentAborted();

			// An aborted drag still raises AfterSplitterDrag, pairing it with the
			// BeforeSplitterDrag raised on mouse down.
			this.RaiseAfterSplitterDrag();
		}

		#endregion // OnElementAdjustmentAborted

		#endregion //Base Class Overrides
	}

	/// <summary>
	/// UI element used to dock AutoHide controls
	/// </summary>
	public class AutoHideSplitterUIElement : PaneSplitterUIElementBase
	{
		#region Constructor
		/// <summary>
		/// Standard constructor
		/// </summary>
		/// <param name="parent">Parent UIElement</param>
		/// <param name="verticalSplit">A boolean flag indicating the direction of the splitter and not its position</param>
		public AutoHideSplitterUIElement(UIElement parent, bool verticalSplit )
			:
			base(parent, verticalSplit)
		{
		}
		#endregion //Constructor

		#region Private properties

		private AutoHideControl AutoHideControl
		{
			get
			{
				// Null when the host control is not an AutoHideControl.
				return this.Control as AutoHideControl; 
			}
		}

		private DockableControlPane Pane
		{
			get
			{
				AutoHideControl hideControl = this.AutoHideControl;
				// Null when there is no auto-hide control or when that control has no flyout pane.
				return hideControl != null ? hideControl.FlyoutPane : null;
			}
		}
		#endregion //Private properties

		#region Base Class Overrides

		#region Panes
		/// <summary>
		/// Return the list of panes that are interested in our adjustment notifications.
		/// </summary>
		protected override DockablePaneBase[] Panes
		{
			get
			{
				// Always a one-element array; when Pane is null the single null entry makes
				// Adjustable return false.
				return new DockablePaneBase[] { this.Pane }; 
			}
		}
		#endregion // Panes

		#region BorderStyle

		/// <summary>
		/// Returns or sets the border style for the preview element. Returns <b>UIElementBorderStyle.Default</b>
		/// if the BorderStyleResolved is not overriden.
		/// </summary>
		/// <remarks>
		/// <p>Setting this property to UIElementBorderStyle.Default will revert the value to be the same as that inherited from the parent UIElement.</p>
		/// </remarks>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraDockManager mgr = this.UltraDockManager;

				// Unlike the base class, which uses the manager's resolved style, this bar reads
				// the unresolved setting and falls back to Raised when it is Default or no manager
				// exists.
				if (mgr == null || mgr.BorderStyleSplitterBars == UIElementBorderStyle.Default)
					return UIElementBorderStyle.Raised;

				return mgr.BorderStyleSplitterBars;
			}
		}
		#endregion // BorderStyle

		#region GetAdjustmentRange

		/// <summary>
		/// Called to get the total range in which the user can drag the mouse to simulate adjusting this element.
		/// </summary>
		/// <param name="point">Parent relative point</param>
		/// <param name="range">range in which the user can move the mouse</param>
		public override void GetAdjustmentRange(Point point, out UIElementAdjustmentRangeParams range)
		{
			// The base fills the default range; the bar's thickness and the docking side then
			// narrow it to the manager's inner unpinned tab area.
			base.GetAdjustmentRange(point, out range);
			if (this.Disposed)
				return;

			// The flyout can be dragged only within this area; the limits below are its edges
			// measured from the control edge that carries the bar.
			Rectangle availableArea = this.UltraDockManager.InnerUnpinnedTabAreaBounds;

			if (this.IsVerticalSplitterBar)
			{
				range.leftRightAdjustmentBar.Width = this.Rect.Width;

				if (this.AutoHideControl.DockLocation == DockStyle.Right)
				{
					// Docked right, limits are measured from Control.Left; e.g. an area from 0 to
					// 500 with Control.Left at 300 gives maxDeltaLeft -300 and maxDeltaRight 200.
					range.maxDeltaLeft  = availableArea.Left - this.Control.Left;
					range.maxDeltaRight = availableArea.Right - this.Control.Left;
				}
				else if (this.AutoHideControl.DockLocation == DockStyle.Left)
				{
					// Docked left, limits are measured from Control.Right, and the bar width is
					// added on the left so the control keeps at least that width; e.g. area 0 to
					// 500, Control.Right 200 and bar width 4 give maxDeltaLeft -196 and
					// maxDeltaRight 300.
					range.maxDeltaLeft  = availableArea.Left - this.Control.Right + this.Rect.Width;
					range.maxDeltaRight = availableArea.Right - this.Control.Right;
				}
			}
			else
			{
				range.upDownAdjustmentBar.Height = this.Rect.Height;


				if (this.AutoHideControl.DockLocation == DockStyle.Bottom)
				{
					// Docked bottom mirrors the right-docked case using Control.Top; docked top
					// mirrors the left-docked case, adding the bar height to maxDeltaUp.
					range.maxDeltaDown = availableArea.Bottom - this.Control.Top;
					range.maxDeltaUp   = availableArea.Top    - this.Control.Top;
				}
				else if (this.AutoHideControl.DockLocation == DockStyle.Top)
				{
					range.maxDeltaDown = availableArea.Bottom - this.Control.Bottom;
					range.maxDeltaUp   = availableArea.Top    - this.Control.Bottom + this.Rect.Height;
				}
			}
		}

		#endregion //GetAdjustmentRange
		
		#region ApplyAdjustment

		/// <summary>
		/// To be overriden in derived classes to specify how to apply an adjustment to the element. Typically
		/// this involves resizing the control that this element represents.
		/// </summary>
		/// <param name="delta">A delta by which the adjustment should be applied. This delta is applied
		/// to the control that the element represents.</param>
		public override void ApplyAdjustment(Point delta)
		{
			// Resizes the control by the drag delta from the side opposite its dock edge, then
			// stores the new size, less the bar thickness, as the pane's flyout size.
			DockableControlPane pane = this.Pane;
			Control ctl = this.Control;
			if (ctl == null)
				return;

			if ( pane.Manager == null )
				return;

			if (this.IsVerticalSplitterBar)
			{
				if (this.AutoHideControl.DockLocation == DockStyle.Right)
				{
					// Docked right, dragging left gives a negative X that widens the control: a
					// width of 200 with delta.X of -30 becomes 230.
					ctl.Width = ctl.Width - delta.X;

					// Auto-hide controls are sometimes aligned next to each other, thus
					// when we change the width and height of one auto-hide control, we
					// should change the same dimension of all the other auto-hide
					// controls on the same side so when another auto-hide is shown we
					// would have matching sizes.
					//
					this.AutoHideControl.LayoutAutoHideBounds( );
				}
				else
				{
					// Docked left, the bar is on the right edge, so a positive X widens the
					// control directly.
					ctl.Width = ctl.Width + delta.X;
				}

				// FlyoutSize records the control width minus the bar width, e.g. 230 minus 4 gives
				// 226, and keeps the height unchanged.
				pane.FlyoutSize = new Size( this.Control.Width - this.Rect.Width, 
					pane.FlyoutSize.Height );
				
			}
			else
			{
				if (this.AutoHideControl.DockLocation == DockStyle.Bottom)
				{
					// The same rule applies vertically: docked bottom, a negative Y (dragging up)
					// grows the height, and FlyoutSize.Height gets the control height less the bar
					// height.
					ctl.Height = ctl.Height - delta.Y;

					// Auto-hide controls are sometimes aligned next to each other, thus
					// when we change the width and height of one auto-hide control, we
					// should change the same dimension of all the other auto-hide
					// controls on the same side so when another auto-hide is shown we
					// would have matching sizes.
					//
					this.AutoHideControl.LayoutAutoHideBounds( );
				}
				else
				{
					ctl.Height = ctl.Height + delta.Y;
				}

				pane.FlyoutSize = new Size( pane.FlyoutSize.Width, 
					this.Control.Height - this.Rect.Height );
			}

			// The base call raises AfterSplitterDrag only after the control and FlyoutSize are
			// updated; Update then repaints at once so later checks see the new layout.
			base.ApplyAdjustment(delta);

			// Update immediately so calls to test for the control being docked come out with 
			// the correct results for the other operations
			//       
			this.Control.Update();

		}
		#endregion // ApplyAdjustment 
		
		#endregion // BaseClass Overrides
	}


}
