/*
 * Hosts a user control inside a dock window for one pane, tracking its pin state, fly-out size and
 * its bounds before docking, and keeps a keyed collection of such panes tied to a single dock
 * manager. A pane is wired through InitControl, which the collection calls from AttachManager or
 * AddImpl, and through the Container setter. SynchronizeControl reparents the control into the
 * window only once the control, the manager and the container all exist. DetachControl returns the
 * control to its earlier parent and restores its earlier bounds. After deserialization only the
 * control's name is known, and the Control getter resolves it lazily through the manager. When the
 * collection saves itself, and when it is enumerated in design mode, panes that have a parent are
 * skipped.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win.UltraWinDock.Design;
using Infragistics.Win;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Drawing;




namespace Infragistics.Win.UltraWinDock
{
	#region DockableControlPane Class

	/// <summary>
	/// Interacts with a <see cref="DockableControlPane"/>
	/// </summary>
	[Serializable()]
	public class DockableControlPane : DockablePaneBase, ISerializable
	{
		#region Constants
		private const bool SUPPORTS_STREAMING = true;
		#endregion

		#region Static members

		/// <summary>
		/// Empty size means "no fly-out size set". ShouldSerializeFlyoutSize compares against this
		/// value, so an empty size is never written out.
		/// </summary>
		private static readonly Size DEF_FLYOUTSIZE = Size.Empty;		

		#endregion

		#region Private members

		/// <summary>
		/// The dock window that hosts the control. It is assigned only through Container, which
		/// also hooks the window's Enter and Leave events.
		/// </summary>
		private DockableWindow	window = null;

		/// <summary>
		/// May stay null while controlName holds a name. The Control getter then resolves the
		/// control by that name once a manager is present.
		/// </summary>
		private System.Windows.Forms.Control control = null;
		private Size				flyoutSize = DEF_FLYOUTSIZE;
		/// <summary>
		/// Captured whenever a control is assigned. DetachControl restores it, unless it is
		/// Rectangle.Empty.
		/// </summary>
		private Rectangle			originalControlBounds = Rectangle.Empty;
		/// <summary>
		/// Defaults to true, matching the DefaultValue attribute. GetObjectData writes the flag
		/// only when it is false.
		/// </summary>
		private bool				pinned = true;
		private string				controlName = null;

		/// <summary>
		/// The handler delegates are created once and cached, so the same instance is used for both
		/// += and -=, and removal matches the earlier subscription.
		/// </summary>
		private EventHandler				containerEnterHandler	= null;

		private EventHandler				containerLeaveHandler	= null;

		private EventHandler				controlFocusChangeHandler = null;


		/// <summary>
		/// Set by the window's Enter event and cleared by its Leave event.
		/// </summary>
		private bool enteredContainer = false;

		/// <summary>
		/// The control's parent before it was moved into a dock control. DetachControl moves the
		/// control back here, or to the manager's host control when this is null.
		/// </summary>
		private System.Windows.Forms.Control originalControlParent = null;


		#endregion

		#region Constructor
		

		
		/// <summary>
		/// Constructor used when copying pane
		/// </summary>
		/// <param name="internalId"></param>
		/// <param name="floatingParentId"></param>
		/// <param name="floatingIndex"></param>
		/// <param name="dockedParentId"></param>
		/// <param name="dockedIndex"></param>
		public DockableControlPane( System.Guid internalId, System.Guid floatingParentId, int floatingIndex, System.Guid dockedParentId, int dockedIndex ): base( internalId, floatingParentId, floatingIndex, dockedParentId, dockedIndex )
		{			
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public DockableControlPane()
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="control"></param>
		public DockableControlPane( System.Windows.Forms.Control control ) : this( string.Empty, control )
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="key"></param>
		public DockableControlPane( string key ) : base( key )
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="key"></param>
		/// <param name="control"></param>
		public DockableControlPane( string key, System.Windows.Forms.Control control ) : this( key, string.Empty, control )
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="key"></param>
		/// <param name="text"></param>
		public DockableControlPane( string key, string text ) : base( key, text )
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="key"></param>
		/// <param name="text"></param>
		/// <param name="control"></param>
		public DockableControlPane( string key, string text, System.Windows.Forms.Control control ) : base( key, text )
		{
			// The name and bounds are captured as well, so the control can be found again by name
			// and restored to its place when detached.
			this.control = control;

			if ( control != null )
			{
				this.controlName = control.Name;
				this.originalControlBounds = control.Bounds;
			}
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected DockableControlPane( SerializationInfo info, StreamingContext context ) : base( info, context )
		{
			// Every field is reset to its default before the entries are read. Entries that are
			// missing keep these defaults, and entries with unknown names are ignored. The control
			// itself is never deserialized; only its name is.
			this.window = null;

			this.control = null;
			this.flyoutSize = DEF_FLYOUTSIZE;
			this.originalControlBounds = Rectangle.Empty;
			this.pinned = true;
			this.controlName = null;
			this.containerEnterHandler = null;
			this.containerLeaveHandler = null;
			this.controlFocusChangeHandler = null;
			this.enteredContainer = false;
			this.originalControlParent = null;

			foreach ( SerializationEntry entry in info )
			{
				switch ( entry.Name )
				{
					case "ControlName":
						this.controlName = ( string ) Utils.DeserializeProperty( entry, typeof( string ), this.controlName );
						break;
					case "FlyoutSize":
						this.flyoutSize = ( Size ) Utils.DeserializeProperty( entry, typeof( Size ), this.flyoutSize );
						break;
					case "OriginalControlBounds":
						this.originalControlBounds =
							( Rectangle ) Utils.DeserializeProperty( entry, typeof( Rectangle ), this.originalControlBounds );
						break;
					case "Pinned":
						this.pinned = ( bool ) Utils.DeserializeProperty( entry, typeof( bool ), this.pinned );
						break;
				}
			}
		}


		#endregion

		#region Public Properties

		#region Control
		/// <summary>
		/// Returns/sets the Control that will be docked inside the DockableWindow.
		/// </summary>
		[LocalizedDescription("LD_DockableControlPane_P_Control")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(null)]
		[TypeConverter(typeof(ControlPaneControlConverter))]
		[MergableProperty(false)]
		public System.Windows.Forms.Control Control
		{
			get
			{
				// Lazy resolution: when only a name is known and a manager is attached, the
				// control is looked up by that name. Once it is found, the name is re-read from
				// the control and SynchronizeControl moves the control into the window.
				if ( this.control == null && this.controlName != null && this.Manager != null )
				{
					this.control = this.Manager.GetControl( this.controlName, false );

					if ( this.control != null )
					{
						controlName = this.control.Name;

						this.SynchronizeControl();
					}
				}

				return this.control;
			}
			set
			{
				// Assigning the same reference returns early, so the control is not detached and
				// reparented needlessly.
				if ( this.control == value )
					return;

				// The flag is raised only when a control is being assigned and the flag is not
				// already set, so only this call lowers it again. A flag that a caller set earlier
				// stays untouched.
				bool isRepositioning = value != null && !this.IsBeingRepositioned;

				if ( isRepositioning )
					this.IsBeingRepositioned = true;

				// disconnect control 
				this.DetachControl();

				this.control = value;

				if ( null != value )
				{
					this.controlName = value.Name;
					this.originalControlBounds = value.Bounds;
				}
				else
				{
					// Clearing the name as well as the bounds makes
					// ShouldSerializeOriginalControlBounds return false for a pane with no
					// control.
					this.controlName = null;
					this.originalControlBounds = Rectangle.Empty;
				}

				if ( isRepositioning )
					this.IsBeingRepositioned = false;

				// attach new control
				this.SynchronizeControl(  );

				// This id is neither Closed nor Pinned, so the override passes it straight on to
				// the base handling.
				this.PropertyChanged( PropertyIds.Control );
			}
		}
		#endregion // Control,
		
		#region IsActive

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public override bool IsActive
		{
			get
			{
				// Reading Control here can trigger the lazy lookup by name. A control that is
				// being disposed, or a missing manager, always counts as inactive.
				if ( this.Control == null || this.Control.Disposing || this.Manager == null )
					return false;

				return this.Manager.IsPaneActive( this );

			}
		}
		#endregion // IsActive

		#region IsUnpinned

		internal protected override bool IsUnpinned
		{
			get
			{
				return !this.Pinned;
			}
		}
		#endregion // IsUnpinned

		#region IsVisible

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public override bool IsVisible
		{
			get
			{
				// Example: a pinned, docked pane with a parent and a dock area returns true. The
				// same pane unpinned returns false, because a docked unpinned pane shows only as a
				// fly-out.
				if ( this.Manager == null ||
					this.Closed ||
					this.IsAncestorClosed ||
					this.DockAreaPane == null )
					return false;

				if ( this.Parent == null )
					return false;

				if ( this.DockedState == DockedState.Docked && this.IsUnpinned )
					return false;

				return true;
			}
		}
		
		#endregion // IsVisible

		#region FlyoutSize

		/// <summary>
		/// Gets/sets the size used when a pane is flying out.
		/// </summary>
		/// <remarks>
		/// <p class="body">A value of <see cref="Size.Empty"/> is used for the flyout size when the flyout size is not otherwise specified.</p>
		/// </remarks>
		[LocalizedDescription("LD_DockableControlPane_P_FlyoutSize")]
		[LocalizedCategory("LC_Appearance")]
		public Size FlyoutSize
		{
			get
			{
				return this.flyoutSize;
			}
			set
			{
				this.flyoutSize = value;
			}
		}

		/// <summary>
		/// Determines if the <see cref="FlyoutSize"/> must be serialized.
		/// </summary>
		/// <returns>True if the size was initialized</returns>
		protected bool ShouldSerializeFlyoutSize()
		{
			// Example: after FlyoutSize is set to 200×300 the size is serialized; after
			// ResetFlyoutSize it is omitted.
			return this.flyoutSize != DEF_FLYOUTSIZE;
		}

		/// <summary>
		/// Method used by various design tools to allow resetting the FlyoutSize
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetFlyoutSize()
		{
			this.FlyoutSize = DEF_FLYOUTSIZE;
		}
		#endregion // FlyoutSize

		#region OriginalControlBounds

		/// <summary>
		/// Returns/sets the bounds of the <see cref="Control"/> prior to it being added to the pane.
		/// </summary>
		[Browsable(false)]
		public Rectangle OriginalControlBounds
		{
			get
			{
				return this.originalControlBounds;
			}
			set
			{
				this.originalControlBounds = value;
			}
		}

		/// <summary>
		/// Determines if the OriginalControlBounds need to be serialized.
		/// </summary>
		/// <returns>Bool - if the control and controlname are null then no need to serialize</returns>
		protected bool ShouldSerializeOriginalControlBounds()
		{
			// The bounds are saved whenever a control or its name is known, even when the bounds
			// themselves are empty.
			return this.control != null || this.controlName != null;
		}

		#endregion // OriginalControlBounds

		#region IsFlyoutPaneDisplayed

		/// <summary>
		/// Determines if this pane is being displayed as a flyout.
		/// </summary>
		[Browsable(false)]
		public bool IsFlyoutPaneDisplayed
		{
			get
			{
				if ( this.Manager == null )
					return false;

				return this.Manager.IsFlyoutPaneDisplayed( this );
			}
		}
		#endregion // IsFlyoutPaneDisplayed

		#region Pinned

		/// <summary>
		/// Gets/sets whether the pane should be displayed as flying out when selected.
		/// </summary>
		[DefaultValue(true)]
		[LocalizedDescription("LD_DockableControlPane_P_Pinned")]
		[LocalizedCategory("LC_Appearance")]
		public bool Pinned
		{
			get
			{
				return this.pinned;
			}
			set
			{
				// Without a manager only the flag is recorded. With a manager the change goes
				// through Pin or Unpin, which set the field themselves and raise the Pinned
				// notification.
				if ( this.pinned == value )
					return;

				// not initialized so just record smallest atom
				if ( this.Manager == null )
				{
					this.pinned = value;
					return;
				}

				if ( value )
					this.Pin();
				else
					this.Unpin();
			}
		}
		#endregion // Pinned

		#region Container
		
		internal DockableWindow Container
		{
			get { return this.window; }
			set
			{
				// Order matters here. The old window is released first: its events are unhooked,
				// the control is detached and the window's back-reference is cleared. Only then is
				// the new window stored, initialized, and given the control.
				if ( this.window == value )
					return;

				// Disconnect control.
				//
				this.UninitControlContainer();

				this.window = value;

				this.InitControlContainer();

				this.SynchronizeControl( );
			}
		}

		#endregion // Container

		#region ControlName

		
		internal string ControlName
		{
			get
			{
				// The live control's name is preferred, so a control renamed after it was assigned
				// reports its current name. The stored name is used only when no control resolves.
				if ( this.Control != null )
					return this.Control.Name;

				return this.controlName;
			}
		}


		#endregion // ControlName

		#region ContainingControl

		internal protected override DockControlBase ContainingControl
		{
			get
			{
				return this.Container;
			}
		}


		#endregion // ContainingControl

		#region ContainerEnterHandler


		private EventHandler ContainerEnterHandler
		{
			get
			{
				if ( this.containerEnterHandler == null )
					this.containerEnterHandler = new EventHandler( OnContainerEntered );

				return this.containerEnterHandler;
			}
		}

		#endregion // ContainerEnterHandler

		#region ContainerLeaveHandler

		private EventHandler ContainerLeaveHandler
		{
			get
			{
				if ( this.containerLeaveHandler == null )
					this.containerLeaveHandler = new EventHandler( OnContainerLeave );

				return this.containerLeaveHandler;
			}
		}

		#endregion // ContainerLeaveHandler

		#region ControlFocusChangeHandler

		private EventHandler ControlFocusChangeHandler
		{
			get
			{
				if ( this.controlFocusChangeHandler == null )
					this.controlFocusChangeHandler = new EventHandler( OnControlFocusChanged );

				return this.controlFocusChangeHandler;
			}
		} // ControlFocusChangeHandler
		#endregion // ControlFocusChangeHandler

		#endregion // Public Properties

		#region Public Methods
		
		#region Activate

		/// <summary>
		/// Activates the pane.
		/// </summary>
		/// <remarks><b>Activate</b> will display the pane in a flyout window over the DockManager's control.</remarks>
		/// <returns>True or false depending on if the pane could be activated or not.</returns>
		public override bool Activate( )
		{
			// Without a manager the pane cannot be activated, and the method returns false.
			if ( this.Manager == null )
				return false;

			return this.Manager.ActivatePane( this );
		}
		#endregion // Activate

		#region Flyout
		/// <summary>
		/// Method that forces the pane to fly out.
		/// </summary>
		/// <remarks>
		/// <p class="body">Causes the pane to be flown out from the side of the DockableControl.  If a pane is not currently flown out, calling this method will hide any curently flown out pane and will show the pane that is activated.</p>
		/// </remarks>
		public void Flyout( )
		{
			this.Flyout( true, true );
		}

		/// <summary>
		/// Method used to programatically flyout the pane
		/// </summary>
		/// <param name="slide">Determine if the window will slide in</param>
		public void Flyout( bool slide )
		{
			this.Flyout( slide, true );
		}

		/// <summary>
		/// Method used to programatically flyout the pane
		/// </summary>
		/// <param name="slide">Determine if the window will slide in</param>
		/// <param name="activate">Determines if the window will be activated when flying out</param>
		public virtual void Flyout( bool slide, bool activate )
		{
			// Only an unpinned pane with a manager can fly out; otherwise NotSupportedException is
			// thrown. The manager call takes activate before slide, the reverse of this method's
			// parameter order.
			if ( this.Pinned == true )
				throw new NotSupportedException( ResourceStrings.GetString( "LE_V2_Exception_1" ) );

			if ( null == this.Manager )
				throw new NotSupportedException( ResourceStrings.GetString( "LE_V2_Exception_2" ) );

			this.Manager.ShowFlyout( this, activate, slide );
		}
		#endregion Flyout
		
		#region GetObjectData

		/// <summary>
		/// Returns the serialization data.
		/// </summary>
		/// <param name="info">Data to be serialized</param>
		/// <param name="context">Context</param>
		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			
			// Only values that differ from the deserialization constructor's defaults are written.
			// The name is written when known, the fly-out size when not empty, the bounds when a
			// control or name exists, and Pinned only when it is false.
			base.GetObjectData( info, context );

			if ( ControlName != null )
				Utils.SerializeProperty( info, "ControlName", ControlName );

			if ( this.ShouldSerializeFlyoutSize() )
				Utils.SerializeProperty( info, "FlyoutSize", this.flyoutSize );

			if ( this.ShouldSerializeOriginalControlBounds() )
				Utils.SerializeProperty( info, "OriginalControlBounds", this.originalControlBounds );

			if ( this.pinned != true )
				Utils.SerializeProperty( info, "Pinned", this.pinned );
		}


		#endregion // GetObjectData

		#region Reset

		
		/// <summary>
		/// Resets the <see cref="Control"/>, <see cref="Pinned"/>, and <see cref="FlyoutSize"/> properties.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public override void Reset()
		{
			base.Reset();
			// Setting Control to null detaches the current control back to its earlier parent.
			// Setting Pinned to true goes through Pin when a manager exists.
			this.Control = null;
			this.Pinned = true;
			this.FlyoutSize = DEF_FLYOUTSIZE;
		}

		#endregion // Reset

		#region Pin

		/// <summary>
		/// Pins the pane and all panes within the dock area pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">Pinning a pane means that it is permanently docked in its place.</p>
		/// </remarks>
		public override void Pin( )
		{
			// The active state is captured before pinning, so a pane that was active beforehand is
			// activated again afterwards.
			bool active = this.IsActive;

			base.Pin();

			if ( this.Manager != null )
				this.Manager.SynchPaneAfterPinned( this );

			// The field is set after the manager has synchronized, so Pinned still reports the old
			// value while SynchPaneAfterPinned runs.
			this.pinned = true;

			if ( active )
				this.Activate();

			this.NotifyPropChange( PropertyIds.Pinned );
		}
		
		#endregion // Pin

		#region Unpin

		/// <summary>
		/// Unpins the pane and all panes within the dock area pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The pane will only be unpinned if it is a floating pane because docked panes are locked into place.</p>
		/// </remarks>
		public override void Unpin( )
		{
			base.Unpin();

			if ( this.Manager != null )
				this.Manager.SynchPaneAfterUnpinned( this );

			// As in Pin, the field changes only after the manager's SynchPaneAfterUnpinned call
			// has returned.
			this.pinned = false;

			this.NotifyPropChange( PropertyIds.Pinned );
		}
		
		#endregion // Unpin

		#region ToString
		
		/// <summary>
		/// Returns a string representing the control pane.
		/// </summary>
		/// <returns>String</returns>
		public override string ToString()
		{
			// hasTitle really means that a control is attached, and the checks run from the most
			// specific format to the least. Example: control "grid1", key "Tools", unpinned gives
			// "DockableControlPane (grid1) - Tools [Unpinned]"; no control and no key, pinned,
			// gives "DockableControlPane".
			bool unpinned = !this.Pinned;
			bool hasKey = this.Key != null && this.Key.Length > 0;
			bool hasTitle = this.Control != null;

			if ( hasTitle )
			{
				if ( unpinned )
				{
					if ( hasKey )
						return string.Format( "DockableControlPane ({0}) - {1} [Unpinned]", this.Control.Name, this.Key );
				}
			}

			if ( hasTitle )
			{
				if ( hasKey )
					return string.Format( "DockableControlPane ({0}) - {1}", this.Control.Name, this.Key );
			}

			if ( hasTitle )
			{
				if ( unpinned )
					return string.Format( "DockableControlPane ({0}) [Unpinned]", this.Control.Name );
			}
			
			if ( hasKey )
			{
				if ( unpinned )
					return string.Format( "DockableControlPane - {0} [Unpinned]", this.Key );
			}

			if ( hasTitle )
				return string.Format( "DockableControlPane ({0})", this.Control.Name );

			if ( unpinned )
				return "DockableControlPane [Unpinned]";

			return "DockableControlPane";
		}


		#endregion // ToString
		#endregion // Public Methods

		#region Protected/Internal Methods

		#region InitControl

		internal protected override void InitControl( UltraDockManager manager )
		{
			// Passing the manager the pane already has does nothing, so the control is not
			// reparented or subscribed a second time.
			if ( manager == this.Manager )
				return;

			base.InitControl( manager );

			// A pane that is floating inside a dock area is always forced back to pinned.
			if ( this.DockAreaPane != null && this.DockedState == DockedState.Floating )
				this.Pinned = true;

			// The control is moved into the window if a window has already been assigned;
			// otherwise this does nothing yet.
			this.SynchronizeControl();

			if ( this.IsActive )
				this.Manager.SynchControlMenus( );
		}
		#endregion // InitControl

		#region CanParent

		// Do not allow control panes to contain panes
		internal protected override bool CanParent( DockablePaneBase pane )
		{
			// Control panes are always leaves in the pane tree: they can never hold other panes.
			return false;
		}
		#endregion // CanParent

		#region DirtyUIElements

		internal protected override void DirtyUIElement( )
		{
			base.DirtyUIElement( );

			// The hosting window's main element is dirtied along with its children. Nothing
			// happens when there is no window or no main element yet.
			Infragistics.Win.IUltraControlElement controlElement = Container;

			if ( controlElement != null && controlElement.MainUIElement != null)
				controlElement.MainUIElement.DirtyChildElements( true );
		}
		#endregion // DirtyUIElement

		#region InvalidateUIElement

		internal protected override void InvalidateUIElement()
		{
			base.InvalidateUIElement();

			Infragistics.Win.IUltraControlElement controlElement = Container;

			if (controlElement != null && controlElement.MainUIElement != null)
				controlElement.MainUIElement.Invalidate();
		}
		#endregion // InvalidateUIElement

		#region Hide Controls
		/// <summary>
		/// Hides all controls that currently display this pane's control.
		/// </summary>
		internal protected override void HideControls()
		{
			// A pinned pane's window is moved to x = -10000, off-screen, rather than being hidden.
			// The windows of unpinned panes are left where they are.
			if ( this.Container != null && this.Pinned == true )
				this.Container.Left = -10000;

		}
		#endregion // Hide Controls

		#region CreateNewPane
		
		internal protected override DockablePaneBase CreateNewPane( )
		{
			return new DockableControlPane();
		}
		#endregion // CreateNewPane

		#region InitializeFrom
		
		internal protected override void InitializeFrom( DockablePaneBase source, PropertyCategories categories )
		{
			// With no categories nothing is copied and the base is not called. A source of another
			// pane type gets only the base copy. The General category writes the name, fly-out
			// size, bounds and pin flag straight into the fields, without calling Pin or Unpin and
			// without resolving the control.
			if ( categories == PropertyCategories.None )
				return;

			base.InitializeFrom( source, categories );

			DockableControlPane source_cp = source as DockableControlPane;

			if ( null == source_cp )
				return;

			if ( ( categories & PropertyCategories.General ) != 0 )
			{
				this.controlName	= source_cp.ControlName;
				this.flyoutSize		= source_cp.FlyoutSize;
				this.originalControlBounds = source_cp.originalControlBounds;
				this.pinned			= source_cp.Pinned;
			}
		}
		#endregion // InitializeFrom

		#endregion // Internal/Protected Methods

		#region Private Methods

		#region OnControlFocusChanged

		private void OnControlFocusChanged(object sender, System.EventArgs e)
		{
			// Any focus change in the hosted control makes the manager refresh its control menus.
			if ( this.Manager != null)
				this.Manager.SynchControlMenus( );
		} // OnControlFocusChanged
		#endregion // OnControlFocusChanged

		#region OnContainerEntered

		private void OnContainerEntered( object sender, EventArgs e )
		{
			this.enteredContainer = true;

			if ( this.Manager != null )
				this.Manager.SynchControlMenus( );
		} // OnContainerEntered
		#endregion // OnContainerEntered

		#region OnContainerLeave

		private void OnContainerLeave( object sender, EventArgs e )
		{
			this.enteredContainer = false;

			if ( this.Manager != null )
				this.Manager.SynchControlMenus( );
		} // OnContainerLeave
		#endregion // OnContainerLeave

		#region InitControlContainer
		private void InitControlContainer( )
		{
			if ( this.window == null )
				return;

			// Enter and Leave are hooked only at run time, or when no manager exists.
			// UninitControlContainer tests the same condition before unhooking them.
			if ( this.Manager == null || this.Manager.IsDesignMode == false )
			{
				this.window.Enter += this.ContainerEnterHandler;
				this.window.Leave += this.ContainerLeaveHandler;
			}

			// Gives the window a back-reference to the pane that it hosts.
			this.window.ControlPane = this;
		} // InitControlContainer
		#endregion // InitControlContainer

		#region UninitControlContainer
		private void UninitControlContainer()
		{
			if ( this.window == null )
				return;

			if ( this.Manager == null || this.Manager.IsDesignMode == false )
			{
				this.window.Enter -= this.ContainerEnterHandler;
				this.window.Leave -= this.ContainerLeaveHandler;
			}

			// The control is returned to its earlier parent while the window reference is still
			// set.
			this.DetachControl();

			if (this.window!= null)
			{
				this.window.ControlPane	 = null;
			}
		} // UninitControlContainer 
		#endregion // UninitControlContainer

		#region PropertyChanged
		/// <summary>
		/// Notifies objects when the indicated property has changed.
		/// </summary>
		/// <param name="propId">Indicates the property that has changed.</param>
		protected override void PropertyChanged( PropertyIds propId )
		{
			switch ( propId )
			{
				case PropertyIds.Closed:
					// When the pane closes, the window's visibility is recalculated from IsVisible
					// and the pane is forced back to pinned. When the pane is unpinned while
					// closed, it is reopened. The base handling always runs afterwards.
					DockableWindow dockableWindow = this.Container;

					if ( dockableWindow != null )
						dockableWindow.Visible = this.IsVisible;

					if ( this.Closed )
						this.Pinned = true;
					break;
				case PropertyIds.Pinned:
					if ( this.Pinned == false && this.Closed == true )
						this.Closed = false;
					break;
			}

			base.PropertyChanged( propId );
		}
		#endregion // PropertyChanged

		#region SynchronizeControl
		private void SynchronizeControl( )
		{
			// All three parts must be present; otherwise this does nothing. A later call from the
			// Control getter, the Container setter or InitControl then completes the setup.
			if ( this.Control != null && this.Manager != null && this.Container != null )
			{
				
				// The parent is recorded only when it is not already a dock control. Repeated
				// syncs therefore keep the parent the control had before it was docked.
				if (!(this.Control.Parent is DockControlBase))
					originalControlParent = this.Control.Parent;

				this.Manager.SetControlParent( this.Control, this.Container );

				if ( this.IsActive )
					this.Manager.SynchControlMenus( );

				if ( this.Manager.IsDesignMode == false )
				{
					// Focus tracking is hooked only at run time. DetachControl removes it under
					// the same test.
					this.Control.GotFocus += this.ControlFocusChangeHandler;
					this.Control.LostFocus += this.ControlFocusChangeHandler;
				}
			}
		}
		#endregion // SynchronizeControl

		#region DetachControl
		private void DetachControl()
		{
			if ( this.Control != null && this.Manager != null )
			{
				if ( this.Manager.IsDesignMode == false )
				{
					this.Control.GotFocus -= this.ControlFocusChangeHandler;
					this.Control.LostFocus -= this.ControlFocusChangeHandler;
				}

				// The focus handlers are always unhooked, but a control that is disposed or being
				// disposed is neither reparented nor resized.
				if ( this.Control.IsDisposed == false && 
					 this.Control.Disposing == false )
				{
					if (originalControlParent != null)
						this.Manager.SetControlParent( this.Control, originalControlParent );
					else
						this.Manager.SetControlParent( this.Control, this.Manager.HostControl );
					

					// The bounds are restored only when a non-empty rectangle was recorded.
					if ( this.originalControlBounds != Rectangle.Empty )
						this.Control.Bounds = this.originalControlBounds;
				}
			}
		}
		#endregion // DetachControl
		#endregion // Private Methods

		#region Internal Propeties

		#region EnteredContainer

		internal bool EnteredContainer
		{
			get
			{
				return this.enteredContainer;
			}
		}
		#endregion // EnteredContainer

		#region ContainsFocus

		internal bool ContainsFocus
		{
			get
			{
				// True when focus is anywhere inside the hosting window. False when the pane has
				// no window.
				return this.Container != null && this.Container.ContainsFocus;
			}
		}
		#endregion // ContainsFocus

		#endregion // Internal Propeties
	}

	#endregion // DockableControlPane Class

	#region DockableControlPanesCollection Class

	/// <summary>
	/// Collection of <see cref="DockableControlPane"/> objects.
	/// </summary>
	[Serializable()]
	[TypeConverter(typeof(Design.PanesCollectionConverter))]
	[Editor(typeof(Design.DockablePanesCollectionEditor), typeof(UITypeEditor))]
	public class DockableControlPanesCollection : KeyedSubObjectsCollectionBase,
		ISerializable, IEnumerable
	{
		#region Private Members

		/// <summary>
		/// Not serialized. AttachManager sets it once, and a second, different manager is refused.
		/// </summary>
		[NonSerialized()]
		private UltraDockManager dockManager = null;
		private EventHandler onBeforeClear = null;
		private EventHandler onAfterClear = null;
		/// <summary>
		/// Defaults to 5, and deserialization can only raise it. Example: a saved Count of 12 gives
		/// 12; a saved Count of 2 keeps 5.
		/// </summary>
		private int cInitialCapacity = 5;

		#endregion

		#region Construction

		
		internal DockableControlPanesCollection()
		{
			
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected DockableControlPanesCollection( SerializationInfo info, StreamingContext context )
		{
			foreach ( SerializationEntry entry in info )
			{
				// Pane entries are recognized by the type of their value, not by their name. They
				// are added with InternalAdd and get no manager wiring here; AttachManager does
				// that later.
				if ( entry.Value is DockableControlPane )
				{
					DockableControlPane pane = (DockableControlPane)Utils.DeserializeProperty( entry, typeof(DockableControlPane), null );

					if ( pane != null )
						this.InternalAdd( pane );
				}
				else
				{
					switch ( entry.Name )
					{
						case "Count":
							this.cInitialCapacity = Math.Max( cInitialCapacity, (int)Utils.DeserializeProperty( entry, typeof( int ), this.cInitialCapacity ) );
							break;
						case "Tag":
							this.DeserializeTag( entry );
							break;
					}
				}
			}
		}


		#endregion Construction

		#region Indexers

		/// <summary>
		/// Returns a pane at a particular index.
		/// </summary>
		public DockableControlPane this[ int index ]
		{
			get
			{
				return this.GetItem( index ) as DockableControlPane;
			}
		}

		/// <summary>
		/// Returns a pane with a particular key.
		/// </summary>
		public DockableControlPane this[ string key ]
		{
			get
			{
				return this.GetItem( key ) as DockableControlPane;
			}
		}

		/// <summary>
		/// Returns a pane whose internal <see cref="Control"/> matches  a particular control.
		/// </summary>
		public DockableControlPane this[ System.Windows.Forms.Control control ]
		{
			get
			{
				// A linear scan that returns the first match. Reading pane.Control may resolve a
				// control by name on the way.
				foreach ( DockableControlPane pane in this )
				{
					if ( pane.Control == control )
						return pane;
				}
				
				return null;
			}
		}

		#endregion Indexers

		#region IsReadOnly

		/// <summary>
		/// Determines if the collection is read-only.
		/// </summary>
		public override bool IsReadOnly
		{
			get
			{
				return false;
			}
		}
		#endregion // IsReadOnly

		#region InitialCapacity

		protected override int InitialCapacity
		{
			get
			{
				return this.cInitialCapacity;
			}
		}

		#endregion // InitialCapacity

		#region Public Methods

		#region Contains
		/// <summary>
		/// Determines if the collection contains a pane with a particular control.
		/// </summary>
		/// <param name="control">The control to search for.</param>
		/// <returns>True if the collection contains a pane for the indicated control.</returns>
		public bool Contains( System.Windows.Forms.Control control )
		{
			foreach ( DockableControlPane pane in this )
			{
				if ( pane.Control == control )
					return true;
			}

			return false;
		}

		#endregion Contains

		#region AddRange

		/// <summary>
		/// Adds an array of panes to the collection.
		/// </summary>
		/// <param name="panes">An array of panes that will be added.</param>
		public void AddRange( DockableControlPane[] panes )
		{
			// Each pane is appended at the current end, and a single notification covers the whole
			// range. A null entry throws partway through, leaving the earlier panes added.
			foreach( DockableControlPane current in panes )
				AddImpl( current, this.Count );

			this.NotifyPropChange( PropertyIds.ControlPaneAdded );
		}

		#endregion AddRange
		#region Add

		/// <summary>
		/// Inserts a new pane into the collection.
		/// </summary>
		/// <param name="pane">The pane to add to the collection.</param>
		/// <returns>The index of where the control pane was added to the collection.</returns>
		public int Add( DockableControlPane pane )
		{
			// If the pane is already in the collection, AddImpl returns its existing index. The
			// notification is still raised.
			int index = AddImpl( pane, this.Count );

			this.NotifyPropChange( PropertyIds.ControlPaneAdded );

			return index;
		}

		/// <summary>
		/// Creates a new DockableControlPane and adds it to the collection.
		/// </summary>
		/// <returns>A newly created DockableControlPane object.</returns>
		public DockableControlPane Add()
		{
			return this.Add( null, null );
		}

		/// <summary>
		/// Creates a new DockableControlPane with the specified key and adds it to the collection.
		/// </summary>
		/// <param name="key">The key of the new DockableControlPane.</param>
		/// <returns>A newly created DockableControlPane object.</returns>
		public DockableControlPane Add( string key )
		{
			return this.Add( key, null );
		}

		/// <summary>
		/// Creates a new DockableControlPane with the specified control and adds it to the collection.
		/// </summary>
		/// <param name="control">The control of the new DockableControlPane.</param>
		/// <returns>A newly created DockableControlPane object.</returns>
		public DockableControlPane Add( System.Windows.Forms.Control control )
		{
			return this.Add( null, control );
		}

		/// <summary>
		/// Creates a new DockableControlPane with the specified key and control and adds it to the collection.
		/// </summary>
		/// <param name="key">The key of the new DockableControlPane.</param>
		/// <param name="control">The control of the new DockableControlPane.</param>
		/// <returns>A newly created DockableControlPane object.</returns>
		public DockableControlPane Add( string key, System.Windows.Forms.Control control )
		{
			// The new pane gets empty text. The overloads without a key pass a null key.
			return this.Add( key, string.Empty, control );
		
		}

		/// <summary>
		/// Creates a new DockableControlPane with the specified key, text and control and adds it to the collection.
		/// </summary>
		/// <param name="key">The key of the new DockableControlPane.</param>
		/// <param name="text">The text of the new DockableControlPane.</param>
		/// <param name="control">The control of the new DockableControlPane.</param>
		/// <returns>A newly created DockableControlPane object.</returns>
		public DockableControlPane Add( string key, string text, System.Windows.Forms.Control control )
		{
			DockableControlPane newControlPane = new DockableControlPane( key, text, control );

			this.Add( newControlPane );

			return newControlPane;
		}
		#endregion Add

		#region Clear
		/// <summary>
		/// Clears the collection.
		/// </summary>
		public void Clear()
		{
			// BeforeClear fires before any pane is released, and AfterClear fires after the clear
			// notification. Panes are unhooked and released from the manager only when a manager
			// is attached.
			this.OnBeforeClear( EventArgs.Empty );

			if ( this.dockManager != null )
			{
				foreach ( DockableControlPane pane in this )
				{
					pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.dockManager.UninitPane( pane );
				}
			}

			this.InternalClear();

			this.NotifyPropChange( PropertyIds.ControlPaneClear );

			this.OnAfterClear( EventArgs.Empty );
		}
		#endregion Clear

		#region Insert
		/// <summary>
		/// Inserts a new pane into the collection.
		/// </summary>
		/// <param name="pane">A <see cref="DockableControlPane"/> that will be added to the collection.</param>
		/// <param name="index">The index where the <see cref="DockableControlPane"/> should be inserted.</param>
		public void Insert( DockableControlPane pane, int index )
		{
			// AddImpl clamps the index. Example: inserting at 99 into three panes places the pane
			// at index 3.
			this.AddImpl( pane, index );

			this.NotifyPropChange( PropertyIds.ControlPaneInsert );
		}
		#endregion Insert

		#region Remove
		/// <summary>
		/// Removes the specified pane from the collection.
		/// </summary>
		/// <param name="pane">A <see cref="DockableControlPane"/> that will be removed from the collection.</param>
		public void Remove( DockableControlPane pane )
		{
			if ( this.dockManager != null )
			{
				// The pane is unhooked and released from the manager before it leaves the list.
				pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.dockManager.UninitPane( pane );
			}

			this.InternalRemove( pane );
			
			this.NotifyPropChange( PropertyIds.ControlPaneRemoved );
		}
		
		/// <summary>
		/// Removes the pane corresponding to the specified control from the collection, if it exists.
		/// </summary>
		/// <param name="control">A control whose corresponding <see cref="DockableControlPane"/> that will be removed from the collection if it exists.</param>
		public void Remove( System.Windows.Forms.Control control )
		{
			DockableControlPane paneToRemove = null;

			// Only the first pane hosting the control is removed. When no pane hosts it, nothing
			// happens and no notification is raised.
			foreach ( DockableControlPane pane in this )
			{
				if ( pane.Control == control )
				{
					paneToRemove = pane;
					break;
				}
			}

			if ( paneToRemove == null )
				return;

			this.Remove( paneToRemove );
		}
		
		/// <summary>
		/// Removes the child control docking pane with the specified key from the collection.
		/// </summary>
		/// <param name="key">The key of <see cref="DockableControlPane"/> that will be removed from the collection.</param>
		public void Remove( string key )
		{
			this.Remove( this[ key ] );
		}

		/// <summary>
		/// Removes the child control docking pane at the specified index from the collection.
		/// </summary>
		/// <param name="index">The index of the <see cref="DockableControlPane"/> that will be removed from the collection.</param>
		public void RemoveAt( int index )
		{
			this.Remove( this[ index ] );
		}

		#endregion Remove

		#region GetEnumerator
		/// <summary>
		/// Returns an enumerator that can be used to iterate through the collection.
		/// </summary>
		/// <returns></returns>
		public new DockableControlPaneEnumerator GetEnumerator()
		{
			return new DockableControlPaneEnumerator( this );
		}
		#endregion GetEnumerator

		#region IEnumerable.GetEnumerator()
		IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			// In design mode, untyped enumeration skips panes that have a parent, matching what
			// GetObjectData writes. The typed GetEnumerator always yields every pane.
			if ( this.dockManager != null && this.dockManager.IsDesignMode )
				return new SerializableDockableControlPaneEnumerator( this );

			return this.GetEnumerator();
		}

		#endregion // IEnumerable.GetEnumerator()

		#endregion

		#region Protected/Internal Methods

		#region AttachManager

		internal void AttachManager( UltraDockManager dockManager )
		{
			// The collection binds to one manager for its whole life. Re-attaching the same
			// manager does nothing, and attaching a different one throws.
			if ( dockManager == this.dockManager )
				return;

			if ( this.dockManager != null )
				throw new NotSupportedException( ResourceStrings.GetString( "LE_V2_Exception_3" ) );

			this.dockManager = dockManager;

			// Panes added before a manager existed are initialized and subscribed here, all at
			// once.
			foreach ( DockableControlPane pane in this )
			{
				pane.InitControl( dockManager );
				pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}
		}
		#endregion // AttachManager
		#endregion // Internal/Protected Methods

		#region CreateArray

		protected override object[ ] CreateArray()
		{
			// Returns a typed array, so copies made by the base come out as DockableControlPane[].
			return new DockableControlPane[ this.Count ];
		}

		#endregion // CreateArray

		#region OnSubObjectPropChanged

		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			// A change raised by a pane is re-raised under the DockableControlPane id, wrapping
			// the original information, before the base processing runs.
			if ( propChange.Source is DockableControlPane )
			{
				// We need to propagate the PropId of child panes to our ancestors.
				//
				base.NotifyPropChange( PropertyIds.DockableControlPane, propChange );
			}
			
			base.OnSubObjectPropChanged (propChange);
		}

		#endregion // OnSubObjectPropChanged

		#region AddImpl
		
		private int AddImpl( DockableControlPane pane, int index )
		{
			// A null pane throws, and a pane already present returns its current index. A pane
			// owned by a different manager throws. The index is then clamped to the range 0 to
			// Count; for example -2 becomes 0.
			if ( null == pane )
				throw new ArgumentNullException( ResourceStrings.GetString( "LE_V2_Exception_4" ) );

			if ( this.Contains( pane ) )
				return this.IndexOf( pane );

			if ( pane.Manager != null && this.dockManager != null &&
				pane.Manager != this.dockManager )
				throw new NotSupportedException( ResourceStrings.GetString( "LE_V2_Exception_5" ) );

			if (index > this.Count)
				index = this.Count;
			else if	(index < 0)
				index = 0;

			this.InternalInsert( index, pane );

			// The manager wiring happens only after the pane is in the list, and only when a
			// manager is attached.
			if ( null != this.dockManager )
			{
				pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;

				pane.InitControl( this.dockManager );
			}

			return index;
		}
		#endregion AddImpl

		#region ISerializable.GetObjectData
		void System.Runtime.Serialization.ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			// The saved type is recorded under this assembly name.
			info.AssemblyName = "Infragistics.Win.UltraWinDock";

			// Count is the total, nested panes included, while entries are keyed by their index.
			// Example: three panes with the middle one nested write Count 3 and entries "0" and
			// "2".
			Utils.SerializeProperty( info, "Count", this.Count );

			for ( int i = 0; i < this.Count; i++ )
			{
				DockableControlPane pane = this[i];

				// Child panes are not serialized onto the collection since the
				// CodeDom serialization depends on them not being serialized here.
				// 
				if ( ! pane.HasParent )
					Utils.SerializeProperty( info, i.ToString(), pane );
			}

			this.SerializeTag( info );
		}

		#endregion // ISerializable.GetObjectData

		#region Events

		
		#region BeforeClear

		internal event EventHandler BeforeClear
		{
			add
			{
				// Handlers accumulate in a multicast delegate. OnBeforeClear and OnAfterClear
				// invoke it only when it is not null.
				this.onBeforeClear = (EventHandler)Delegate.Combine( this.onBeforeClear, value );
			}

			remove
			{
				this.onBeforeClear = (EventHandler)Delegate.Remove( this.onBeforeClear, value );
			}
		}

		internal void OnBeforeClear( EventArgs args )
		{
			if ( this.onBeforeClear == null )
				return;
				
			this.onBeforeClear( this, args );
		}
		#endregion // BeforeClear

		#region AfterClear

		internal event EventHandler AfterClear
		{
			add
			{
				this.onAfterClear = (EventHandler)Delegate.Combine( this.onAfterClear, value );
			}

			remove
			{
				this.onAfterClear = (EventHandler)Delegate.Remove( this.onAfterClear, value );
			}
		}

		internal void OnAfterClear(EventArgs args)
		{
			if ( this.onAfterClear == null )
				return;
				
			this.onAfterClear( this, args );
		}
		#endregion // AfterClear


		#endregion // Events
	}

	#endregion // DockableControlPanesCollection Class

	#region DockableControlPaneEnumerator Class
	/// <summary>
	/// Class for enumerating a <see cref="DockableControlPanesCollection"/>
	/// </summary>
	public class DockableControlPaneEnumerator : DisposableObjectEnumeratorBase
	{
		/// <summary>
		/// Constructor. Accepts a DockableControlPanesCollection to enumerate.
		/// </summary>
		public DockableControlPaneEnumerator( DockableControlPanesCollection collection ) 
			: base( collection )
		{
		}

		/// <summary>
		/// Retrieves the item at the enumerator's current position.
		/// </summary>
		/// <value>The item at the enumerator's current position.</value>
		public DockableControlPane Current
		{
			get
			{
				return (DockableControlPane)base.Current;
			}
		}
	}

	#endregion // DockableControlPaneEnumerator Class

	#region SerializableDockableControlPaneEnumerator
	/// <summary>
	/// Enumerates the panes that should be serialized as actual items into the collection.
	/// </summary>
	public class SerializableDockableControlPaneEnumerator : IEnumerator
	{
		/// <summary>
		/// Starts at -1, before the first element. Reset returns it there.
		/// </summary>
		int index = -1;
		DockableControlPanesCollection collection = null;

		#region Constructor
		/// <summary>
		/// Creates an instance of the enumerator.
		/// </summary>
		/// <param name="collection">The collection being enumerated.</param>
		public SerializableDockableControlPaneEnumerator( DockableControlPanesCollection collection )
		{
			// A null collection throws ArgumentNullException with no parameter name.
			if ( collection == null )
				throw new ArgumentNullException( );

			this.collection = collection;
		}
		#endregion // Constructor

		#region MoveNext
		bool IEnumerator.MoveNext()
		{
			// advance the index until we find one that should be serialized (i.e. has no parent)
			int i = this.index;

			// Scans forward from the slot after the current index, skipping panes that have a
			// parent, and reads Count live on each step. Example: for [A, B nested, C], calls stop
			// at 0, then at 2, then return false, leaving the index at 2.
			while ( i < this.collection.Count )
			{
				i++;

				if ( i >= this.collection.Count )
					break;

				DockableControlPane pane = collection[i];

				if ( !pane.HasParent )
					break;
			}

			if ( i < this.collection.Count )
			{
				// make the index match the one we found suitable
				this.index = i;
				return true;
			}

			return false;
		}
		#endregion // MoveNext

		#region Current
		object IEnumerator.Current
		{
			get
			{
				// Reads the live collection at the stored index. Before the first successful
				// MoveNext the index is still -1.
				return this.collection[this.index];
			}
		}
		#endregion // Current

		#region Reset
		void IEnumerator.Reset()
		{
			this.index = -1;
		}
		#endregion // Reset
	}

	#endregion // SerializableDockableControlPaneEnumerator
}
