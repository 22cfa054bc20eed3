// Stands in for the dock manager's pane tree: the pane base, group panes, dock area panes and the
// collections that hold them.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;

namespace Infragistics.Win.UltraWinDock
{
	[Serializable()]
	public abstract class DockablePaneBase : KeyedSubObjectBase, ISerializable
	{
		private Guid internalId = Guid.NewGuid();
		private Guid dockedParentId;
		private string text, textTab, toolTipCaption, toolTipTab;
		private Size size;
		private bool closed;
		private PaneSettings settings;
		[NonSerialized] private UltraDockManager manager;
		[NonSerialized] private DockableGroupPane parent;
		[NonSerialized] private DockTabItem tab;
		[NonSerialized] private bool isBeingRepositioned;

		protected DockablePaneBase()
		{
		}

		protected DockablePaneBase( string key ) : base( key )
		{
		}

		protected DockablePaneBase( string key, string text ) : base( key )
		{
			this.text = text;
		}

		// The ids name the pane and the groups it lives in when floating and when docked.
		protected DockablePaneBase( Guid internalId, Guid floatingParentId, int floatingIndex, Guid dockedParentId, int dockedIndex )
		{
			// Only the pane's own id and its docked parent id are kept in this stub. The
			// floatingParentId, floatingIndex and dockedIndex arguments are dropped, whereas
			// UltraWinDock keeps them to place the pane in its floating and docked groups.
			this.internalId = internalId;
			this.dockedParentId = dockedParentId;
		}

		protected DockablePaneBase( SerializationInfo info, StreamingContext context )
		{
			foreach ( SerializationEntry entry in info )
			{
				switch ( entry.Name )
				{
					case "Key": this.Key = (string)Utils.DeserializeProperty( entry, typeof( string ), null ); break;
					case "InternalId": this.internalId = (Guid)Utils.DeserializeProperty( entry, typeof( Guid ), this.internalId ); break;
					case "DockedParentId": this.dockedParentId = (Guid)Utils.DeserializeProperty( entry, typeof( Guid ), Guid.Empty ); break;
					case "Text": this.text = (string)Utils.DeserializeProperty( entry, typeof( string ), null ); break;
					case "TextTab": this.textTab = (string)Utils.DeserializeProperty( entry, typeof( string ), null ); break;
					case "Size": this.size = (Size)Utils.DeserializeProperty( entry, typeof( Size ), Size.Empty ); break;
					case "Closed": this.closed = (bool)Utils.DeserializeProperty( entry, typeof( bool ), false ); break;
					case "Settings":
						this.settings = (PaneSettings)Utils.DeserializeProperty( entry, typeof( PaneSettings ), null );
						this.settings.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						break;
					case "Tag": this.DeserializeTag( entry ); break;
				}
			}
		}

		public virtual void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			info.AssemblyName = "Infragistics.Win.UltraWinDock";
			if ( this.ShouldSerializeKey() )
				Utils.SerializeProperty( info, "Key", this.Key );
			Utils.SerializeProperty( info, "InternalId", this.internalId );
			Utils.SerializeProperty( info, "DockedParentId", this.dockedParentId );
			if ( this.text != null )
				Utils.SerializeProperty( info, "Text", this.text );
			if ( this.textTab != null )
				Utils.SerializeProperty( info, "TextTab", this.textTab );
			Utils.SerializeProperty( info, "Size", this.size );
			if ( this.closed )
				Utils.SerializeProperty( info, "Closed", true );
			if ( this.settings != null && this.settings.ShouldSerialize() )
				Utils.SerializeProperty( info, "Settings", this.settings );
			this.SerializeTag( info );
		}

		#region Identity and tree

		internal string InternalIdString { get { return this.internalId.ToString(); } }

		[Browsable( false )]
		public DockableGroupPane Parent
		{
			get { return this.parent; }
		}

		internal void SetParent( DockableGroupPane value )
		{
			this.parent = value;
		}

		internal bool HasParent { get { return this.parent != null; } }

		[Browsable( false )]
		public DockAreaPane DockAreaPane
		{
			get
			{
				DockablePaneBase pane = this;
				while ( pane.parent != null )
					pane = pane.parent;
				return pane as DockAreaPane;
			}
		}

		[Browsable( false )]
		public UltraDockManager Manager { get { return this.manager; } }

		internal bool IsInitialized { get { return this.manager != null; } }

