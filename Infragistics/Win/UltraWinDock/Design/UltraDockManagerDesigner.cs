/*
 * Acts as the form-designer companion for the dock manager component: it adds menu verbs, keeps
 * the manager's HostControl pointed at the designed form's root container, and wraps docking
 * gestures in undo transactions. Initialize subscribes to selection, component-change, host
 * activation, drop-down activation and dock-manager events, and Dispose removes those
 * subscriptions again. Drop, toggle, clear and splitter events open a transaction through the
 * shared tracker and raise component-change notifications, so the host records undo state and
 * marks the form dirty. The matching after-event commits the transaction and re-selects the
 * current components. Selection changes strip internal docking containers from the selection and
 * refresh the dock-controls verb's checked, enabled and visible state.
 */
using System;
using System.Drawing.Drawing2D;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Reflection;
using Microsoft.Win32;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Designer for the UltraDockManager.
	/// </summary>
	public class UltraDockManagerDesigner : Infragistics.Win.Design.UltraComponentManagerDesigner, IServiceProvider
	{
		#region Private Vars

		/// <summary>
		/// Registry path under HKEY_CURRENT_USER whose default value holds the quick-help flag as 1
		/// or 0. ShouldShowDialog is the only code that reads or writes it.
		/// </summary>
		private const string HKEY_CURRENTUSER_QuickHelp_KeyName = @"Software\Infragistics\UltraWinDock\QuickHelp";

		// flags to indicate that we have added our designer verbs.
		private bool Verbs_added = false;
		/// <summary>
		/// True while OnKeyHook is subscribed to the static KeyHookSource.KeyHook event.
		/// HookKeyHook and UnhookKeyHook check it, so the handler is never added twice and never
		/// removed when it is absent.
		/// </summary>
		private bool m_bIsActive = false;
		/// <summary>
		/// This verb is not placed in the Verbs collection. OnSelectionChanged removes it from the
		/// menu command service and adds it back on every selection change, and Dispose removes it
		/// for good.
		/// </summary>
		private System.ComponentModel.Design.DesignerVerb designerVerbDockControls = null;
		/// <summary>
		/// Set while OnTransactionClosingRemoveControlPane is subscribed to the host's
		/// TransactionClosing event. Several removals inside one transaction therefore subscribe
		/// only once.
		/// </summary>
		private bool _tempAddedToControlPanes = false;
		/// <summary>
		/// Created lazily by ControlPanesToRemove. It holds panes whose control was removed from
		/// the designer until the deferred removal step processes them.
		/// </summary>
		private ArrayList _tempControlPanesToRemove = null;
		/// <summary>
		/// Handle of the designer's dialog owner window, captured in Initialize. It stays
		/// IntPtr.Zero when no UI service or owner window is available. OnActivationChanged
		/// compares it with the handles of the windows being activated and deactivated.
		/// </summary>
		private IntPtr parentHwnd = IntPtr.Zero;
		private DesignerTransactionTracker _transactionMgr = null;
		/// <summary>
		/// Guards HookDockManagerEvents and UnhookDockManagerEvents, so the eight dock-manager
		/// subscriptions are made and removed exactly once.
		/// </summary>
		private bool IsEventHooked = false;

		#endregion
		
		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="UltraDockManagerDesigner"/> class.
		/// </summary>
		public UltraDockManagerDesigner() : base()
		{
			// One tracker is created for each designer. Every transaction handler reaches it
			// through TransactionMgr, so a begin and a commit for the same TransactionKind always
			// meet on the same object.
			_transactionMgr = new DesignerTransactionTracker( this );
		}
		#endregion

		#region Properties

		public UltraDockManager DockManager
		{
			get
			{
				// Yields null if the component is not a dock manager. Initialize rejects such
				// components before base initialization, so the handlers below rely on this being
				// non-null.
				return this.Component as UltraDockManager;	
			}
		}
		/// <summary>
		/// Returns the design host
		/// </summary>
		private System.ComponentModel.Design.IDesignerHost DesignerHost
		{
			get
			{
				return (System.ComponentModel.Design.IDesignerHost) this.GetService( typeof( System.ComponentModel.Design.IDesignerHost ) );
			}
		}
		#endregion Properties

		#region Verbs
		
		/// <summary>
		/// Adds a new designer verb to the verb collection.
		/// </summary>
		public override System.ComponentModel.Design.DesignerVerbCollection Verbs
		{
			get
			{
				DesignerVerbCollection verbs = base.Verbs;

				// The base collection is extended only on the first access. Without the flag, each
				// read of Verbs would append four more entries: load/save, show hidden panes,
				// quick help and hide floating windows.
				if (!this.Verbs_added)
				{
					this.Verbs_added = true;

					System.ComponentModel.Design.DesignerVerb verbLoadSave = new System.ComponentModel.Design.DesignerVerb(Shared.ResourceStrings.GetString("DesignerVerbLoadSaveLayout"), new EventHandler (this.OnLoadSave));
					// The load/save verb is greyed out for an inherited instance. OnLoadSave also
					// returns at once when Inherited is true, so the command can never run on one.
					if (this.Inherited)
						verbLoadSave.Enabled = false;
					verbs.Add (verbLoadSave);

					verbs.Add (new System.ComponentModel.Design.DesignerVerb(Shared.ResourceStrings.GetString("DesignerVerbShowHiddenPanes"), new EventHandler (this.OnDesignerVerbShowAll)));

                    verbs.Add (new System.ComponentModel.Design.DesignerVerb(Shared.ResourceStrings.GetString("DesignerVerbQuickHelp"), new EventHandler (this.OnDesignerVerbQuickHelp)));

                    verbs.Add(new System.ComponentModel.Design.DesignerVerb(Shared.ResourceStrings.GetString("DesignerVerbHideFloatingWindows"), new EventHandler(OnDesignerVerbHideFloatingWindows)));
				}

				return verbs;
			}
		}

		/// <summary>
		/// Returns false and leaves parentHwnd at IntPtr.Zero if either the UI service or its
		/// dialog owner window is missing. Initialize ignores the result.
		/// </summary>
		private bool InitializeDialogOwnerHandle()
		{
			IUIService uiService = (IUIService) this.GetService( typeof( IUIService ) );
			if ( uiService == null )
				return false;

			IWin32Window wnd = uiService.GetDialogOwnerWindow();
			if ( wnd == null )
				return false;

			parentHwnd = wnd.Handle;
			return true;
		}

		
		#endregion // Verbs
		#region Initialize/OnSetComponentDefaults/InitializeNonDefault/Dispose/Unhook/Rehook
		/// <summary>
		/// Initializes the designer.
		/// </summary>
		/// <param name="component">component associated with this designer.</param>
		public override void Initialize(IComponent component)
		{
			// Only a dock manager component is accepted. Any other type throws before
			// base.Initialize runs, so the designer never holds another kind of component.
			if ( ! (component is UltraDockManager ) )
				throw new NotSupportedException(Shared.ResourceStrings.GetString("LE_V2_Exception_51"));

			base.Initialize (component);

			// Initialize the form's window handle.
			this.InitializeDialogOwnerHandle();
			

			// Check to make sure that there is only one of our drawing
			// surfaces in the ComponentContainer
			this.CheckForDupeUltraDockManager();

            // Listeners are attached in this order: selection first, then component-change and
            // host activation, then the static drop-down activation event. The key hook itself is
            // attached only once the form is ready for layout.
            this.HookSelectionListeners();

			this.HookIntoRootCompChanges();

			this.SetupKeyHook();

			// The subscription to the static DropDownManager.ActivationChanged event runs under an
			// asserted unmanaged-code permission, which is reverted right after. Any exception is
			// swallowed; the designer then simply receives no window activation notifications.
			try
			{
				SecurityPermission permission = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );
				permission.Assert();
				DropDownManager.ActivationChanged += new DropDownManager.ActivationChangedEventHandler(OnActivationChanged);
				CodeAccessPermission.RevertAssert();
			}
			catch
			{}

			#region Form Load Handling
			// There are three routes to the same three steps: assign the host control, call
			// PrepareForLayout and attach the key hook. While the form is loading, the steps wait
			// for LoadComplete. Inside an open transaction they wait for TransactionClosed.
			// Otherwise they run immediately. Each deferred handler unsubscribes itself, so the
			// steps run once.
			System.ComponentModel.Design.IDesignerHost host = this.DesignerHost;
			if ( host != null && host.Loading )
			{
				// hook into the loadcomplete event to set the form appropriately
				// after the design has been loaded.
				host.LoadComplete += new EventHandler(OnLoadComplete);
			}
			else if ( host != null && host.InTransaction )
			{
				host.TransactionClosed += new DesignerTransactionCloseEventHandler( OnTransactionClosed_PrepareLayout );
			}
			else
			{
				this.AssignHostControlToDockManager();
				this.DockManager.PrepareForLayout();
				this.HookKeyHook();
			}
			
			#endregion //Form Load Handling

			#region Editor Verbs
			// hook the verbs for the ultra docking manager.
			designerVerbDockControls = new System.ComponentModel.Design.DesignerVerb(Shared.ResourceStrings.GetString("DesignerVerbDockControls"), 
				new EventHandler (this.DockControlsVerb));

			// Dock-manager events are hooked last, after the dock-controls verb exists.
			// UpdateDockControlsVerb and the verb handler need that verb to be present.
			this.HookDockManagerEvents();
			#endregion Editor Verbs
		}

		/// <summary>
		/// One-shot handler chosen when Initialize runs inside a transaction. It detaches itself
		/// first, so a later transaction does not repeat the layout preparation.
		/// </summary>
		private void OnTransactionClosed_PrepareLayout( object sender, DesignerTransactionCloseEventArgs e )
		{
			IDesignerHost host_ = this.DesignerHost;
			if ( null != host_ )
				host_.TransactionClosed -= new DesignerTransactionCloseEventHandler( OnTransactionClosed_PrepareLayout );

			this.AssignHostControlToDockManager();
			this.DockManager.PrepareForLayout();
			this.HookKeyHook();
		}

		/// <summary>
		/// Removes our verbs</summary>
		/// <param name="disposing">true if disposing.</param>
		protected override void Dispose( bool disposing )
		{
			// Every subscription made in Initialize and in the deferred handlers is undone here.
			// The unhook helpers check their flags, so calling them when nothing was attached does
			// nothing.
			if ( disposing )
			{
				this.UnhookSelectionListeners();
				this.UnhookComponentChangingListeners();
				this.RemoveKeyHook();
				this.UnhookDockManagerEvents();

				DropDownManager.ActivationChanged -= new DropDownManager.ActivationChangedEventHandler(OnActivationChanged);
				this.UnhookKeyHook();

				// remove the non-default verbs that we created.
				if (this.designerVerbDockControls != null)
				{
					// The verb is removed and the field cleared only when the menu command service
					// is available. Otherwise the field keeps its reference.
					System.ComponentModel.Design.IMenuCommandService menuService = this.GetService(typeof(System.ComponentModel.Design.IMenuCommandService)) as System.ComponentModel.Design.IMenuCommandService;
					// remove the designer verbs for Docking
					if (menuService != null)
					{
						menuService.RemoveVerb(this.designerVerbDockControls);
						this.designerVerbDockControls = null;
					}
				}
			}

			// removed the default verbs
			base.Dispose (disposing);
		}

		/// <summary>
		/// One-shot handler chosen when Initialize runs while the host is loading. It mirrors
		/// OnTransactionClosed_PrepareLayout.
		/// </summary>
		private void OnLoadComplete(object sender, EventArgs e)
		{
			// unhook the loadcomplete event
			IDesignerHost host = this.DesignerHost;
			if (host != null)
				host.LoadComplete -= new EventHandler(OnLoadComplete);

			this.AssignHostControlToDockManager();
			this.DockManager.PrepareForLayout();
			this.HookKeyHook();
		}

		/// <summary>
		/// Checks to make sure that more than one ContainerControl exists on the form, and
		/// that the extended control is on the same form as the ContainerControl it's extending
		/// </summary>
		private void CheckForDupeUltraDockManager()
		{
			// Without a host, the method returns without checking anything. The root container
			// check comes before the null-container return, so a root component that is not a
			// ContainerControl always throws. Any other dock manager in the container also throws,
			// which allows one manager per form.
			System.ComponentModel.Design.IDesignerHost host = this.DesignerHost;
			if ( host == null )
				return;

            ContainerControl rootComponent = host.RootComponent as ContainerControl;

            if (null == rootComponent)
                throw new NotSupportedException(Shared.ResourceStrings.GetString("LE_V2_Exception_52"));
			
			if ( host.Container == null )
				return;
	
			foreach ( IComponent component in host.Container.Components )
			{
				if ( component is UltraDockManager && component != this.DockManager )
					throw new NotSupportedException( Shared.ResourceStrings.GetString("LE_V2_Exception_53") );
			}
		}

		#region OnSetComponentDefaults

		/// <summary>
		/// Sets up the component when it is first created on the design surface.
		/// </summary>
		public override void OnSetComponentDefaults()
		{
			// Runs when a new manager is dropped on the form. It binds the host control and passes
			// true, so the quick-help dialog opens only if the registry flag asks for it.
			base.OnSetComponentDefaults ();
			this.AssignHostControlToDockManager();
			this.OnDesignerVerbQuickHelp( true );
		}


		/// <summary>
		/// this method is adding the HostControl component to the docking manager if needed.
		/// </summary>
		private void AssignHostControlToDockManager()
		{
			// Without a designer host, this does nothing. With a host, a root component that is
			// not a ContainerControl throws instead of leaving HostControl unset.
			System.ComponentModel.Design.IDesignerHost host = this.DesignerHost;
			if ( host != null )
			{
				ContainerControl rootComponent = host.RootComponent as ContainerControl;
				
				// we require the root component of this form to be a container control
				if ( rootComponent == null )
					throw new NotSupportedException( Shared.ResourceStrings.GetString("LE_V2_Exception_54") );

				// assign the host component to the docking manager.
				this.DockManager.HostControl = rootComponent;
			}
		}
		#endregion // OnSetComponentDefaults

		#region InitializeNonDefault
		/// <summary>
		/// A non-default instance of the designer has been initialized.
		/// </summary>
		public override void InitializeNonDefault()
		{
			// The duplicate check runs again here, and the host control is bound before
			// PrepareForLayout, because layout preparation works against HostControl.
			base.InitializeNonDefault();

			// final check to assure one manager in ContainerControl.
			this.CheckForDupeUltraDockManager();
			this.AssignHostControlToDockManager();
			this.DockManager.PrepareForLayout();
		}
		#endregion //InitializeNonDefault

		#endregion //Initialize/OnSetComponentDefaults/InitializeNonDefault/Dispose/Unhook/Rehook
        #region Debug code

        #region Tracing Transactions

        /// <summary>
        /// Because of the Conditional attribute, calls to this method are kept only in builds that
        /// define DEBUG. The _IsLookingForTrans flag stops the four host transaction events from
        /// being subscribed twice.
        /// </summary>
        [System.Diagnostics.Conditional( "DEBUG" )]
        private void _hookTrans()
        {
            if ( _IsLookingForTrans )
                return;

            
            IDesignerHost host = this.DesignerHost;
            if ( host == null )
                return;

            this._IsLookingForTrans = true;
            host.TransactionOpening += new EventHandler( this.OnTransactionOpening );
            host.TransactionOpened += new EventHandler( this.OnTransactionOpened );
            host.TransactionClosing += new DesignerTransactionCloseEventHandler( this.OnTransactionClosing );
            host.TransactionClosed += new DesignerTransactionCloseEventHandler( this.OnTransactionClosed );
        }

        private void OnTransactionOpening( object sender, EventArgs args )
        {
            this._transactionDebug( "Opening" );
        }
        /// <summary>
        /// Builds a description of the host's transaction state. For example, with preMessage
        /// "Opened" and an open transaction described as "X", the builder holds "Opened [In
        /// Transaction]  - X".
        /// </summary>
        private void _transactionDebug( String preMessage )
        {
            IDesignerHost host = this.DesignerHost;

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            sb.Append( preMessage );
            if ( host == null )
            {
                sb.Append( " - DesignerHost Unavailable" );
                return;
            }

            if ( host.InTransaction )
            {
                sb.Append( " [In Transaction] " );
                sb.AppendFormat( " - {0}", host.TransactionDescription );
            }
            else
            {
                sb.Append( " [Not In Trans] " );
            }
        }

        private void OnTransactionOpened( object sender, EventArgs e )
        {
            this._transactionDebug( "Opened" );
        }

        private void OnTransactionClosing( object sender, DesignerTransactionCloseEventArgs args )
        {
            this._transactionDebug( "Closing" );
        }

        private void OnTransactionClosed( object sender, DesignerTransactionCloseEventArgs args )
        {
            this._transactionDebug( "Closed" );
        }

        /// <summary>
        /// Counterpart of _hookTrans, also kept only in DEBUG builds. It returns early unless
        /// _hookTrans subscribed, so it never removes handlers that were never added.
        /// </summary>
        [System.Diagnostics.Conditional("DEBUG")]
        private void _unhookTrans()
        {
            if ( ! _IsLookingForTrans )
                return;

            IDesignerHost host = this.DesignerHost;
            if ( host == null )
                return;

            this._IsLookingForTrans = false;
            host.TransactionOpening -= new EventHandler( this.OnTransactionOpening );
            host.TransactionOpened -= new EventHandler( this.OnTransactionOpened );
            host.TransactionClosing -= new DesignerTransactionCloseEventHandler( this.OnTransactionClosing );
            host.TransactionClosed -= new DesignerTransactionCloseEventHandler( this.OnTransactionClosed );
        }


        /// <summary>
        /// Wraps _registeredForTransactionDebug. It is true between a successful _hookTrans and the
        /// matching _unhookTrans.
        /// </summary>
        private bool _IsLookingForTrans
        {
            get
            {
                return
                    this._registeredForTransactionDebug;
            }
            set
            {
                this._registeredForTransactionDebug = value;
            }
        }
        private bool _registeredForTransactionDebug = false;

        #endregion Tracing Transactions

        #endregion

        #region Transactions

        private DesignerTransactionTracker TransactionMgr
        {
            get
            {
                return this._transactionMgr;
            }
        }

        /// <summary>
        /// Subscribes four before/after pairs: drop, dock-state toggle, control-pane clear and
        /// splitter drag. Each before-handler begins a transaction of one TransactionKind, and the
        /// matching after-handler commits that same kind. If the manager is still null, nothing is
        /// hooked and the flag stays false, so a later call can try again.
        /// </summary>
        private void HookDockManagerEvents()
        {
            if ( this.IsEventHooked )
                return;

            if ( null == this.DockManager )
                return;

            this.IsEventHooked = true;
            this.DockManager.DragManager.Dropping += new CancelEventHandler( this.OnEventHandlerSetChanged );
            this.DockManager.DragManager.Dropped += new EventHandler( this.OnEventHandlerCleared );
            this.DockManager.BeforeToggleDockState += new CancelablePaneEventHandler( this.OnDockableControlBeforeToggleDockState );
            this.DockManager.AfterToggleDockState += new PaneEventHandler( this.OnDockableControlAfterToggleDockState );
            this.DockManager.ControlPanes.BeforeClear += new EventHandler( this.OnBeforeClear );
            this.DockManager.ControlPanes.AfterClear += new EventHandler( this.OnAfterClear );
            this.DockManager.BeforeSplitterDrag += new CancelablePanesEventHandler( this.OnBeforeSplittersDrag );
            this.DockManager.AfterSplitterDrag += new PanesEventHandler( this.OnAfterSplitterDrag );
        }

        /// <summary>
        /// This does not check DockManager for null. It relies on HookDockManagerEvents having set
        /// the flag only when the manager existed.
        /// </summary>
        private void UnhookDockManagerEvents()
        {
            if ( !this.IsEventHooked )
                return;

            this.IsEventHooked = false;
            this.DockManager.DragManager.Dropping -= new CancelEventHandler( this.OnEventHandlerSetChanged );
            this.DockManager.DragManager.Dropped -= new EventHandler( this.OnEventHandlerCleared );
            this.DockManager.BeforeToggleDockState -= new CancelablePaneEventHandler( this.OnDockableControlBeforeToggleDockState );
            this.DockManager.AfterToggleDockState -= new PaneEventHandler( this.OnDockableControlAfterToggleDockState );
            this.DockManager.ControlPanes.BeforeClear -= new EventHandler( this.OnBeforeClear );
            this.DockManager.ControlPanes.AfterClear -= new EventHandler( this.OnAfterClear );
            this.DockManager.BeforeSplitterDrag -= new CancelablePanesEventHandler( this.OnBeforeSplittersDrag );
            this.DockManager.AfterSplitterDrag -= new PanesEventHandler( this.OnAfterSplitterDrag );
        }

        /// <summary>
        /// Handles the drag manager's Dropping event. If TryBeginTransaction returns false, no
        /// change notifications are raised, so the drop is not recorded under this handler's
        /// transaction.
        /// </summary>
        private void OnEventHandlerSetChanged( object sender, CancelEventArgs args )
        {
            if ( ! this.TransactionMgr.TryBeginTransaction( TransactionKind.RepositionPane, "Repositioning DockableControlPane" ) )
                return;

            this.SignalComponentModified(false);
        }

        /// <summary>
        /// Handles the drag manager's Dropped event. The selection is refreshed only when a
        /// RepositionPane transaction was actually committed.
        /// </summary>
        private void OnEventHandlerCleared( object sender, EventArgs args )
        {
            if ( ! this.TransactionMgr.TryCommitTransaction( TransactionKind.RepositionPane ) )
                return;

            this.ReselectComponents();
        }

        /// <summary>
        /// Opens the toggle transaction before the dock state changes. That way, the change
        /// notifications are recorded while the panes still have their old state.
        /// </summary>
        private void OnDockableControlBeforeToggleDockState( object sender, CancelablePaneEventArgs e )
        {
            if ( ! this.TransactionMgr.TryBeginTransaction( TransactionKind.BeforeToggleDockableControlDockState, "Toggle Pane Docked State" ) )
                return;

            this.SignalComponentModified(false);
        }

        /// <summary>
        /// Commits with the same TransactionKind used in the before-handler, then re-selects so
        /// selection-dependent UI sees the new layout.
        /// </summary>
        private void OnDockableControlAfterToggleDockState( object sender, PaneEventArgs e )
        {
            if ( ! this.TransactionMgr.TryCommitTransaction( TransactionKind.BeforeToggleDockableControlDockState ) )
                return;

            this.ReselectComponents();
        }

        private void OnBeforeClear( object sender, EventArgs e )
        {
            // Clears that happen while the manager is initializing its collections are ignored.
            // They are then not recorded as a user change.
            if ( this.DockManager == null || this.DockManager.IsInitializingCollections )
                return;

            if ( ! this.TransactionMgr.TryBeginTransaction( TransactionKind.ClearAll, "Clear Control Panes" ) )
                return;

            this.SignalComponentModified(false);
        }

        /// <summary>
        /// Reselection happens only when a ClearAll transaction was open and committed, which pairs
        /// this handler with OnBeforeClear.
        /// </summary>
        private void OnAfterClear( object sender, EventArgs e )
        {
            if ( ! this.TransactionMgr.TryCommitTransaction( TransactionKind.ClearAll ) )
                return;

            this.ReselectComponents();
        }

		/// <summary>
		/// We need to emulate the component changing and component changed even
		/// for control panes (dock controls) and also WindowDockArea and
		/// DockableWindows. This way the undo stack gets property filled and the 
		/// designer knows that it is dirty and needs to serialize changes.
		/// </summary>
		/// <param name="builtInControlsOnly"></param>
        private void SignalComponentModified(bool builtInControlsOnly)
        {
            // Notifications go out in a fixed order: the manager first, then its non-built-in
            // docking areas, then the non-built-in dockable windows with their child controls,
            // then the auto-hide control's children. Each changing/changed pair passes a null
            // member, so the whole component counts as changed. Each pair sits in its own try
            // block, so one failure does not stop the rest.
            IComponentChangeService componentChangeService = this.GetService( typeof( IComponentChangeService ) ) as IComponentChangeService;
            if ( componentChangeService == null )
                return;

			if ( this.DockManager == null )
				return;

            componentChangeService.OnComponentChanging( this.DockManager, null );
            componentChangeService.OnComponentChanged( this.DockManager, null, null, null );

			foreach (WindowDockingArea dockingArea in this.DockManager.WindowDockingAreas )
			{
				if (!this.DockManager.IsBuiltInPane(dockingArea))
				{
					try
					{
						// signal that a change in the dockingArea is about to happen.
						componentChangeService.OnComponentChanging(dockingArea, null);
			
						// signal that a change in the dockingArea has completed.
						componentChangeService.OnComponentChanged(dockingArea, null, null, null);
					}
					catch
					{}
				}
			}

            foreach ( DockableWindow pane in this.DockManager.DockableWindows )
            {
				if (!this.DockManager.IsBuiltInPane(pane))
				{
					foreach ( Control c in pane.Controls )
					{
						if ( ! this.DockManager.IsBuiltInPane( c ) )
						{
							// With builtInControlsOnly true, the loop stops at the first
							// non-built-in child, and built-in children are skipped anyway. As a
							// result, no child control of the window is notified, but the window
							// itself still is.
							if ( builtInControlsOnly )
								break;

							try
							{
								// signal that a change in the dockableWindowControl is about to happen.
								componentChangeService.OnComponentChanging(c, null);

								// signal that a change in the dockableWindowControl has completed.
								componentChangeService.OnComponentChanged(c, null, null, null);
							}
							catch
							{}
						}
					}

					try
					{
						// signal that a change in the dockableWindow is about to happen.
						componentChangeService.OnComponentChanging(pane, null);
		
						// signal that a change in the dockableWindow has completed.
						componentChangeService.OnComponentChanged(pane, null, null, null);
					}
					catch
					{}
				}
            }

            // This loop does not consult builtInControlsOnly. Non-built-in children of the
            // auto-hide control are notified in both modes.
            foreach ( Control c in this.DockManager.AutoHideControl.Controls )
            {
                if ( ! this.DockManager.IsBuiltInPane( c ) )
                {
                    try
                    {
                        // signal that a change in the dockableWindowControl is about to happen.
                        componentChangeService.OnComponentChanging(c, null);

                        // signal that a change in the dockableWindowControl has completed.
                        componentChangeService.OnComponentChanged(c, null, null, null);
                    }
                    catch
                    {}
                }
            }
		}
		/// <summary>
		/// Runs only when no tracked transaction is open; an open transaction already sent
		/// notifications when it began. It passes true, so the child controls of dockable windows
		/// are not notified.
		/// </summary>
		internal void OnControlPaneModified( DockableControlPane pane )
		{
			if (!this.TransactionMgr.IsInTransaction)
				this.SignalComponentModified( true );
		}

        /// <summary>
        /// Splitter drags get their own transaction kind, so the sizes recorded at its start can be
        /// restored as one undo step.
        /// </summary>
        private void OnBeforeSplittersDrag( object sender, CancelablePanesEventArgs e )
        {
            if ( ! this.TransactionMgr.TryBeginTransaction( TransactionKind.SplitterBarReposition, "Splitter Bar Reposition" ) )
                return;

            this.SignalComponentModified(false);
        }

        private void OnAfterSplitterDrag( object sender, PanesEventArgs e )
        {
            // The commit result is ignored and no reselection follows, unlike the other
            // after-handlers.
            this.TransactionMgr.TryCommitTransaction( TransactionKind.SplitterBarReposition );
        }
        #endregion Transactions

        #region Selection

        private void HookSelectionListeners()
        {
            // Without a selection service, nothing is hooked, and UnhookSelectionListeners is
            // likewise a no-op.
            ISelectionService selectionService = this.GetService( typeof( ISelectionService ) ) as ISelectionService;
            if ( selectionService != null )
            {
                selectionService.SelectionChanging += new EventHandler( this.OnSelectionChanging );
                selectionService.SelectionChanged += new EventHandler( this.OnSelectionChanged );
            }
        }

        private void UnhookSelectionListeners()
        {
            ISelectionService selectionService = this.GetService( typeof( ISelectionService ) ) as ISelectionService;
            if ( selectionService != null )
            {
                selectionService.SelectionChanging -= new EventHandler( this.OnSelectionChanging );
                selectionService.SelectionChanged -= new EventHandler( this.OnSelectionChanged );
            }
        }

        /// <summary>
        /// Each selection change does three things. It copies the selected tab into the tab groups,
        /// closes an open flyout when focus moved outside it, and refreshes the dock-controls verb.
        /// Removing the verb before adding it keeps it listed once in the menu service.
        /// </summary>
        private void OnSelectionChanged( object sender, EventArgs args )
        {
            if ( this.DockManager.IsUnhooking )
                return;

            // when the selection changes update the context menu state
            if ( this.DockManager != null )
            {
                // We need to do this so that the activation of the selected
				// tab group becomes the default so that when the application
				// is run, the appropriate tab is selected
				this.DockManager.SyncTabGroupsWithSelectedTab();

				this.RevertFlyoutStateIfFocusIsNotInFlyout();
			}

			IMenuCommandService menuService = this.GetService( typeof( IMenuCommandService ) ) as IMenuCommandService;
			if ( menuService != null )
			{
				menuService.RemoveVerb( designerVerbDockControls );
				menuService.AddVerb( designerVerbDockControls );
			}

			this.UpdateDockControlsVerb();
		}

        /// <summary>
        /// Classifies the selection to set the verb. Non-controls, the root component or a
        /// Fill-docked control outside the control panes hide it. Any existing pane makes it
        /// Checked, so it undocks, and it is enabled only when no plain control is also selected.
        /// Only plain controls make it unchecked, so it docks, and enabled. Example: two panes give
        /// checked and enabled; one pane plus one button gives checked but disabled.
        /// </summary>
        internal void UpdateDockControlsVerb()
        {
			if (this.designerVerbDockControls == null)
				return;

			if ( this.DockManager == null || this.DockManager.IsUnhooking || this.DockManager.IsDisposing )
			{
				this.designerVerbDockControls.Enabled = false;
				return;
			}

			ISelectionService selectionService = this.GetService( typeof( ISelectionService ) ) as ISelectionService;

			if ( selectionService == null )
			{
				this.designerVerbDockControls.Enabled = false;
				return;
			}

			ICollection selected = selectionService.GetSelectedComponents();
			if ( selected == null || selected.Count == 0 )
			{
				this.designerVerbDockControls.Enabled = false;
				return;
			}

			IDesignerHost host = this.DesignerHost;
			// The root component is read only when a host exists. A null host leaves baseObject
			// null, so no control can match it.
			IComponent baseObject = host == null ? null : this.DesignerHost.RootComponent;

			bool hasDockableControlPane = false;
			bool hasFloatableControl = false;
			bool hasNonControls = false;
			bool hasBaseObject = false;
			bool isDocumentDockArea = false;
			foreach ( object o in selected )
			{
				Control c = o as Control;
				if ( null == c )
					hasNonControls = true;
				else
				{
					if ( c == baseObject )
						hasBaseObject = true;

					if ( this.DockManager.ControlPanes.Contains( c ) )
						hasDockableControlPane = true;
					else
					{
						if ( c.Dock == DockStyle.Fill )
							isDocumentDockArea = true;
							          					
						hasFloatableControl = true;
					}
				}
			}

			if ( hasNonControls || hasBaseObject || isDocumentDockArea )
			{
				this.designerVerbDockControls.Enabled = false;
				this.designerVerbDockControls.Checked = false;
				this.designerVerbDockControls.Visible = false;
			}
			else if ( hasDockableControlPane )
			{
				this.designerVerbDockControls.Checked = true;
				this.designerVerbDockControls.Enabled = !hasFloatableControl;
				this.designerVerbDockControls.Visible = true;
			}
			else if ( hasFloatableControl )
			{
				this.designerVerbDockControls.Checked = false;
				this.designerVerbDockControls.Enabled = !hasDockableControlPane;
				this.designerVerbDockControls.Visible = true;
			}
        }

        /// <summary>
        /// If any selected control lies inside the flyout pane's container, at any depth, the
        /// flyout stays open. In every other case, including a missing selection service or
        /// container, RevertPopup(true) is called.
        /// </summary>
        private void RevertFlyoutStateIfFocusIsNotInFlyout()
        {
			if ( this.DockManager == null || this.DockManager.FlyoutPane == null )
				return;

			Control bundleControl = this.DockManager.FlyoutPane.Container;

			ISelectionService selectionService = this.GetService( typeof( ISelectionService ) ) as ISelectionService;

			if ( selectionService != null && bundleControl != null)
			{
				ICollection nc = selectionService.GetSelectedComponents();

				if ( nc != null )
				{
					foreach ( object obj in nc )
					{
						if ( ControlIsChildOf( bundleControl, obj as Control ) )
							return;
					}
				}
			}

			this.DockManager.RevertPopup( true );
        }

		/// <summary>
		/// Walks up from child through its Parent chain and asks whether parent contains each
		/// control on the way. It returns false for null, and the recursion ends at a control
		/// without a parent. The container itself is not counted as its own child, because
		/// Control.Contains returns false for the control itself.
		/// </summary>
		private bool ControlIsChildOf( Control parent, Control child )
		{
			if ( child == null )
				return false;

			if ( parent.Contains( child ) )
				return true;

			return this.ControlIsChildOf( parent, child.Parent );
		}

        /// <summary>
        /// Internal docking containers must never stay selected. If any of the five container types
        /// is in the selection, they are all stripped out. If nothing remains, the dock manager
        /// itself is selected. Example: {DockableWindow, Button} becomes {Button}, and
        /// {WindowDockingArea} becomes {dock manager}.
        /// </summary>
        private void OnSelectionChanging( object sender, EventArgs args )
        {
            if ( this.DockManager.IsUnhooking )
                return;

            // if the hostControl is null, just ignore this since I won't be able
            // to perform any calculations.
            if ( this.DockManager.HostControl == null )
                return;

            ISelectionService selectionService = this.GetService( typeof( ISelectionService ) ) as ISelectionService;

            ICollection selectedComponents = selectionService.GetSelectedComponents();

            if ( selectedComponents == null )
                return;

            bool hasInvalidSelection = false;

            foreach ( object selectedComponent in selectedComponents )
            {
				if ( selectedComponent is UnpinnedTabArea || selectedComponent is AutoHideControl || selectedComponent is DockableWindow || selectedComponent is WindowDockingArea || selectedComponent is FloatingWindowContainer )
                {
                    hasInvalidSelection = true;
                    break;
                }
            }

            if ( ! hasInvalidSelection )
                return;

            {
                ArrayList selection = new ArrayList( selectedComponents );
                // Walking backwards lets RemoveAt drop items without shifting the indexes that are
                // still to be visited.
                for ( int i = selection.Count - 1; i >= 0 ; i-- )
                {
                    if ( selection[ i ] is UnpinnedTabArea || selection[ i ] is AutoHideControl || selection[ i ] is DockableWindow || selection[ i ] is WindowDockingArea || selection[ i ] is FloatingWindowContainer )
                        selection.RemoveAt( i );
                }

                if ( selection.Count == 0 )
                    selection.Add( this.DockManager );

                selectionService.SetSelectedComponents( selection, SelectionTypes.Replace );
            }

        }

        /// <summary>
        /// Clears the selection and then restores it, so selection-changed listeners run again and
        /// pick up layout changes, OnSelectionChanged here included. An empty or missing selection
        /// is left alone.
        /// </summary>
        internal void ReselectComponents()
        {
            ISelectionService selectionService = this.GetService( typeof( ISelectionService ) ) as ISelectionService;

            ICollection selectedObjects = null;
            if ( selectionService == null )
                return;

            selectedObjects = selectionService.GetSelectedComponents();
            if ( selectedObjects != null && selectedObjects.Count > 0 )
            {
                selectionService.SetSelectedComponents( new object[0], SelectionTypes.Replace );
                selectionService.SetSelectedComponents( selectedObjects, SelectionTypes.Replace );
            }
        }
		#endregion Selection

		#region Components Changed Listeners

		/// <summary>
		/// These four subscriptions cover the dock manager and its built-in containers.
		/// UnhookComponentChangingListeners removes the same four.
		/// </summary>
		private void HookIntoRootCompChanges( )
		{
			IComponentChangeService componentChangeService = this.GetService( typeof( IComponentChangeService ) ) as IComponentChangeService;

			if ( componentChangeService != null )
			{
				componentChangeService.ComponentRemoving += new ComponentEventHandler( this.OnComponentRemoving );
				componentChangeService.ComponentRemoved += new ComponentEventHandler( this.OnComponentRemoved );
				componentChangeService.ComponentRename += new ComponentRenameEventHandler( this.OnComponentRename );
				componentChangeService.ComponentChanged += new ComponentChangedEventHandler( this.OnComponentChanged );
			}
		}

		private void UnhookComponentChangingListeners()
		{
			// remove local references and event handlers
			IComponentChangeService componentChangeService = this.GetService( typeof( IComponentChangeService ) ) as IComponentChangeService;
			if ( componentChangeService != null )
			{
				componentChangeService.ComponentRemoving -= new ComponentEventHandler( this.OnComponentRemoving );
				componentChangeService.ComponentRemoved -= new ComponentEventHandler( this.OnComponentRemoved );
				componentChangeService.ComponentRename -= new ComponentRenameEventHandler( this.OnComponentRename );
				componentChangeService.ComponentChanged -= new ComponentChangedEventHandler( this.OnComponentChanged );
			}
		}

		/// <summary>
		/// When the manager's Modifiers property changes, the new value is copied to every docking
		/// area, dockable window, unpinned tab area and the auto-hide control. The built-in
		/// containers then serialize with the same modifier as the manager. Changes to any other
		/// member are ignored.
		/// </summary>
		private void OnComponentChanged( object sender, ComponentChangedEventArgs e )
		{
			// keep the modifiers of the built-in controls in sync with the dock manager
			if ( e.Component == this.DockManager && e.Member != null && e.Member.Name == "Modifiers" )
			{
				PropertyDescriptorCollection properties = TypeDescriptor.GetProperties( this.DockManager );
				PropertyDescriptor modifiersProperty = properties[ "Modifiers" ];

				foreach ( WindowDockingArea dockingArea in this.DockManager.WindowDockingAreas )
					modifiersProperty.SetValue( dockingArea, e.NewValue );

				foreach ( DockableWindow pane in this.DockManager.DockableWindows )
					modifiersProperty.SetValue( pane, e.NewValue );

				foreach ( UnpinnedTabArea tabArea in this.DockManager.UnpinnedTabAreas )
					modifiersProperty.SetValue( tabArea, e.NewValue );

				modifiersProperty.SetValue( this.DockManager.AutoHideControl, e.NewValue );
			}
		}

        /// <summary>
        /// Created on first use with room for four entries. The list is cleared after every
        /// deferred removal step, so it is reused across removals.
        /// </summary>
        private ArrayList ControlPanesToRemove
        {
            get
            {
                if ( this._tempControlPanesToRemove == null )
                    this._tempControlPanesToRemove = new ArrayList( 4 );

                return this._tempControlPanesToRemove;
            }
        }
        /// <summary>
        /// This handler covers three cases. Removing the manager detaches it from the form by
        /// clearing HostControl. Removing a docking area or dockable window passes each live child
        /// to RemoveControl with the host control as target, along with the grandchildren of nested
        /// dockable windows. Removing the control of a pane signals a modification and pins the
        /// pane if it is unpinned; the search stops at the first matching pane.
        /// </summary>
        private void OnComponentRemoving( object sender, ComponentEventArgs ce )
        {
            if ( this.DockManager.IsUnhooking )
                return;

            // if the component being removed is our ultra dock manager, 
            // then simply set the HostControl property to null.
            if ( ce.Component == this.DockManager )
            {
                this.DockManager.HostControl = null;
                return;
            }

            if ( ce.Component is WindowDockingArea || ce.Component is DockableWindow )
            {
                Control ctl = (Control)ce.Component;

                foreach ( Control child in ctl.Controls )
                {
                    if ( child != null )
                    {
						// remove the controls of a nested dockable window as well
						if ( child is DockableWindow )
						{
							foreach ( Control grandchild in child.Controls )
							{
								if ( grandchild != null && !grandchild.Disposing && !grandchild.IsDisposed )
									this.DockManager.RemoveControl( grandchild, this.DockManager.HostControl );
							}
						}

						if ( !child.Disposing && !child.IsDisposed )
							this.DockManager.RemoveControl( child, this.DockManager.HostControl );
                    }
                }
            }
            else
            {
                foreach ( DockableControlPane pane in this.DockManager.ControlPanes )
                {
                    if ( pane.Control == ce.Component )
                    {
                        SignalComponentModified(false);
                        if ( pane.IsUnpinned )
                            pane.Pin();

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// The pane is only collected here, not removed at once. If the host is inside a
        /// transaction, the removal waits for TransactionClosing, and the flag keeps that
        /// subscription single. Otherwise it runs immediately.
        /// </summary>
        private void OnComponentRemoved( object sender, ComponentEventArgs ce )
        {
            if ( this.DockManager.IsUnhooking )
                return;

            if ( this.DockManager.IsDisposing )
                return;

            // copy the ControlPanes we need to remove to a temporary list
            foreach ( DockableControlPane pane in this.DockManager.ControlPanes )
            {
                if ( pane.Control == ce.Component )
                {
                    this.ControlPanesToRemove.Add( pane );
                    break;
                }
            }

            // if a transaction is open, wait until it closes before removing them.
            if ( this.ControlPanesToRemove.Count > 0 && ! this._tempAddedToControlPanes )
            {
                IDesignerHost host = this.DesignerHost;
                if ( host != null && host.InTransaction )
                {
                    host.TransactionClosing += new DesignerTransactionCloseEventHandler( this.OnTransactionClosingRemoveControlPane );
                    this._tempAddedToControlPanes = true;
                }
                else
                    this.OnTransactionClosingRemoveControlPane();
            }
        }

        /// <summary>
        /// One-shot handler. It detaches itself, processes the pending panes and resets the flag so
        /// the next removal can subscribe again. Then it re-selects, because the layout has
        /// changed.
        /// </summary>
        private void OnTransactionClosingRemoveControlPane( object sender, DesignerTransactionCloseEventArgs e )
        {
            IDesignerHost host = this.DesignerHost;
            if ( host != null )
                host.TransactionClosing -= new DesignerTransactionCloseEventHandler( this.OnTransactionClosingRemoveControlPane );

            this.OnTransactionClosingRemoveControlPane();
            this._tempAddedToControlPanes = false;
            this.ReselectComponents();
        }

        /// <summary>
        /// A pending pane is removed only if its control is null, disposing or without a parent
        /// when this runs. A pane whose control still has a parent stays in ControlPanes. Either
        /// way, the list is emptied and the layout refreshed.
        /// </summary>
        private void OnTransactionClosingRemoveControlPane()
        {
            // process our temporary list of DockableControlPanes to be removed
            // and remove them permanently
            foreach ( DockableControlPane pane in this.ControlPanesToRemove )
            {
                if ( pane.Control == null || pane.Control.Disposing || pane.Control.Parent == null )
                    this.DockManager.ControlPanes.Remove( pane );
            }

            this.ControlPanesToRemove.Clear();
            this.DockManager.RefreshLayout();
        }

		/// <summary>
		/// When the form's root control is renamed, the site names of the four side docking areas
		/// and the auto-hide control are reset from the manager's naming methods, so they follow
		/// the new root name. The casts assume each of these components is sited.
		/// </summary>
		private void OnComponentRename( object sender, ComponentRenameEventArgs e )
		{
			if ( e.Component == this.DockManager.HostControl )
			{
				( ( Component ) this.DockManager.GetDockControlPane( DockedSide.Left ) ).Site.Name = this.DockManager.GetDockAreaSiteName( DockedSide.Left );
				( ( Component ) this.DockManager.GetDockControlPane( DockedSide.Right ) ).Site.Name = this.DockManager.GetDockAreaSiteName( DockedSide.Right );
				( ( Component ) this.DockManager.GetDockControlPane( DockedSide.Top ) ).Site.Name = this.DockManager.GetDockAreaSiteName( DockedSide.Top );
				( ( Component ) this.DockManager.GetDockControlPane( DockedSide.Bottom ) ).Site.Name = this.DockManager.GetDockAreaSiteName( DockedSide.Bottom );
				( ( Component ) this.DockManager.AutoHideControl ).Site.Name = this.DockManager.GetAutoHideControlSiteName();
			}
		}
		#endregion

		#region Activate/Deactivate

		/// <summary>
		/// Only host activation is hooked here. The key hook itself is attached and detached by the
		/// activation handlers and the load-time setup.
		/// </summary>
		private void SetupKeyHook()
		{
			IDesignerHost designerHost = this.DesignerHost;
			if ( designerHost != null )
			{
				designerHost.Activated += new EventHandler(OnDesignerHostActivate);
				designerHost.Deactivated += new EventHandler(OnDesignerHostDeactivate);
			}
		}

		private void RemoveKeyHook()
		{
			IDesignerHost designerHost = this.DesignerHost;
			if ( designerHost != null )
			{
				designerHost.Activated -= new EventHandler(OnDesignerHostActivate);
				designerHost.Deactivated -= new EventHandler(OnDesignerHostDeactivate);
			}
		}

		/// <summary>
		/// On activation, region notifications resume and key forwarding starts; on deactivation,
		/// both stop.
		/// </summary>
		private void OnDesignerHostActivate(object sender, EventArgs e)
		{
			this.DockManager.ActivateRegionNotify();
			this.HookKeyHook();
		}

		private void OnDesignerHostDeactivate(object sender, EventArgs e)
		{
			this.DockManager.DeactivateRegionNotify();
			this.UnhookKeyHook();
		}

		/// <summary>
		/// Only window activation changes are considered. When the dialog owner window is
		/// deactivated, key forwarding stops. When it is activated, forwarding resumes only if this
		/// designer host is the active designer, so of several open designers only the active one
		/// handles keys during drags.
		/// </summary>
		private void OnActivationChanged(object sender, DropDownManager.ActivationChangedEventArgs e)
		{
			if (e.Type != DropDownManager.ActivationChangeType.Activate)
				return;

			if (this.parentHwnd == e.HwndDeactivated)
			{
				this.DockManager.DeactivateRegionNotify();
				this.UnhookKeyHook();
				return;
			}
			else if (this.parentHwnd == e.HwndActivated)
			{
				IDesignerHost designerHost = this.DesignerHost;
				IDesignerEventService designerEventService = this.GetService( typeof( IDesignerEventService ) ) as IDesignerEventService;
				if ( designerHost != null && designerEventService != null && designerEventService.ActiveDesigner == designerHost )
				{
					this.DockManager.ActivateRegionNotify();
					this.HookKeyHook();
				}
			}
		}
		#endregion
		
		#region Verb Handlers

		/// <summary>
		/// Prefers the UI service so the dialog gets the designer's owner window. Without the
		/// service, the form is shown modally with no explicit owner.
		/// </summary>
		private DialogResult ShowForm( Form form )
		{
			IUIService iuiService = this.GetService( typeof( IUIService ) ) as IUIService;
			if ( null != iuiService )
				return iuiService.ShowDialog( form );
			else
				return form.ShowDialog();
		}

		private void OnLoadSave(object sender, EventArgs e)
		{
			if (this.Inherited)
				return;

			using ( LoadSaveDialog dlg = new LoadSaveDialog ( this.DockManager ) )
				this.ShowForm( dlg );
		}

		private void OnDesignerVerbShowAll(object sender, EventArgs e)
		{
			this.DockManager.ShowAll();
		}
		/// <summary>
		/// Recomputes the verb state first, because the selection may have changed since the menu
		/// was shown. A checked verb undocks the selected panes after a Yes/No confirmation. An
		/// unchecked verb docks them through DockControlsForm inside a transaction that is
		/// committed on OK and cancelled otherwise. Both routes end by clearing and restoring the
		/// selection.
		/// </summary>
		private void DockControlsVerb(object sender, EventArgs e)
		{
            this.UpdateDockControlsVerb();
            if (!this.designerVerbDockControls.Enabled)
                return;

			ISelectionService selectionService = this.GetService( typeof( ISelectionService ) ) as ISelectionService;

			if ( null == selectionService || null == this.DockManager )
				return;

			
			ICollection selection = selectionService.GetSelectedComponents();

			if ( this.designerVerbDockControls.Checked )
			{
				IUIService uiService = this.GetService( typeof( IUIService ) ) as IUIService;
				IWin32Window dialogOwnerWindow = null == uiService ? null : uiService.GetDialogOwnerWindow();

				string message = Shared.ResourceStrings.GetString("DesignerUndockSelectedControlsMessage");
				string title = Shared.ResourceStrings.GetString("DesignerDockControlsSelectedMessageTitle");

				DialogResult result = System.Windows.Forms.MessageBox.Show(dialogOwnerWindow, message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question);

				// if they didn't say Yes, then leave - don't do anything
				if (result != DialogResult.Yes)
					return; 

				// If TryBeginTransaction returns false, the panes are still removed, just without
				// change notifications. The commit is attempted either way.
				if ( this.TransactionMgr.TryBeginTransaction( TransactionKind.VerbUndockControls, "Undocking Selected Controls" ) )
					this.SignalComponentModified(false);

				foreach ( object selectedControl in selection)
				{
					Control c = selectedControl as Control;
					if (c != null)
						this.DockManager.ControlPanes.Remove( c );
				}

				this.DockManager.RefreshLayout();

				this.TransactionMgr.TryCommitTransaction( TransactionKind.VerbUndockControls );
			}
			else
			{
				DockControlsForm dlg = new DockControlsForm (this.DockManager, selection);

				if ( this.TransactionMgr.TryBeginTransaction( TransactionKind.VerbDockControls, "Create New DockArea" ) )
					this.SignalComponentModified(false);

				// Each selected control is signalled as changed before the dialog opens. The
				// transaction thereby captures the controls' state before DockControlsForm alters
				// it, and cancelling can restore it.
				IComponentChangeService componentChangeService = this.GetService( typeof( IComponentChangeService ) ) as IComponentChangeService;
				if ( null != componentChangeService )
				{
					foreach ( object selectedObject in selection )
					{
						Control c = selectedObject as Control;
						if ( c != null )
						{
							componentChangeService.OnComponentChanging( selectedObject, null );
							componentChangeService.OnComponentChanged( selectedObject, null, null, null );
						}
					}
				}

				// only commit the changes if the user hits OK, otherwise rollback
				if ( DialogResult.OK == this.ShowForm( dlg ) )
					this.TransactionMgr.TryCommitTransaction( TransactionKind.VerbDockControls );
				else
					this.TransactionMgr.TryCancelTransaction( TransactionKind.VerbDockControls );
				dlg.Dispose();
			}

			// reselect the components
			ISelectionService ss = selectionService;
            ss.SetSelectedComponents( new object[0], SelectionTypes.Replace );
			selectionService.SetSelectedComponents( selection, SelectionTypes.Replace );
		}

        private void OnDesignerVerbQuickHelp( object sender, EventArgs e )
        {
            this.OnDesignerVerbQuickHelp( false );
        }

        /// <summary>
        /// Passing true, as OnSetComponentDefaults does, shows the dialog only when the registry
        /// flag is set. Passing false, from the verb, always shows it. In both cases the dialog's
        /// ShowDialogOnNextCreate choice is written back to the registry afterwards.
        /// </summary>
        private void OnDesignerVerbQuickHelp( bool onlyIfCurrentUserSpecifies )
        {
            bool showDlg = this.ShouldShowDialog;
            if ( onlyIfCurrentUserSpecifies && !showDlg )
                return;

            using ( QuickHelpForm dlg = new QuickHelpForm() )
            {
                dlg.ShowDialogOnNextCreate = showDlg;
                this.ShowForm( dlg );
                this.ShouldShowDialog = dlg.ShowDialogOnNextCreate;
            }
        }

        /// <summary>
        /// The getter has three outcomes. A missing key is created through the setter with value 1
        /// and yields true, which makes the dialog appear the first time. A stored nonzero value
        /// yields true and 0 yields false. Any exception, such as a value that is not an int,
        /// yields false. The setter stores 1 or 0 as the key's default value and lets exceptions
        /// propagate.
        /// </summary>
        private bool ShouldShowDialog
        {
            get
            {
                RegistryKey currentUserKey = Registry.CurrentUser;
                RegistryKey infragisticsUltraWinise = null;
                try
                {
                    infragisticsUltraWinise = currentUserKey.OpenSubKey( HKEY_CURRENTUSER_QuickHelp_KeyName );
                    if ( null == infragisticsUltraWinise )
                    {
                        this.ShouldShowDialog = true;
                        return true;
                    }

                    int iShowDialog = (int)infragisticsUltraWinise.GetValue( null );
                    return iShowDialog != 0;
                }
                catch
                {
                    return false;
                }
                finally
                {
                    if ( null != infragisticsUltraWinise )
                        infragisticsUltraWinise.Close();

                    if ( null != currentUserKey )
                        currentUserKey.Close();
                }
            }
            set
            {
                RegistryKey currentUserKey = Registry.CurrentUser;
                RegistryKey infragisticsUltraWinise = null;
                try
                {
                    infragisticsUltraWinise = currentUserKey.CreateSubKey( HKEY_CURRENTUSER_QuickHelp_KeyName );
                    int b = value ? 1 : 0;
                    infragisticsUltraWinise.SetValue( null, b );
                }
                finally
                {
                    if ( null != infragisticsUltraWinise )
                        infragisticsUltraWinise.Close();

                    if ( null != currentUserKey )
                        currentUserKey.Close();
                }
            }
        }
        #endregion // Verb Handlers

        #region OnDesignerVerbHideFloatingWindows

        /// <summary>
        /// Toggles HideFloatingWindowsAtDesignTime and mirrors the new value into the verb's check
        /// mark. When the sender is not a DesignerVerb, only the property flips.
        /// </summary>
        private void OnDesignerVerbHideFloatingWindows(object sender, EventArgs e)
        {
            DesignerVerb dv = sender as DesignerVerb;

            this.DockManager.HideFloatingWindowsAtDesignTime = !this.DockManager.HideFloatingWindowsAtDesignTime;

            if (null != dv)
                dv.Checked = this.DockManager.HideFloatingWindowsAtDesignTime;
        }
        #endregion // OnDesignerVerbHideFloatingWindows

        #region Unhooking from the Key Hook

        /// <summary>
        /// Keys are forwarded only for hook code 0, and only while the drag manager reports a drag
        /// in progress. KEYDOWN goes to OnKeyDown, and every other event type goes to OnKeyUp.
        /// </summary>
        private void OnKeyHook( Object sender, KeyHookArgs e )
        {
            if ( e.HookCode != 0 )
                return;

			if (this.DockManager == null)
				return;

			if (this.DockManager.DragManager == null || !this.DockManager.DragManager.IsDragging)
				return;

			if (e.EventType == KeyHookSource.KeyHookEvent.KEYDOWN)
				this.DockManager.DragManager.OnKeyDown(e);
			else
				this.DockManager.DragManager.OnKeyUp(e);
        }

        /// <summary>
        /// KeyHookSource.KeyHook is static, so a handler left attached would keep this designer
        /// reachable. The flag keeps this subscription single, and UnhookKeyHook removes it.
        /// </summary>
        private void HookKeyHook()
        {
            if ( this.m_bIsActive )
                return;

            this.m_bIsActive = true;
            KeyHookSource.KeyHook += new KeyHookHandler( this.OnKeyHook );
        }

        private void UnhookKeyHook()
        {
            if ( ! this.m_bIsActive )
                return;

            this.m_bIsActive = false;
            KeyHookSource.KeyHook -= new KeyHookHandler( this.OnKeyHook );
        }
        #endregion Unhooking from the Key Hook

		#region IServiceProvider Members

		/// <summary>
		/// The explicit interface implementation forwards to the designer's own GetService, so
		/// callers holding an IServiceProvider reach the same services as the designer.
		/// </summary>
		object IServiceProvider.GetService(Type serviceType)
		{
			return this.GetService(serviceType);
		}

		#endregion
	}
}
