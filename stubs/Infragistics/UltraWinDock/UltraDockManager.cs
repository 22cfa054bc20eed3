// Stands in for the dock manager component: it holds the dock areas and control panes the form's
// designer code builds, finds or makes the docking controls that show them (docked areas, dockable
// windows, unpinned tab areas, the flyout and floating windows), keeps them laid out and raises the
// dock events.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinDock.Design;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{
	[ToolboxItem( true )]
	[Designer( typeof( UltraDockManagerDesigner ) )]
	[DesignerSerializer( typeof( DockManagerSerializer ), typeof( CodeDomSerializer ) )]
	public class UltraDockManager : Component, ISupportInitialize, IUltraControl, IImageListProvider
	{
		internal delegate bool PaneMatchHandler( DockablePaneBase pane );

		private static readonly object[] EventKeys = new object[Enum.GetValues( typeof( DockManagerEventIds ) ).Length];

		private ContainerControl hostControl;
		private DockAreasCollection dockAreas;
		private DockableControlPanesCollection controlPanes;
		private PaneSettings defaultPaneSettings;
		private DockableGroupPaneSettings defaultGroupSettings;
		private AppearancesCollection appearances;
		private int splitterBarWidth = 4;
		private bool enabled = true, hotTracking = true, animationEnabled = true, alphaBlendEnabled = true, hideFloatingWindowsAtDesignTime;
		private int autoHideDelay = 500;
		private ImageList imageList;
		private ScaleImage scaleImages = ScaleImage.OnlyWhenNeeded;
		private CaptionStyle captionStyle = CaptionStyle.Default;
		private UIElementButtonStyle captionButtonStyle = UIElementButtonStyle.Default;
		private CaptionButtonAlignment captionButtonAlignment = CaptionButtonAlignment.Far;
		private UIElementBorderStyle borderStyleSplitterBars = UIElementBorderStyle.Default;
		private UIElementBorderStyle borderStyleUnpinnedTabArea = UIElementBorderStyle.Default;
		private Cursor cursor;
		private int initCount;
		private bool isInitializing, isInitializingCollections, isRefreshing, isDisposing, isUnhooking;
		private DragController dragManager;
		private DockEventManager eventManager;
		private List<WindowDockingArea> windowDockingAreas = new List<WindowDockingArea>();
		private List<DockableWindow> dockableWindows = new List<DockableWindow>();
		private List<UnpinnedTabArea> unpinnedTabAreas = new List<UnpinnedTabArea>();
		private List<FloatingWindowContainer> floatingWindows = new List<FloatingWindowContainer>();
		private AutoHideControl autoHideControl;
		private System.Windows.Forms.ToolTip toolTip;
		private Control toolTipControl;

		static UltraDockManager()
		{
			for ( int i = 0; i < EventKeys.Length; i++ )
				EventKeys[i] = new object();
		}

		public UltraDockManager()
		{
		}

		public UltraDockManager( IContainer container ) : this()
		{
			container.Add( this );
		}

		#region Events

		private void AddHandler( DockManagerEventIds id, Delegate value ) { this.Events.AddHandler( EventKeys[(int)id], value ); }

		private void RemoveHandler( DockManagerEventIds id, Delegate value ) { this.Events.RemoveHandler( EventKeys[(int)id], value ); }

		public event CancelablePaneEventHandler BeforeToggleDockState
		{
			add { this.AddHandler( DockManagerEventIds.BeforeToggleDockState, value ); }
			remove { this.RemoveHandler( DockManagerEventIds.BeforeToggleDockState, value ); }
		}

		public event PaneEventHandler AfterToggleDockState
		{
			add { this.AddHandler( DockManagerEventIds.AfterToggleDockState, value ); }
			remove { this.RemoveHandler( DockManagerEventIds.AfterToggleDockState, value ); }
		}

		public event CancelablePanesEventHandler BeforeSplitterDrag
		{
			add { this.AddHandler( DockManagerEventIds.BeforeSplitterDrag, value ); }
			remove { this.RemoveHandler( DockManagerEventIds.BeforeSplitterDrag, value ); }
		}

		public event PanesEventHandler AfterSplitterDrag
		{
			add { this.AddHandler( DockManagerEventIds.AfterSplitterDrag, value ); }
			remove { this.RemoveHandler( DockManagerEventIds.AfterSplitterDrag, value ); }
		}

		public event CancelableControlPaneEventHandler BeforeShowFlyout
		{
			add { this.AddHandler( DockManagerEventIds.BeforeShowFlyout, value ); }
			remove { this.RemoveHandler( DockManagerEventIds.BeforeShowFlyout, value ); }
		}

		public event ControlPaneEventHandler AfterHideFlyout
		{
			add { this.AddHandler( DockManagerEventIds.AfterHideFlyout, value ); }
			remove { this.RemoveHandler( DockManagerEventIds.AfterHideFlyout, value ); }
		}

		private DockEventManager EventManager
		{
			get
			{
				if ( this.eventManager == null )
					this.eventManager = new DockEventManager( this );
				return this.eventManager;
			}
		}

		// Calls the handlers of the event unless that event is switched off.
		internal void RaiseDockManagerEvent( DockManagerEventIds id, EventArgs e )
		{
			if ( !this.EventManager.IsEventEnabled( id ) )
				return;
			Delegate handler = this.Events[EventKeys[(int)id]];
			if ( handler == null )
				return;
			this.EventManager.BeginEventProgress( id );
			try
			{
				handler.DynamicInvoke( this, e );
			}
			finally
			{
				this.EventManager.EndEventProgress( id );
			}
		}

		internal void axm( DockManagerEventIds id, EventArgs e )
		{
			this.RaiseDockManagerEvent( id, e );
		}

		#endregion

		#region Properties

		[DefaultValue( null )]
		public ContainerControl HostControl
		{
			get { return this.hostControl; }
			set
			{
				if ( value == this.hostControl )
					return;
				this.hostControl = value;
				this.InitializeLayout();
			}
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public DockAreasCollection DockAreas
		{
			get
			{
				if ( this.dockAreas == null )
				{
					this.dockAreas = new DockAreasCollection( this );
					this.dockAreas.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.OnDockAreasChanged );
				}
				return this.dockAreas;
			}
		}

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public DockableControlPanesCollection ControlPanes
		{
			get
			{
				if ( this.controlPanes == null )
				{
					this.controlPanes = new DockableControlPanesCollection();
					this.controlPanes.AttachManager( this );
				}
				return this.controlPanes;
			}
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public PaneSettings DefaultPaneSettings
		{
			get
			{
				if ( this.defaultPaneSettings == null )
				{
					this.defaultPaneSettings = new PaneSettings();
					this.defaultPaneSettings.AttachToDockManager( this );
					this.defaultPaneSettings.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.OnDockAreasChanged );
				}
				return this.defaultPaneSettings;
			}
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public DockableGroupPaneSettings DefaultGroupSettings
		{
			get
			{
				if ( this.defaultGroupSettings == null )
				{
					this.defaultGroupSettings = new DockableGroupPaneSettings();
					this.defaultGroupSettings.AttachToDockManager( this );
					this.defaultGroupSettings.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.OnDockAreasChanged );
				}
				return this.defaultGroupSettings;
			}
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearancesCollection Appearances
		{
			get
			{
				if ( this.appearances == null )
					this.appearances = new AppearancesCollection( this );
				return this.appearances;
			}
		}

		// The width of the bars that resize docked areas and the panes in them.
		[DefaultValue( 4 )]
		public int SplitterBarWidth
		{
			get { return this.splitterBarWidth; }
			set
			{
				if ( value < 0 )
					throw new ArgumentOutOfRangeException( "value" );
				if ( value == this.splitterBarWidth )
					return;
				this.splitterBarWidth = value;
				foreach ( WindowDockingArea area in this.windowDockingAreas )
				{
					if ( area.DockAreaPane != null )
						( (IDockAreaHost)area ).PaneSizeChanged( area.DockAreaPane.Size );
				}
				this.RefreshLayout();
			}
		}

		[DefaultValue( true )]
		public bool Enabled
		{
			get { return this.enabled; }
			set
			{
				this.enabled = value;
				foreach ( Control control in this.DockControls )
					control.Enabled = value;
			}
		}

		[DefaultValue( true )]
		public bool HotTracking { get { return this.hotTracking; } set { this.hotTracking = value; } }

		[DefaultValue( true )]
		public bool AnimationEnabled { get { return this.animationEnabled; } set { this.animationEnabled = value; } }

		[DefaultValue( true )]
		public bool AlphaBlendEnabled { get { return this.alphaBlendEnabled; } set { this.alphaBlendEnabled = value; } }

		// Milliseconds a flyout stays open after the mouse has left it.
		[DefaultValue( 500 )]
		public int AutoHideDelay { get { return this.autoHideDelay; } set { this.autoHideDelay = Math.Max( 1, value ); } }

		[DefaultValue( null )]
		public ImageList ImageList { get { return this.imageList; } set { this.imageList = value; } }

		[DefaultValue( ScaleImage.OnlyWhenNeeded )]
		public ScaleImage ScaleImages { get { return this.scaleImages; } set { this.scaleImages = value; } }

		[DefaultValue( CaptionStyle.Default )]
		public CaptionStyle CaptionStyle { get { return this.captionStyle; } set { this.captionStyle = value; this.RefreshLayout(); } }

		[Browsable( false )]
		public CaptionStyle CaptionStyleResolved { get { return this.captionStyle == CaptionStyle.Default ? CaptionStyle.VSNet : this.captionStyle; } }

		[DefaultValue( UIElementButtonStyle.Default )]
		public UIElementButtonStyle CaptionButtonStyle { get { return this.captionButtonStyle; } set { this.captionButtonStyle = value; } }

		[Browsable( false )]
		public UIElementButtonStyle CaptionButtonStyleResolved { get { return this.captionButtonStyle == UIElementButtonStyle.Default ? UIElementButtonStyle.Flat : this.captionButtonStyle; } }

		[DefaultValue( CaptionButtonAlignment.Far )]
		public CaptionButtonAlignment CaptionButtonAlignment { get { return this.captionButtonAlignment; } set { this.captionButtonAlignment = value; this.RefreshLayout(); } }

		[DefaultValue( UIElementBorderStyle.Default )]
		public UIElementBorderStyle BorderStyleSplitterBars { get { return this.borderStyleSplitterBars; } set { this.borderStyleSplitterBars = value; this.RefreshLayout(); } }

		[Browsable( false )]
		public UIElementBorderStyle BorderStyleSplitterBarsResolved { get { return this.borderStyleSplitterBars == UIElementBorderStyle.Default ? UIElementBorderStyle.None : this.borderStyleSplitterBars; } }

		[DefaultValue( UIElementBorderStyle.Default )]
		public UIElementBorderStyle BorderStyleUnpinnedTabArea { get { return this.borderStyleUnpinnedTabArea; } set { this.borderStyleUnpinnedTabArea = value; } }

		[Browsable( false )]
		public UIElementBorderStyle BorderStyleUnpinnedTabAreaResolved { get { return this.borderStyleUnpinnedTabArea == UIElementBorderStyle.Default ? UIElementBorderStyle.None : this.borderStyleUnpinnedTabArea; } }

		private Size ImageSizeResolved { get { return this.imageList != null ? this.imageList.ImageSize : new Size( 16, 16 ); } }

		internal Size ImageSizeTabResolved { get { return this.ImageSizeResolved; } }

		internal Size ImageSizeCaptionResolved { get { return this.ImageSizeResolved; } }

		[DefaultValue( null )]
		public Cursor Cursor { get { return this.cursor; } set { this.cursor = value; } }

		[DefaultValue( false )]
		public bool HideFloatingWindowsAtDesignTime
		{
			get { return this.hideFloatingWindowsAtDesignTime; }
			set
			{
				this.hideFloatingWindowsAtDesignTime = value;
				foreach ( FloatingWindowContainer window in this.floatingWindows )
					window.Visible = this.IsVisible( window );
			}
		}

		// The VS.NET caption style draws its borders flat.
		bool IUltraControl.IsFlatMode { get { return this.CaptionStyleResolved == CaptionStyle.VSNet; } }

		internal DragController DragManager
		{
			get
			{
				if ( this.dragManager == null )
					this.dragManager = new DragController();
				return this.dragManager;
			}
		}

		[Browsable( false )]
		public AutoHideControl AutoHideControl
		{
			get
			{
				if ( this.autoHideControl == null && this.hostControl != null )
				{
					this.autoHideControl = new AutoHideControl();
					this.autoHideControl.Owner = this;
					this.autoHideControl.Visible = false;
					this.hostControl.Controls.Add( this.autoHideControl );
				}
				return this.autoHideControl;
			}
		}

		[Browsable( false )]
		public WindowDockingArea[] WindowDockingAreas { get { return this.windowDockingAreas.ToArray(); } }

		[Browsable( false )]
		public DockableWindow[] DockableWindows { get { return this.dockableWindows.ToArray(); } }

		[Browsable( false )]
		public UnpinnedTabArea[] UnpinnedTabAreas { get { return this.unpinnedTabAreas.ToArray(); } }

		private IEnumerable<DockControlBase> DockControls
		{
			get
			{
				foreach ( WindowDockingArea area in this.windowDockingAreas ) yield return area;
				foreach ( DockableWindow window in this.dockableWindows ) yield return window;
				foreach ( UnpinnedTabArea tabArea in this.unpinnedTabAreas ) yield return tabArea;
				if ( this.autoHideControl != null ) yield return this.autoHideControl;
			}
		}

		[Browsable( false )]
		public DockableControlPane FlyoutPane { get { return this.autoHideControl != null ? this.autoHideControl.FlyoutPane : null; } }

		internal bool IsDesignMode { get { return this.DesignMode; } }

		internal bool IsDisposing { get { return this.isDisposing; } }

		internal bool IsUnhooking { get { return this.isUnhooking; } }

		internal bool InitializingComponent { get { return this.initCount > 0; } }

		internal bool IsInitializing { get { return this.isInitializing; } }

		internal bool IsInitializingCollections { get { return this.isInitializingCollections; } }

		internal bool IsUpdating { get { return this.initCount > 0 || this.isInitializing; } }

		// The part of the host the docked areas leave free.
		internal Rectangle InnerDockAreaBounds { get { return this.InnerBounds( true ); } }

		// The part of the host inside the unpinned tab areas.
		internal Rectangle InnerUnpinnedTabAreaBounds { get { return this.InnerBounds( false ); } }

		private Rectangle InnerBounds( bool includeDockAreas )
		{
			if ( this.hostControl == null )
				return Rectangle.Empty;
			Rectangle rect = this.hostControl.DisplayRectangle;
			List<Control> docked = new List<Control>( this.unpinnedTabAreas.ToArray() );
			if ( includeDockAreas )
				docked.AddRange( this.windowDockingAreas.ToArray() );
			foreach ( Control control in docked )
			{
				if ( !control.Visible || control.Parent != this.hostControl )
					continue;
				switch ( control.Dock )
				{
					case DockStyle.Left: rect.X += control.Width; rect.Width -= control.Width; break;
					case DockStyle.Right: rect.Width -= control.Width; break;
					case DockStyle.Top: rect.Y += control.Height; rect.Height -= control.Height; break;
					case DockStyle.Bottom: rect.Height -= control.Height; break;
				}
			}
			return rect;
		}

		ImageList IImageListProvider.ImageList { get { return this.imageList; } }

		#endregion

		#region Initialization and layout

		public void BeginInit()
		{
			this.initCount++;
		}

		public void EndInit()
		{
			if ( this.initCount > 0 && --this.initCount == 0 )
				this.InitializeLayout();
		}

		internal void PrepareForLayout()
		{
			this.InitializeLayout();
		}

		// Takes in the docking controls the designer code gave this manager and shows every dock area.
		private void InitializeLayout()
		{
			if ( this.hostControl == null || this.initCount > 0 || this.isInitializing || this.isDisposing )
				return;
			this.isInitializing = true;
			try
			{
				this.RegisterDockControls( this.hostControl );
				this.isInitializingCollections = true;
				foreach ( DockAreaPane area in this.DockAreas )
					this.InitArea( area );
				this.isInitializingCollections = false;
				foreach ( UnpinnedTabArea tabArea in this.unpinnedTabAreas )
					tabArea.UpdateTabAreaSize();
				if ( this.autoHideControl != null && this.autoHideControl.FlyoutPane == null )
					this.autoHideControl.Visible = false;
			}
			finally
			{
				this.isInitializing = this.isInitializingCollections = false;
			}
			this.RefreshLayout();
		}

		private void RegisterDockControls( Control parent )
		{
			foreach ( Control control in parent.Controls )
			{
				DockControlBase dockControl = control as DockControlBase;
				if ( dockControl == null || dockControl.Owner != this )
					continue;
				if ( control is WindowDockingArea && !this.windowDockingAreas.Contains( (WindowDockingArea)control ) )
					this.windowDockingAreas.Add( (WindowDockingArea)control );
				else if ( control is DockableWindow && !this.dockableWindows.Contains( (DockableWindow)control ) )
					this.dockableWindows.Add( (DockableWindow)control );
				else if ( control is UnpinnedTabArea && !this.unpinnedTabAreas.Contains( (UnpinnedTabArea)control ) )
					this.unpinnedTabAreas.Add( (UnpinnedTabArea)control );
				else if ( control is AutoHideControl )
					this.autoHideControl = (AutoHideControl)control;
				this.RegisterDockControls( control );
			}
		}

		// All control panes below the pane, in order.
		private static IEnumerable<DockableControlPane> ControlPanesOf( DockablePaneBase pane )
		{
			DockableControlPane controlPane = pane as DockableControlPane;
			if ( controlPane != null )
				yield return controlPane;
			DockableGroupPane group = pane as DockableGroupPane;
			if ( group != null )
			{
				foreach ( DockablePaneBase child in group.Panes )
				{
					foreach ( DockableControlPane p in ControlPanesOf( child ) )
						yield return p;
				}
			}
		}

		// A pane added to a dock area already shown gets its windows at once.
		internal void OnPaneAdded( DockablePaneBase pane )
		{
			if ( this.hostControl != null && this.initCount == 0 && !this.isInitializing && pane.DockAreaPane != null && this.DockAreas.Contains( pane.DockAreaPane ) )
			{
				this.InitArea( pane.DockAreaPane );
				this.RefreshLayout();
			}
		}

		// Gives the area a docking control and each of its control panes a dockable window in it.
		private void InitArea( DockAreaPane area )
		{
			area.InitControl( this );
			WindowDockingArea host = area.Container;
			foreach ( DockableControlPane pane in ControlPanesOf( area ) )
			{
				if ( !this.ControlPanes.Contains( pane ) )
					this.ControlPanes.Add( pane );
				if ( pane.Container == null )
				{
					DockableWindow window = null;
					foreach ( DockableWindow w in this.dockableWindows )
					{
						if ( w.ControlPane == null && pane.Control != null && pane.Control.Parent == w )
							window = w;
					}
					if ( window == null )
					{
						window = new DockableWindow();
						window.Owner = this;
						this.dockableWindows.Add( window );
					}
					pane.Container = window;
				}
				if ( host == null && pane.Container.Parent is WindowDockingArea && ( (WindowDockingArea)pane.Container.Parent ).DockAreaPane == null )
					host = (WindowDockingArea)pane.Container.Parent;
			}
			if ( host == null )
			{
				foreach ( WindowDockingArea w in this.windowDockingAreas )
				{
					if ( w.DockAreaPane == null && ( w.DockAreaPaneId == area.InternalIdString || w.Controls.Count == 0 ) )
						host = w;
				}
			}
			if ( host == null )
			{
				host = new WindowDockingArea();
				host.Owner = this;
				this.windowDockingAreas.Add( host );
			}
			if ( host.Parent == null )
				this.hostControl.Controls.Add( host );
			area.Container = host;
			foreach ( DockableControlPane pane in ControlPanesOf( area ) )
			{
				if ( pane.Pinned && pane.Container.Parent != host )
					this.SetControlParent( pane.Container, host );
				else if ( !pane.Pinned && pane.Tab.TabInfo == pane.Parent.TabInfo )
					this.SynchPaneAfterUnpinned( pane );
			}
			if ( host.DockAreaPane != area )
				host.DockAreaPane = area;
			if ( area.DockedLocation == DockedLocation.Floating )
				this.UpdateAreaHost( area );
		}

		// Frees the removed area's panes, windows and docking control.
		internal void OnAreaRemoved( DockAreaPane area )
		{
			foreach ( DockableControlPane pane in new List<DockableControlPane>( ControlPanesOf( area ) ) )
			{
				if ( this.ControlPanes.Contains( pane ) )
					this.ControlPanes.Remove( pane );
			}
			WindowDockingArea host = area.Container;
			area.Container = null;
			if ( host == null )
				return;
			this.windowDockingAreas.Remove( host );
			FloatingWindowContainer window = host.Parent as FloatingWindowContainer;
			host.Dispose();
			if ( window != null )
			{
				this.floatingWindows.Remove( window );
				window.Dispose();
			}
		}

		internal void OnDockedLocationChanged( DockAreaPane area )
		{
			if ( area.Container == null || this.hostControl == null )
				return;
			this.UpdateAreaHost( area );
			this.RefreshLayout();
		}

		// Puts a floating area's docking control into the area's floating window, at the area's
		// size; a docked one goes back on the host at its side, and the floating window hides.
		private void UpdateAreaHost( DockAreaPane area )
		{
			WindowDockingArea host = area.Container;
			FloatingWindowContainer window = this.floatingWindows.Find( delegate( FloatingWindowContainer w ) { return w.DockAreaPane == area; } );
			Size size = area.Size;
			host.Dock = DockStyle.None;
			host.Size = size;
			if ( area.DockedLocation != DockedLocation.Floating )
			{
				this.SetControlParent( host, this.hostControl );
				host.DockAreaPane = null;
				host.DockAreaPane = area;
				if ( window != null )
					window.SyncWithPane();
				return;
			}
			if ( window == null )
			{
				window = new FloatingWindowContainer();
				this.floatingWindows.Add( window );
				window.AttachDockAreaPane( area );
			}
			this.SetControlParent( host, window );
			host.Dock = DockStyle.Fill;
			window.SyncWithPane();
			if ( window.Visible && window.Owner == null )
				window.Owner = this.hostControl.FindForm();
		}

		private void OnDockAreasChanged( PropChangeInfo propChange )
		{
			this.RefreshLayout();
		}

		// Lays every docking control out again: the docked areas place their windows, the windows their controls.
		internal void RefreshLayout()
		{
			if ( this.hostControl == null || this.initCount > 0 || this.isInitializing || this.isRefreshing || this.isDisposing )
				return;
			this.isRefreshing = true;
			try
			{
				foreach ( DockControlBase control in new List<DockControlBase>( this.DockControls ) )
				{
					IUltraControlElement element = control;
					if ( element.MainUIElement != null )
						element.MainUIElement.DirtyChildElements( true );
					if ( control is WindowDockingArea )
						control.Visible = this.IsDockedWindowVisible( (WindowDockingArea)control );
					control.PerformLayout();
				}
			}
			finally
			{
				this.isRefreshing = false;
			}
		}

		internal bool IsDockedWindowVisible( WindowDockingArea area )
		{
			DockAreaPane pane = area.DockAreaPane;
			return pane != null && pane.IsVisible && ( pane.DockedLocation != DockedLocation.Floating || this.IsVisible( area.Parent as FloatingWindowContainer ) );
		}

		internal bool IsVisible( FloatingWindowContainer window )
		{
			return window != null && window.DockAreaPane != null && window.DockAreaPane.DockedLocation == DockedLocation.Floating
				&& window.DockAreaPane.IsVisible && !( this.IsDesignMode && this.hideFloatingWindowsAtDesignTime );
		}

		internal bool IsUnpinnedTabAreaNeeded( UnpinnedTabArea tabArea )
		{
			return tabArea.TabGroups.Count > 0;
		}

		#endregion

		#region Controls

		internal void SetControlParent( Control control, Control parent )
		{
			if ( control.Parent != parent )
				parent.Controls.Add( control );
		}

		internal void ReparentControl( Control control, Control parent )
		{
			this.SetControlParent( control, parent );
		}

		// The control with the name somewhere on the host.
		internal Control GetControl( string name, bool throwIfMissing )
		{
			Control[] found = this.hostControl != null && name != null ? this.hostControl.Controls.Find( name, true ) : new Control[0];
			if ( found.Length == 0 && throwIfMissing )
				throw new ArgumentException( ResourceStrings.GetString( "LE_V2_Exception_4" ), "name" );
			return found.Length > 0 ? found[0] : null;
		}

		public DockableControlPane PaneFromControl( Control control )
		{
			return this.ControlPanes[control];
		}

		// Frees the pane's control and window.
		internal void UninitPane( DockableControlPane pane )
		{
			DockableWindow window = pane.Container;
			pane.Container = null;
			if ( window != null )
			{
				this.dockableWindows.Remove( window );
				window.Dispose();
			}
		}

		internal void RemoveControl( Control control, Control newParent )
		{
			DockableControlPane pane = this.ControlPanes[control];
			if ( pane != null )
			{
				if ( pane.Parent != null )
					pane.Parent.Panes.Remove( pane );
				this.ControlPanes.Remove( pane );
			}
			this.SetControlParent( control, newParent );
		}

		internal bool IsBuiltInPane( Control control )
		{
			DockControlBase dockControl = control as DockControlBase;
			return dockControl != null && dockControl.Owner == this;
		}

		internal Component GetDockControlPane( DockedSide side )
		{
			return this.GetUnpinnedTabArea( (DockStyle)Enum.Parse( typeof( DockStyle ), side.ToString() ) );
		}

		internal string GetDockAreaSiteName( DockedSide side )
		{
			return "_" + this.hostControl.Name + "UnpinnedTabArea" + side;
		}

		internal string GetAutoHideControlSiteName()
		{
			return "_" + this.hostControl.Name + "AutoHideControl";
		}

		private UnpinnedTabArea GetUnpinnedTabArea( DockStyle side )
		{
			foreach ( UnpinnedTabArea tabArea in this.unpinnedTabAreas )
			{
				if ( tabArea.Dock == side )
					return tabArea;
			}
			UnpinnedTabArea created = new UnpinnedTabArea();
			created.Owner = this;
			created.Dock = side;
			this.unpinnedTabAreas.Add( created );
			this.hostControl.Controls.Add( created );
			return created;
		}

		#endregion

		#region Panes

		// Walks every pane of every dock area until the match accepts one.
		internal DockablePaneBase FindPane( PaneMatchHandler match )
		{
			Stack<DockablePaneBase> stack = new Stack<DockablePaneBase>();
			foreach ( DockAreaPane area in this.DockAreas )
				stack.Push( area );
			while ( stack.Count > 0 )
			{
				DockablePaneBase pane = stack.Pop();
				if ( match( pane ) )
					return pane;
				DockableGroupPane group = pane as DockableGroupPane;
				if ( group != null )
				{
					foreach ( DockablePaneBase child in group.Panes )
						stack.Push( child );
				}
			}
			return null;
		}

		// The innermost element of the docking controls under the point, in screen coordinates.
		internal UIElement ElementFromPoint( Point point )
		{
			return new PaneSearch( this ).Search( point );
		}

		internal bool IsPaneActive( DockableControlPane pane )
		{
			return pane.ContainsFocus;
		}

		// Shows the pane (its tab, or its flyout) and gives its control the focus.
		internal bool ActivatePane( DockableControlPane pane )
		{
			if ( pane.Parent != null && pane.Parent.ChildPaneStyle == ChildPaneStyle.TabGroup && pane.IsVisible )
				pane.Parent.SelectedTabPane = pane;
			else if ( pane.IsUnpinned && !this.IsFlyoutPaneDisplayed( pane ) )
				this.ShowFlyout( pane, false, false );
			Control control = pane.Control;
			if ( control != null && !control.ContainsFocus && control.CanFocus && !control.Focus() )
				control.SelectNextControl( null, true, true, true, false );
			this.SynchControlMenus();
			return this.IsPaneActive( pane );
		}

		// Repaints the captions and tabs, whose look follows the active pane; a tab group shows
		// the pane that the focus went into.
		internal void SynchControlMenus()
		{
			this.FindPane( delegate( DockablePaneBase pane )
			{
				DockableControlPane controlPane = pane as DockableControlPane;
				if ( controlPane != null && controlPane.Parent != null && controlPane.Parent.ChildPaneStyle == ChildPaneStyle.TabGroup
					&& controlPane.Parent.SelectedTabPane != controlPane && this.IsPaneActive( controlPane ) )
					controlPane.Parent.SelectedTabPane = controlPane;
				return false;
			} );
			foreach ( DockControlBase control in this.DockControls )
				control.Invalidate();
		}

		internal bool IsPaneInFloatingWindow( DockablePaneBase pane )
		{
			return pane != null && pane.DockedState == DockedState.Floating;
		}

		internal bool IsPaneParentedInDockManager( DockablePaneBase pane )
		{
			return pane != null && pane.Manager == this && pane.ContainingControl != null && pane.ContainingControl.Owner == this;
		}

		public void ShowAll()
		{
			this.FindPane( delegate( DockablePaneBase pane ) { pane.Closed = false; return false; } );
		}

		// Makes each tab group's tab strip select the group's selected pane.
		internal void SyncTabGroupsWithSelectedTab()
		{
			this.FindPane( delegate( DockablePaneBase pane )
			{
				DockableGroupPane group = pane as DockableGroupPane;
				if ( group != null && group.ChildPaneStyle == ChildPaneStyle.TabGroup && group.SelectedTabPane != null )
					group.TabInfo.SelectedTab = group.SelectedTabPane.Tab;
				return false;
			} );
		}

		// Floats the pane's dock area, or docks it again where it was.
		internal void TogglePaneDockState( DockablePaneBase pane )
		{
			DockAreaPane area = pane.DockAreaPane;
			if ( area == null || ( area.DockedLocation != DockedLocation.Floating && pane.SettingsResolved.AllowFloating != DefaultableBoolean.True ) )
				return;
			CancelablePaneEventArgs before = new CancelablePaneEventArgs( pane );
			this.RaiseDockManagerEvent( DockManagerEventIds.BeforeToggleDockState, before );
			if ( before.Cancel )
				return;
			if ( area.DockedLocation == DockedLocation.Floating )
				area.DockedLocation = area.DockedLocationBeforeFloat;
			else
			{
				area.DockedLocationBeforeFloat = area.DockedLocation;
				area.DockedLocation = DockedLocation.Floating;
			}
			this.RaiseDockManagerEvent( DockManagerEventIds.AfterToggleDockState, new PaneEventArgs( pane ) );
		}

		// A caption button's action on its pane.
		internal void PerformPaneButton( DockablePaneBase pane, PaneButton button )
		{
			DockableControlPane controlPane = pane as DockableControlPane;
			switch ( button )
			{
				case PaneButton.Close:
					pane.Closed = true;
					break;
				case PaneButton.Pin:
					if ( controlPane != null )
						controlPane.Pinned = !controlPane.Pinned;
					break;
				default:
					DockableGroupPane group = pane.Parent;
					if ( group == null )
						break;
					bool vertical = group.ChildPaneStyle == ChildPaneStyle.VerticalSplit;
					Size size = pane.Size;
					int extent = button == PaneButton.Maximize ? ( vertical ? group.Size.Width : group.Size.Height ) : 0;
					pane.Size = vertical ? new Size( extent, size.Height ) : new Size( size.Width, extent );
					break;
			}
		}

		// While data is dragged over a tab, the tab's pane is shown so the data can be dropped on it.
		internal void ProcessDragDropAction( DockControlBase control, DragEventArgs e, DragDropAction action )
		{
			if ( e == null || ( action != DragDropAction.DragEnter && action != DragDropAction.DragOver ) )
				return;
			IUltraControlElement element = control;
			if ( element.MainUIElement == null )
				return;
			UIElement hit = element.MainUIElement.ElementFromPoint( control.PointToClient( new Point( e.X, e.Y ) ) );
			TabItemUIElement tabElement = hit as TabItemUIElement ?? ( hit != null ? hit.GetAncestor( typeof( TabItemUIElement ) ) as TabItemUIElement : null );
			DockablePaneBase pane = tabElement != null ? tabElement.GetContext( typeof( DockablePaneBase ), false ) as DockablePaneBase : null;
			if ( pane != null && pane.Parent != null && pane.Parent.ChildPaneStyle == ChildPaneStyle.TabGroup )
				pane.Parent.SelectedTabPane = pane;
		}

		// A mnemonic in a tab's text shows that tab's pane.
		internal bool ProcessMnemonic( char charCode, DockControlBase control )
		{
			DockablePaneBase match = this.FindPane( delegate( DockablePaneBase pane )
			{
				return pane is DockableControlPane && pane.IsVisible && Control.IsMnemonic( charCode, pane.TextTabResolved );
			} );
			return match != null && match.Activate();
		}

		#endregion

		#region Pinning and flyouts

		internal void SynchPaneAfterUnpinned( DockableControlPane pane )
		{
			if ( pane.DockAreaPane == null || pane.Parent == null || this.hostControl == null )
				return;
			UnpinnedTabArea tabArea = this.GetUnpinnedTabArea( DockAreaPane.DockedLocationToDockStyle( pane.DockAreaPane.DockedLocation ) );
			tabArea.AddTab( pane );
			if ( pane.Container != null )
			{
				pane.Container.Dock = DockStyle.None;
				pane.Container.Visible = false;
				this.SetControlParent( pane.Container, this.AutoHideControl );
			}
			this.RefreshLayout();
		}

		internal void SynchPaneAfterPinned( DockableControlPane pane )
		{
			if ( this.autoHideControl != null && this.autoHideControl.FlyoutPane == pane )
				this.autoHideControl.HideFlyoutNow();
			foreach ( UnpinnedTabArea tabArea in this.unpinnedTabAreas )
			{
				if ( pane.Tab.TabInfo is UnpinnedTabInfo && tabArea.ContainsTab( pane ) )
					tabArea.RemoveTab( pane );
			}
			DockAreaPane area = pane.DockAreaPane;
			if ( pane.Container != null && area != null && area.Container != null )
			{
				pane.Container.Dock = DockStyle.None;
				this.SetControlParent( pane.Container, area.Container );
				pane.Container.Visible = true;
			}
			this.RefreshLayout();
		}

		internal void ShowFlyout( DockableControlPane pane, bool activate, bool slide )
		{
			foreach ( UnpinnedTabArea tabArea in this.unpinnedTabAreas )
			{
				if ( tabArea.ContainsTab( pane ) )
				{
					this.AutoHideControl.ShowFlyout( pane, tabArea, slide && this.animationEnabled, activate ? DefaultableBoolean.True : DefaultableBoolean.Default );
					if ( activate && this.autoHideControl.FlyoutPane == pane && pane.Control != null )
						pane.Control.Focus();
					return;
				}
			}
		}

		internal bool IsFlyoutPaneDisplayed( DockableControlPane pane )
		{
			return this.autoHideControl != null && this.autoHideControl.Visible && this.autoHideControl.IsShowingPane( pane );
		}

		internal void RevertPopup( bool animate )
		{
			if ( this.autoHideControl != null )
				this.autoHideControl.CloseFlyout( animate );
		}

		#endregion

		#region Appearance and tooltips

		internal void InitAppearance_UnpinnedTabArea( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.defaultGroupSettings != null && this.defaultGroupSettings.HasTabAreaAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.defaultGroupSettings.TabAreaAppearance.Data, ref requestedProps );
		}

		internal void ApplyContainerAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.defaultPaneSettings != null && this.defaultPaneSettings.HasAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.defaultPaneSettings.Appearance.Data, ref requestedProps );
		}

		// Maps the colour of an image's bottom-left pixel, its background, to transparent.
		internal ColorMap[] GetImageColorMapTable( object image )
		{
			Bitmap bitmap = image as Bitmap;
			if ( bitmap == null )
				return null;
			ColorMap map = new ColorMap();
			map.OldColor = bitmap.GetPixel( 0, bitmap.Height - 1 );
			map.NewColor = Color.Transparent;
			return new ColorMap[] { map };
		}

		internal void InternalShowToolTip( UIElement element, string text, bool isCaption )
		{
			Control control = element.Control;
			if ( control == null || text == null || text.Length == 0 )
			{
				this.InternalCloseToolTip();
				return;
			}
			if ( this.toolTip == null )
				this.toolTip = new System.Windows.Forms.ToolTip();
			this.toolTipControl = control;
			this.toolTip.Show( text, control, element.Rect.Left, element.Rect.Bottom + 2 );
		}

		internal void ShowToolTip( UIElement element, string text, bool isCaption )
		{
			this.InternalShowToolTip( element, text, isCaption );
		}

		internal void InternalCloseToolTip()
		{
			if ( this.toolTip != null && this.toolTipControl != null )
				this.toolTip.Hide( this.toolTipControl );
			this.toolTipControl = null;
		}

		// Floating windows are shown only while the designer's form is active.
		internal void ActivateRegionNotify()
		{
			foreach ( FloatingWindowContainer window in this.floatingWindows )
				window.Visible = this.IsVisible( window );
		}

		internal void DeactivateRegionNotify()
		{
			foreach ( FloatingWindowContainer window in this.floatingWindows )
				window.Visible = false;
		}

		internal void InvalidateFloatingDetectionAreas()
		{
			foreach ( DockControlBase control in this.DockControls )
				control.Invalidate();
		}

		#endregion

		#region Serialization

		// Before the designer writes code, each docked area's size is taken from its control.
		internal void OnSerializationBegins()
		{
			foreach ( WindowDockingArea area in this.windowDockingAreas )
			{
				if ( area.DockAreaPane != null && area.DockAreaPane.DockedLocation != DockedLocation.Floating )
					( (IDockAreaHost)area ).DockAreaPane.Size = area.DisplayRectangle.Size;
			}
		}

		internal void OnDeserializationComplete()
		{
			this.InitializeLayout();
		}

		#endregion

		protected override void Dispose( bool disposing )
		{
			if ( disposing && !this.isDisposing )
			{
				this.isDisposing = true;
				this.isUnhooking = true;
				foreach ( FloatingWindowContainer window in this.floatingWindows )
					window.Dispose();
				this.floatingWindows.Clear();
				if ( this.toolTip != null )
					this.toolTip.Dispose();
				this.isUnhooking = false;
			}
			base.Dispose( disposing );
		}
	}
}