		[Browsable( false )]
		public DockedState DockedState
		{
			get
			{
				DockAreaPane area = this.DockAreaPane;
				return area != null && area.DockedLocation == DockedLocation.Floating ? DockedState.Floating : DockedState.Docked;
			}
		}

		internal bool IsAncestorClosed
		{
			get
			{
				for ( DockableGroupPane p = this.parent; p != null; p = p.parent )
				{
					if ( p.Closed )
						return true;
				}
				return false;
			}
		}

		internal bool IsBeingRepositioned
		{
			get { return this.isBeingRepositioned; }
			set { this.isBeingRepositioned = value; }
		}

		// The style of the group this pane is laid out in.
		internal ChildPaneStyle PaneStyle
		{
			get { return this.parent != null ? this.parent.ChildPaneStyle : ChildPaneStyle.HorizontalSplit; }
		}

		internal DockTabItem Tab
		{
			get
			{
				if ( this.tab == null )
					this.tab = new DockTabItem( this, true );
				return this.tab;
			}
		}

		#endregion

		#region Public properties

		[DefaultValue( null )]
		public string Text
		{
			get { return this.text; }
			set
			{
				if ( value == this.text )
					return;
				this.text = value;
				this.PropertyChanged( PropertyIds.Text );
			}
		}

		[DefaultValue( null )]
		public string TextTab
		{
			get { return this.textTab; }
			set
			{
				if ( value == this.textTab )
					return;
				this.textTab = value;
				this.PropertyChanged( PropertyIds.Text );
			}
		}

		[Browsable( false )]
		public string TextTabResolved
		{
			get { return this.textTab != null && this.textTab.Length > 0 ? this.textTab : this.text; }
		}

		[DefaultValue( null )]
		public string ToolTipCaption
		{
			get { return this.toolTipCaption; }
			set { this.toolTipCaption = value; }
		}

		[DefaultValue( null )]
		public string ToolTipTab
		{
			get { return this.toolTipTab; }
			set { this.toolTipTab = value; }
		}

		public Size Size
		{
			get { return this.size; }
			set
			{
				if ( value == this.size )
					return;
				this.size = value;
				this.OnSizeChanged();
				this.PropertyChanged( PropertyIds.Size );
			}
		}

		internal virtual void OnSizeChanged()
		{
		}

		// The size the pane takes in its group's layout.
		internal Size DisplaySize { get { return this.size; } }

