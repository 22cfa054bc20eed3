/*
 * Base control for the areas of a dock manager that turns input into drag steps while a pane drag
 * is pending or running. BeginDrag, TryCaptureMouse and ScheduleCaptureMouse prepare the drag, and
 * ReleaseCapture undoes it. They switch the control to selectable so it can take focus and get key
 * events, and they take mouse capture on its control element. While the dock manager's DragManager
 * reports a pending or active drag, the key, mouse, click and focus overrides pass each event to
 * that DragManager. The IMouseRouter and IKeyRelay members feed input from elsewhere into those
 * same overrides. Drag-and-drop events always go to the dock manager when there is one.
 */
using System;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
    #region DockControlBase Class
    /// <summary>
    /// Base class for all controls inside a docking area.
    /// </summary>
    public abstract class DockControlBase: ManagedContainerControlBase, IMouseRouter, IKeyRelay
    {
        #region Private Members
        /// <summary>
        /// Set by BeginDrag and cleared by ReleaseCapture or a failed BeginDrag. IsInDrag does not
        /// read it; IsInDrag asks the dock manager's DragManager.
        /// </summary>
        private DragController							dragController = null;
        /// <summary>
        /// True only when TryCaptureMouse got capture. It lets ReleaseCapture end a capture this
        /// control really holds, and no other.
        /// </summary>
        private bool									captureIsSet = false;

        #endregion // Private Members

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="DockControlBase"/> class.
        /// </summary>
        protected DockControlBase() 
        {
            // Starts non-selectable so the control cannot take focus. BeginDrag turns this on only
            // while a drag runs, and ReleaseCapture turns it off again.
            this.SetStyle(ControlStyles.Selectable, false);
        }
        #endregion // Constructor

        #region Internal Methods

        /// <summary>
        /// Stores the controller and, outside design mode, makes the control selectable and focuses
        /// it so the drag's key events reach OnKeyDown. If any step throws, the controller is
        /// cleared and false is returned; otherwise it returns true.
        /// </summary>
        internal bool BeginDrag(DragController controller)
        {
            try
            {
                this.dragController = controller;

                // At design time the control is neither made selectable nor focused, but the drag
                // still counts as begun.
                if ( this.DockManager.IsDesignMode )
                    return true;

                // UpdateStyles must follow SetStyle so the new Selectable style applies before
                // Focus is called.
                this.SetStyle( ControlStyles.Selectable, true );
                this.UpdateStyles();
                this.Focus( );
                return true;
            }
            catch
            {
                // Clearing the controller means a failed start leaves no half-begun drag behind.
                this.dragController = null;
                return false;
            }
        }

        /// <summary>
        /// BeginInvoke queues StartDrag until the current message has been handled, so capture is
        /// taken later on the UI thread and not during the caller's event.
        /// </summary>
        internal void ScheduleCaptureMouse()
        {
            this.BeginInvoke(new MethodInvoker(this.StartDrag));
        }

        private void StartDrag()
        {
            // The drag may have ended before the queued call runs, so the state is checked again
            // before capture is taken.
            if (this.IsInDrag)
                this.TryCaptureMouse();

        }

        /// <summary>
        /// Asks the control element to capture the mouse and then reads Capture to learn whether it
        /// worked. The answer is stored for ReleaseCapture. Any exception gives false.
        /// </summary>
        internal bool TryCaptureMouse()
        {
            try
            {
                this.ControlUIElement.CaptureMouseForElement(this.ControlUIElement);
                // Capture can still be false after the request, so the flag records the outcome
                // and not the attempt.
                this.captureIsSet = this.Capture;
                return this.captureIsSet;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Undoes BeginDrag and TryCaptureMouse: it drops the controller, ends capture only if it
        /// was taken, and makes the control non-selectable again. Exceptions are swallowed, so
        /// callers can always call it.
        /// </summary>
        internal void ReleaseCapture()
        {
            try
            {
                this.dragController = null;

                // Without this check, TerminateCapture would run for a capture this control never
                // got.
                if ( this.captureIsSet )
                    this.ControlUIElement.TerminateCapture();

                this.captureIsSet = false;

                // Design mode never made the control selectable (see BeginDrag), so there is
                // nothing to undo there.
                if ( !this.DockManager.IsDesignMode )
                {
                    this.SetStyle( ControlStyles.Selectable, false );
                    this.UpdateStyles();
                }
            }				
            catch
            {
            }
        }

        #endregion // Internal Methods

        #region Private Methods

        /// <summary>
        /// True while the dock manager's DragManager reports a pending or active drag. It is false
        /// when there is no dock manager, which also means DragManager is non-null whenever this is
        /// true.
        /// </summary>
        private bool IsInDrag
        {
            get
            {
                DragController dm = this.DragManager;
                return dm != null && ( dm.IsDragPending || dm.IsDragging );
            }
        }
        #endregion // Private Methods

        #region Base Class Overrides

        #region DockManager

        private UltraDockManager DockManager
        {
            get
            {
                return this.Owner as UltraDockManager;
            }
        }
        #endregion // DockManager

        #region DragManager

        /// <summary>
        /// Null when the owner is not an UltraDockManager, so callers either check IsInDrag first
        /// or test for null.
        /// </summary>
        private DragController DragManager
        {
            get
            {
                UltraDockManager docManager = this.DockManager;
                return docManager != null ? docManager.DragManager : null;
            }
        }
	#endregion DragManager

        #region OnKeyDown

        /// <summary>
        /// DockControlBase overrides OnKeyDown to forward it to the drag controller
        /// when in a drag.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            // The drag manager sees the key first; the base handler (and so KeyDown subscribers)
            // runs only if the drag manager did not mark the event Handled.
            if (this.IsInDrag)
                this.DragManager.op(e);

            // The same Handled test is used in OnKeyUp.
            if (!e.Handled)
            {
                base.OnKeyDown(e);
            }
        }
        #endregion // OnKeyDown

        #region OnKeyUp

        /// <summary>
        /// DockControlBase overrides OnKeyUp to forward it to the drag controller
        /// when in a drag.
        /// </summary>
        protected override void OnKeyUp(KeyEventArgs e)
        {			
            if (this.IsInDrag)
                this.DragManager.oq(e);

            if (!e.Handled)			
            {
                base.OnKeyUp(e);
            }
        }
        #endregion // OnKeyUp
        
        #region OnLostFocus

        /// <summary>
        /// DockControlBase overrides OnLostFocus to forward it to the drag controller
        /// when in a drag.
        /// </summary>
        protected override void OnLostFocus(EventArgs e)
        {			
            // Skipped in design mode because BeginDrag never gave the control focus there.
            if (this.IsInDrag && !this.DockManager.IsDesignMode)
                this.DragManager.os(e);

            base.OnLostFocus(e);
        }
	#endregion // OnLostFocus
        
        #region OnMouseDown

        /// <summary>
        /// DockControlBase overrides OnMouseDown to forward it to the drag controller
        /// when in a drag.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Mouse down goes to the drag manager before the base handler, while move and up run
            // the base handler first.
            if (this.IsInDrag)	
                this.DragManager.ot(e);

            base.OnMouseDown(e);
        }
        #endregion // OnMouseDown

        #region OnMouseMove

        /// <summary>
        /// DockControlBase overrides OnMouseMove to forward it to the drag controller
        /// when in a drag.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            // Base first, so MouseMove subscribers see the move before the drag manager does.
            base.OnMouseMove(e);

            if (this.IsInDrag)	
                this.DragManager.ou(e);
        }
        #endregion // OnMouseMove
        
        #region OnMouseUp

        /// <summary>
        /// DockControlBase overrides OnMouseUp to forward it to the drag controller
        /// when in a drag.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Base first, so MouseUp subscribers run before the drag manager gets the release.
            base.OnMouseUp(e);

            if (this.IsInDrag)				
                this.DragManager.ov(e);
        }
        #endregion // OnMouseUp

        #region SetVisibleCore

        /// <summary>
        /// Overridden. Ignores hiding the control if it's being dragged.
        /// </summary>
        protected override void SetVisibleCore(bool value)
        {
            // If this control is being dragged, we do not allow it to be hidden.
            if (this.IsInDrag)			
            {
                // Passing true in place of value keeps the control on screen for as long as the
                // drag lasts.
                base.SetVisibleCore(true);
                return;
            }

            base.SetVisibleCore(value);
        }
        #endregion // SetVisibleCore

        #region OnGotFocus

        /// <summary>
        /// Overridden. Calls the base implementation.
        /// </summary>
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);		
        }
        #endregion // OnGotFocus
        
        #region OnClick

        /// <summary>
        /// DockControlBase overrides OnClick to forward it to the drag controller
        /// when in a drag.
        /// </summary>
        protected override void OnClick(EventArgs e)
        {
            // A click during a drag is reported to the drag manager with no arguments; the base
            // OnClick always runs after it.
            if (this.IsInDrag)			
                this.DragManager.ow();

            base.OnClick( e );
        }
        #endregion // OnClick
        
        #region OnDoubleClick

        /// <summary>
        /// Overridden. Calls the base implementation.
        /// </summary>
        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick( e );
        }
        #endregion // OnDoubleClick
        
        #endregion // Base Class Overrides

        #region Tab Keys

            #region ProcessTabKey

        /// <summary>
        /// Overridden. Returns false.
        /// </summary>
        /// <param name="forward">True for forward navigation, false for 
        /// backward.</param>
        /// <returns>Always returns false.</returns>
        protected override bool ProcessTabKey(bool forward) 
        {
            // always return false to stop the bubbling up of the tab keypress from the control
            // itself so that the UltraTab automatically handles the tab-keypress it self
            return false;
        }
		#endregion ProcessTabKey
            
			#region ProcessMnemonic

        /// <summary>
        /// Overridden. Navigates to the specified mnemonic.
        /// </summary>
        /// <param name="charCode">Character to be processed.</param>
        /// <returns>Whether the character is handled.</returns>
		protected override bool ProcessMnemonic(char charCode) 
		{

            // If the parent dock manager is present than call the ProcessMnemonic method on THAT.
            // This will get us to the UltraTab that will get the appropriate tab to navigate to 
            // based on the Mnemonic
            if ( this.DockManager != null )
                return this.DockManager.ProcessMnemonic(charCode, this);
            else
                // This is in case the control is not in an UltraDockManager. Otherwise the
                // default control behavior is processed.
                return base.ProcessMnemonic(charCode);
		}
		#endregion ProcessMnemonic
        #endregion // Tab Keys

        #region DragDrop Handling

        #region OnDragOver

        /// <summary>
        /// DockControlBase overrides OnDragOver to forward it to the UltraDockManager.
        /// </summary>
        protected override void OnDragOver(DragEventArgs drgevent)
        {
            // Each drag-and-drop override hands the event and its DragDropAction to the dock
            // manager when there is one, then always calls the base handler.
            if ( this.DockManager != null )
                this.DockManager.ProcessDragDropAction(this, drgevent, DragDropAction.DragOver );

            base.OnDragOver( drgevent );
        }
	#endregion OnDragOver
        
        #region OnDragEnter

        /// <summary>
        /// DockControlBase overrides OnDragEnter to forward it to the UltraDockManager.
        /// </summary>
        protected override void OnDragEnter(DragEventArgs drgevent)
        {
            if ( this.DockManager != null )
                this.DockManager.ProcessDragDropAction( this, drgevent, DragDropAction.DragEnter );

            base.OnDragEnter( drgevent );
        }
	#endregion OnDragEnter
        
        #region OnDragLeave

        /// <summary>
        /// DockControlBase overrides OnDragLeave to forward it to the UltraDockManager.
        /// </summary>
        protected override void OnDragLeave(EventArgs e)
        {
            // DragLeave carries no DragEventArgs, so null is passed in their place.
            if ( this.DockManager != null )
                this.DockManager.ProcessDragDropAction( this, null, DragDropAction.DragLeave );

            base.OnDragLeave( e );
        }
	#endregion OnDragLeave
        
        #region OnDragDrop

        /// <summary>
        /// DockControlBase overrides OnDragDrop to forward it to the UltraDockManager.
        /// </summary>
        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            if ( this.DockManager != null )
                this.DockManager.ProcessDragDropAction( this, drgevent, DragDropAction.DragDrop );

            base.OnDragDrop( drgevent );
        }
		#endregion OnDragDrop
        #endregion DragDrop Handling

        #region OwnerChanged

        /// <summary>
        /// Overridden. Sets the ContainerControl style when the owning 
        /// dock manager is in design mode and clears it otherwise.
        /// </summary>
        protected override void OwnerChanged() 
        {
            // The ContainerControl style is set only when the owner is a dock manager in design
            // mode; any other owner, or none, clears it.
            if ( this.DockManager != null && this.DockManager.IsDesignMode )
                this.SetStyle(ControlStyles.ContainerControl, true);
            else
                this.SetStyle(ControlStyles.ContainerControl, false);
            
            this.UpdateStyles( );
		}
        #endregion // OwnerChanged

        #region IMouseRouter and IKeyRelay Members

                
        /// <summary>
        /// The router methods call the protected overrides directly, so routed input gets the same
        /// drag forwarding as real window messages.
        /// </summary>
        void IMouseRouter.J(MouseEventArgs e)
        {
            this.OnMouseDown(e);
        }


        void IMouseRouter.K(MouseEventArgs e)
        {
            this.OnMouseMove(e);
        }


        void IMouseRouter.L(MouseEventArgs e)
        {
            this.OnMouseUp(e);
        }
        /// <summary>
        /// A routed double click becomes OnDoubleClick with empty arguments; the mouse position in
        /// e is dropped.
        /// </summary>
        void IMouseRouter.I(MouseEventArgs e)
        {
            this.OnDoubleClick(EventArgs.Empty);
        }
        void IMouseRouter.OnAppCommandMouseDown(MouseEventArgs e) { ((IMouseRouter)this).J(e); }
        void IMouseRouter.OnAppCommandMouseMove(MouseEventArgs e) { ((IMouseRouter)this).K(e); }
        void IMouseRouter.OnAppCommandMouseUp(MouseEventArgs e) { ((IMouseRouter)this).L(e); }
        void IMouseRouter.OnAppCommandDoubleClick(MouseEventArgs e) { ((IMouseRouter)this).I(e); }
        /// <summary>
        /// Relayed keys go through OnKeyDown and OnKeyUp, so the Handled rule and drag forwarding
        /// apply to them too.
        /// </summary>
        void IKeyRelay.M(KeyEventArgs e)
        {
            this.OnKeyDown(e);
        }

        void IKeyRelay.N(KeyEventArgs e)
        {
            this.OnKeyUp(e);
        }
        #endregion
    }
	#endregion // DockControlBase Class	
}