		[DefaultValue( false )]
		public bool Closed
		{
			get { return this.closed; }
			set
			{
				if ( value == this.closed )
					return;
				this.closed = value;
				this.PropertyChanged( PropertyIds.Closed );
			}
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public PaneSettings Settings
		{
			get
			{
				if ( this.settings == null )
				{
					this.settings = new PaneSettings();
					if ( this.manager != null )
						this.settings.AttachToDockManager( this.manager );
					this.settings.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.settings;
			}
		}

		internal bool HasSettings { get { return this.settings != null; } }

		[Browsable( false )]
		public PaneSettingsResolved SettingsResolved
		{
			get { return new PaneSettingsResolved( this ); }
		}

		internal Location CaptionLocation { get { return Location.Top; } }

		internal bool HasVerticalCaption
		{
			get { return this.CaptionLocation == Location.Left || this.CaptionLocation == Location.Right; }
		}

		[Browsable( false )]
		public abstract bool IsActive { get; }

		[Browsable( false )]
		public abstract bool IsVisible { get; }

		internal protected abstract bool IsUnpinned { get; }

		internal protected abstract DockControlBase ContainingControl { get; }

		#endregion

		#region Methods

		public abstract bool Activate();

		// Pins or unpins the panes of the tab or sliding group this pane shows in along with it.
		public virtual void Pin()
		{
			this.SetGroupPinned( true );
		}

		public virtual void Unpin()
		{
			this.SetGroupPinned( false );
		}

		private void SetGroupPinned( bool pinned )
		{
			if ( this.parent == null || this.isBeingRepositioned || this.parent.ChildPaneStyle != ChildPaneStyle.TabGroup )
				return;
			this.isBeingRepositioned = true;
			foreach ( DockablePaneBase sibling in this.parent.Panes )
			{
				DockableControlPane controlPane = sibling as DockableControlPane;
				if ( controlPane != null && sibling != this && !sibling.isBeingRepositioned )
				{
					sibling.isBeingRepositioned = true;
					controlPane.Pinned = pinned;
					sibling.isBeingRepositioned = false;
				}
			}
			this.isBeingRepositioned = false;
		}

		// Moves the pane between its docked place and a floating window.
		public void ToggleDockState()
		{
			if ( this.manager != null )
				this.manager.TogglePaneDockState( this );
		}

		internal bool IsPaneButtonEnabled( PaneButton button )
		{
			PaneSettingsResolved resolved = this.SettingsResolved;
			switch ( button )
			{
				case PaneButton.Close: return resolved.AllowClose == DefaultableBoolean.True;
				case PaneButton.Pin: return resolved.AllowPin == DefaultableBoolean.True && this.DockedState == DockedState.Docked;
				case PaneButton.Maximize: return resolved.AllowMaximize == DefaultableBoolean.True && this.parent != null && this.parent.ChildPaneStyle != ChildPaneStyle.TabGroup;
				default: return resolved.AllowMinimize == DefaultableBoolean.True && this.parent != null && this.parent.ChildPaneStyle != ChildPaneStyle.TabGroup;
			}
		}

		[EditorBrowsable( EditorBrowsableState.Never )]
		public virtual void Reset()
		{
			this.Text = null;
			this.TextTab = null;
			this.toolTipCaption = this.toolTipTab = null;
			this.Closed = false;
			if ( this.settings != null )
				this.settings.Reset();
		}

		internal protected virtual void InitControl( UltraDockManager manager )
		{
			this.manager = manager;
			if ( this.settings != null )
				this.settings.AttachToDockManager( manager );
		}

		internal protected abstract bool CanParent( DockablePaneBase pane );

		internal protected abstract DockablePaneBase CreateNewPane();

		internal protected abstract void HideControls();

		internal protected virtual void DirtyUIElement()
		{
			IUltraControlElement control = this.ContainingControl as IUltraControlElement;
			if ( control != null && control.MainUIElement != null )
				control.MainUIElement.DirtyChildElements( true );
		}

		internal protected virtual void InvalidateUIElement()
		{
			IUltraControlElement control = this.ContainingControl as IUltraControlElement;
			if ( control != null && control.MainUIElement != null )
				control.MainUIElement.Invalidate();
		}

		internal protected virtual void InitializeFrom( DockablePaneBase source, PropertyCategories categories )
		{
			if ( ( categories & PropertyCategories.General ) == 0 )
				return;
			this.text = source.text;
			this.textTab = source.textTab;
			this.toolTipCaption = source.toolTipCaption;
			this.toolTipTab = source.toolTipTab;
			this.size = source.size;
			this.closed = source.closed;
			if ( source.settings != null )
				this.Settings.InitializeFrom( source.settings );
		}

		protected virtual void PropertyChanged( PropertyIds propId )
		{
			this.NotifyPropChange( propId );
		}

		// Changes of the pane's settings and child panes are passed on to its listeners.
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( propChange.PropId, propChange );
		}

		#endregion
	}

	// A pane that lays out child panes side by side, in tabs or in a sliding row.
	[Serializable()]
	public class DockableGroupPane : DockablePaneBase
	{
		private ChildPaneStyle childPaneStyle = ChildPaneStyle.HorizontalSplit;
		private DockablePanesCollection panes;
		private DockableGroupPaneSettings groupSettings;
		[NonSerialized] private DockablePaneBase selectedTabPane;
		[NonSerialized] private DockTabInfo tabInfo;

		public DockableGroupPane()
		{
		}

		public DockableGroupPane( string key ) : base( key )
		{
		}

		public DockableGroupPane( string key, string text ) : base( key, text )
		{
		}

		public DockableGroupPane( Guid internalId, Guid floatingParentId, int floatingIndex, Guid dockedParentId, int dockedIndex )
			: base( internalId, floatingParentId, floatingIndex, dockedParentId, dockedIndex )
		{
		}

		protected DockableGroupPane( SerializationInfo info, StreamingContext context ) : base( info, context )
		{
			foreach ( SerializationEntry entry in info )
			{
				if ( entry.Name == "ChildPaneStyle" )
					this.childPaneStyle = (ChildPaneStyle)Utils.DeserializeProperty( entry, typeof( ChildPaneStyle ), this.childPaneStyle );
				else if ( entry.Name == "Panes" )
				{
					foreach ( DockablePaneBase pane in (DockablePaneBase[])entry.Value )
						this.Panes.Add( pane );
				}
			}
		}

		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			base.GetObjectData( info, context );
			Utils.SerializeProperty( info, "ChildPaneStyle", this.childPaneStyle );
			info.AddValue( "Panes", this.Panes.All );
		}

		public ChildPaneStyle ChildPaneStyle
		{
			get { return this.childPaneStyle; }
			set
			{
				if ( value == this.childPaneStyle )
					return;
				this.childPaneStyle = value;
				this.PropertyChanged( PropertyIds.ChildPaneStyle );
			}
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public DockablePanesCollection Panes
		{
			get
			{
				if ( this.panes == null )
				{
					this.panes = new DockablePanesCollection( this );
					this.panes.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.panes;
			}
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public DockableGroupPaneSettings GroupSettings
		{
			get
			{
				if ( this.groupSettings == null )
				{
					this.groupSettings = new DockableGroupPaneSettings();
					this.groupSettings.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.groupSettings;
			}
		}

		internal bool HasGroupSettings { get { return this.groupSettings != null; } }

		[Browsable( false )]
		public DockableGroupPaneSettingsResolved GroupSettingsResolved
		{
			get { return new DockableGroupPaneSettingsResolved( this ); }
		}

		// The pane a tab group shows: the one chosen last, else the first visible one.
		[Browsable( false )]
		public DockablePaneBase SelectedTabPane
		{
			get
			{
				if ( this.selectedTabPane != null && this.Panes.Contains( this.selectedTabPane ) && this.selectedTabPane.IsVisible )
					return this.selectedTabPane;
				foreach ( DockablePaneBase pane in this.Panes )
				{
					if ( pane.IsVisible )
						return pane;
				}
				return null;
			}
			set
			{
				if ( value == this.selectedTabPane )
					return;
				this.selectedTabPane = value;
				if ( this.tabInfo != null && value != null && this.tabInfo.Tabs.Contains( value.Tab ) )
					this.tabInfo.SelectedTab = value.Tab;
				this.PropertyChanged( PropertyIds.SelectedTab );
			}
		}

		[Browsable( false )]
		public DockTabInfo TabInfo
		{
			get
			{
				if ( this.tabInfo == null )
				{
					this.tabInfo = new DockTabInfo( this );
					foreach ( DockablePaneBase pane in this.Panes )
						this.tabInfo.Tabs.Add( pane.Tab );
					DockablePaneBase selected = this.SelectedTabPane;
					if ( selected != null )
						this.tabInfo.SelectedTab = selected.Tab;
				}
				return this.tabInfo;
			}
		}

		internal void OnPaneAdded( DockablePaneBase pane )
		{
			if ( this.tabInfo != null )
				this.tabInfo.Tabs.Insert( pane.Tab, this.FindFlagIndex( pane ) );
		}

		internal void OnPaneRemoved( DockablePaneBase pane )
		{
			if ( this.tabInfo != null )
				this.tabInfo.Tabs.Remove( pane.Tab );
			if ( this.selectedTabPane == pane )
				this.selectedTabPane = null;
		}

		// Where the pane's tab goes among the tabs this group still shows.
		internal int FindFlagIndex( DockablePaneBase pane )
		{
			int index = 0;
			foreach ( DockablePaneBase p in this.Panes )
			{
				if ( p == pane )
					break;
				if ( this.tabInfo != null && this.tabInfo.Tabs.Contains( p.Tab ) )
					index++;
			}
			return index;
		}

		public override bool IsActive
		{
			get
			{
				foreach ( DockablePaneBase pane in this.Panes )
				{
					if ( pane.IsActive )
						return true;
				}
				return false;
			}
		}

		public override bool IsVisible
		{
			get
			{
				if ( this.Closed || this.Manager == null )
					return false;
				foreach ( DockablePaneBase pane in this.Panes )
				{
					if ( pane.IsVisible )
						return true;
				}
				return false;
			}
		}

		internal protected override bool IsUnpinned
		{
			get
			{
				foreach ( DockablePaneBase pane in this.Panes )
				{
					if ( !pane.IsUnpinned )
						return false;
				}
				return this.Panes.Count > 0;
			}
		}

		internal protected override DockControlBase ContainingControl
		{
			get { return this.Parent != null ? this.Parent.ContainingControl : null; }
		}

		public override bool Activate()
		{
			DockablePaneBase pane = this.childPaneStyle == ChildPaneStyle.TabGroup ? this.SelectedTabPane : null;
			if ( pane == null )
			{
				foreach ( DockablePaneBase p in this.Panes )
				{
					if ( p.IsVisible )
					{
						pane = p;
						break;
					}
				}
			}
			return pane != null && pane.Activate();
		}

		internal protected override void InitControl( UltraDockManager manager )
		{
			base.InitControl( manager );
			foreach ( DockablePaneBase pane in this.Panes )
				pane.InitControl( manager );
		}

		// A group holds any pane but a dock area and its own ancestors.
		internal protected override bool CanParent( DockablePaneBase pane )
		{
			if ( pane == null || pane is DockAreaPane )
				return false;
			for ( DockablePaneBase p = this; p != null; p = p.Parent )
			{
				if ( p == pane )
					return false;
			}
			return true;
		}

		internal protected override DockablePaneBase CreateNewPane()
		{
			return new DockableGroupPane();
		}

		internal protected override void HideControls()
		{
			foreach ( DockablePaneBase pane in this.Panes )
				pane.HideControls();
		}

		internal protected override void InitializeFrom( DockablePaneBase source, PropertyCategories categories )
		{
			base.InitializeFrom( source, categories );
			DockableGroupPane group = source as DockableGroupPane;
			if ( group != null && ( categories & PropertyCategories.General ) != 0 )
				this.childPaneStyle = group.childPaneStyle;
		}

		public override string ToString()
		{
			return string.Format( "{0} ({1})", this.GetType().Name, this.childPaneStyle );
		}
	}

	// The root of a pane tree, docked to one side of the host control or floating.
	[Serializable()]
	public class DockAreaPane : DockableGroupPane
	{
		public static readonly Point UseSystemDefaults = new Point( int.MinValue, int.MinValue );

		private DockedLocation dockedLocation;
		private Point floatingLocation = UseSystemDefaults;
		private DockedLocation dockedLocationBeforeFloat = DockedLocation.DockedLeft;
		[NonSerialized] private WindowDockingArea container;

		public DockAreaPane( DockedLocation dockedLocation )
		{
			this.dockedLocation = dockedLocation;
		}

		public DockAreaPane( DockedLocation dockedLocation, Guid internalId ) : base( internalId, Guid.Empty, -1, Guid.Empty, -1 )
		{
			this.dockedLocation = dockedLocation;
		}

		protected DockAreaPane( SerializationInfo info, StreamingContext context ) : base( info, context )
		{
			foreach ( SerializationEntry entry in info )
			{
				if ( entry.Name == "DockedLocation" )
					this.dockedLocation = (DockedLocation)Utils.DeserializeProperty( entry, typeof( DockedLocation ), this.dockedLocation );
				else if ( entry.Name == "FloatingLocation" )
					this.floatingLocation = (Point)Utils.DeserializeProperty( entry, typeof( Point ), this.floatingLocation );
			}
		}

		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			base.GetObjectData( info, context );
			Utils.SerializeProperty( info, "DockedLocation", this.dockedLocation );
			Utils.SerializeProperty( info, "FloatingLocation", this.floatingLocation );
		}

		public static DockStyle DockedLocationToDockStyle( DockedLocation location )
		{
			switch ( location )
			{
				case DockedLocation.DockedLeft: return DockStyle.Left;
				case DockedLocation.DockedRight: return DockStyle.Right;
				case DockedLocation.DockedTop: return DockStyle.Top;
				case DockedLocation.DockedBottom: return DockStyle.Bottom;
				default: return DockStyle.Fill;
			}
		}

		public DockedLocation DockedLocation
		{
			get { return this.dockedLocation; }
			set
			{
				if ( value == this.dockedLocation )
					return;
				this.dockedLocation = value;
				if ( this.Manager != null )
					this.Manager.OnDockedLocationChanged( this );
				this.PropertyChanged( PropertyIds.DockedLocation );
			}
		}

		public Point FloatingLocation
		{
			get { return this.floatingLocation; }
			set
			{
				if ( value == this.floatingLocation )
					return;
				this.floatingLocation = value;
				this.NotifyPropChange( PropertyIds.DockedLocation );
			}
		}

		// Where a floating area docks again.
		internal DockedLocation DockedLocationBeforeFloat
		{
			get { return this.dockedLocationBeforeFloat; }
			set { this.dockedLocationBeforeFloat = value; }
		}

		internal WindowDockingArea Container
		{
			get { return this.container; }
			set { this.container = value; }
		}

		internal protected override DockControlBase ContainingControl { get { return this.container; } }

		internal override void OnSizeChanged()
		{
			if ( this.container != null )
				( (IDockAreaHost)this.container ).PaneSizeChanged( this.Size );
		}

		// A floating area is kept between the system's smallest window and the host's screen.
		internal Size MinimumSizeResolved { get { return SystemInformation.MinimumWindowSize; } }

		internal Size MaximumSizeResolved
		{
			get { return this.Manager != null && this.Manager.HostControl != null ? Screen.FromControl( this.Manager.HostControl ).WorkingArea.Size : Size.Empty; }
		}

		internal protected override DockablePaneBase CreateNewPane()
		{
			return new DockAreaPane( this.dockedLocation );
		}
	}

	// The child panes of a group.
	[Serializable()]
	public class DockablePanesCollection : KeyedSubObjectsCollectionBase
	{
		[NonSerialized] private DockableGroupPane owner;

		internal DockablePanesCollection( DockableGroupPane owner )
		{
			this.owner = owner;
		}

		protected override object[] CreateArray()
		{
			return new DockablePaneBase[this.Count];
		}

		public void AddRange( DockablePaneBase[] panes )
		{
			foreach ( DockablePaneBase pane in panes )
				this.Insert( this.Count, pane );
		}

		public int Add( DockablePaneBase pane )
		{
			return this.Insert( this.Count, pane );
		}

		// Moves the pane out of any other group into the owner, at the index.
		public int Insert( int index, DockablePaneBase pane )
		{
			if ( pane == null )
				throw new ArgumentNullException( "pane" );
			if ( this.Contains( pane ) )
				return this.IndexOf( pane );
			if ( !this.owner.CanParent( pane ) )
				throw new NotSupportedException( ResourceStrings.GetString( "LE_V2_Exception_5" ) );
			if ( pane.Parent != null )
				pane.Parent.Panes.Remove( pane );
			index = Math.Max( 0, Math.Min( index, this.Count ) );
			this.InternalInsert( index, pane );
			pane.SetParent( this.owner );
			pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			this.owner.OnPaneAdded( pane );
			if ( this.owner.Manager != null )
				this.owner.Manager.OnPaneAdded( pane );
			this.NotifyPropChange( PropertyIds.Panes );
			return index;
		}

		public void Remove( DockablePaneBase pane )
		{
			if ( !this.Contains( pane ) )
				return;
			pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalRemove( pane );
			pane.SetParent( null );
			this.owner.OnPaneRemoved( pane );
			pane.HideControls();
			this.NotifyPropChange( PropertyIds.Panes );
		}

		public int GetVisibleCount()
		{
			int count = 0;
			foreach ( DockablePaneBase pane in this )
			{
				if ( pane.IsVisible )
					count++;
			}
			return count;
		}

		public new DockablePaneBaseEnumerator GetEnumerator()
		{
			return new DockablePaneBaseEnumerator( this );
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( PropertyIds.Panes, propChange );
		}
	}

	public class DockablePaneBaseEnumerator : DisposableObjectEnumeratorBase
	{
		public DockablePaneBaseEnumerator( DockablePanesCollection collection ) : base( collection )
		{
		}

		public new DockablePaneBase Current { get { return (DockablePaneBase)base.Current; } }
	}

	// The dock manager's root panes.
	[Serializable()]
	public class DockAreasCollection : KeyedSubObjectsCollectionBase
	{
		[NonSerialized] private UltraDockManager manager;

		internal DockAreasCollection( UltraDockManager manager )
		{
			this.manager = manager;
		}

		protected override object[] CreateArray()
		{
			return new DockAreaPane[this.Count];
		}

		public void AddRange( DockAreaPane[] panes )
		{
			foreach ( DockAreaPane pane in panes )
				this.Add( pane );
		}

		public int Add( DockAreaPane pane )
		{
			if ( pane == null )
				throw new ArgumentNullException( "pane" );
			if ( this.Contains( pane ) )
				return this.IndexOf( pane );
			int index = this.InternalAdd( pane );
			pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			this.manager.OnPaneAdded( pane );
			this.NotifyPropChange( PropertyIds.DockAreas );
			return index;
		}

		public void Remove( DockAreaPane pane )
		{
			if ( !this.Contains( pane ) )
				return;
			pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalRemove( pane );
			this.manager.OnAreaRemoved( pane );
			this.NotifyPropChange( PropertyIds.DockAreas );
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( PropertyIds.DockAreas, propChange );
		}
	}
}
