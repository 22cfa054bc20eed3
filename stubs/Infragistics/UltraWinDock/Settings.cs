// Stands in for the dock manager's group settings and for the resolved pane and group settings:
// a value set on the pane wins, then its groups', then the manager's defaults, then a fixed default.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Infragistics.Shared;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{
	public class PaneSettingsResolved
	{
		private DockablePaneBase pane;

		internal PaneSettingsResolved( DockablePaneBase pane )
		{
			this.pane = pane;
		}

		private IEnumerable<PaneSettings> Chain
		{
			get
			{
				for ( DockablePaneBase p = this.pane; p != null; p = p.Parent )
				{
					if ( p.HasSettings )
						yield return p.Settings;
				}
				if ( this.pane.Manager != null )
					yield return this.pane.Manager.DefaultPaneSettings;
			}
		}

		private DefaultableBoolean Resolve( Func<PaneSettings, DefaultableBoolean> get )
		{
			return this.Resolve( get, DefaultableBoolean.Default, DefaultableBoolean.True );
		}

		private T Resolve<T>( Func<PaneSettings, T> get, T unset, T fallback )
		{
			foreach ( PaneSettings settings in this.Chain )
			{
				if ( !object.Equals( get( settings ), unset ) )
					return get( settings );
			}
			return fallback;
		}

		public DefaultableBoolean AllowClose { get { return this.Resolve( s => s.AllowClose ); } }
		public DefaultableBoolean AllowPin { get { return this.Resolve( s => s.AllowPin ); } }
		public DefaultableBoolean AllowDragging { get { return this.Resolve( s => s.AllowDragging ); } }
		public DefaultableBoolean AllowDockLeft { get { return this.Resolve( s => s.AllowDockLeft ); } }
		public DefaultableBoolean AllowDockTop { get { return this.Resolve( s => s.AllowDockTop ); } }
		public DefaultableBoolean AllowDockRight { get { return this.Resolve( s => s.AllowDockRight ); } }
		public DefaultableBoolean AllowDockBottom { get { return this.Resolve( s => s.AllowDockBottom ); } }
		public DefaultableBoolean AllowFloating { get { return this.Resolve( s => s.AllowFloating ); } }
		public DefaultableBoolean AllowMaximize { get { return this.Resolve( s => s.AllowMaximize ); } }
		public DefaultableBoolean AllowMinimize { get { return this.Resolve( s => s.AllowMinimize ); } }
		public DefaultableBoolean AllowResize { get { return this.Resolve( s => s.AllowResize ); } }
		public DefaultableBoolean ShowCaption { get { return this.Resolve( s => s.ShowCaption ); } }

		public UIElementBorderStyle BorderStylePane { get { return this.Resolve( s => s.BorderStylePane, UIElementBorderStyle.Default, UIElementBorderStyle.Solid ); } }
		public UIElementBorderStyle BorderStyleCaption { get { return this.Resolve( s => s.BorderStyleCaption, UIElementBorderStyle.Default, UIElementBorderStyle.None ); } }
		public int PaddingLeft { get { return this.Resolve( s => s.PaddingLeft, PaneSettings.UnsetPaddingValue, 0 ); } }
		public int PaddingRight { get { return this.Resolve( s => s.PaddingRight, PaneSettings.UnsetPaddingValue, 0 ); } }
		public int PaddingTop { get { return this.Resolve( s => s.PaddingTop, PaneSettings.UnsetPaddingValue, 0 ); } }
		public int PaddingBottom { get { return this.Resolve( s => s.PaddingBottom, PaneSettings.UnsetPaddingValue, 0 ); } }
		public int TabWidth { get { return this.Resolve( s => s.TabWidth, PaneSettings.UnsetDimension, PaneSettings.UnsetDimension ); } }
		public PaneDoubleClickAction DoubleClickAction { get { return this.Resolve( s => s.DoubleClickAction, PaneDoubleClickAction.Default, PaneDoubleClickAction.ToggleDockedState ); } }

		// Merges the set appearances in order: the more specific state first, then the plain ones.
		private void Merge( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, params Func<PaneSettings, AppearanceBase>[] gets )
		{
			foreach ( PaneSettings settings in this.Chain )
			{
				foreach ( Func<PaneSettings, AppearanceBase> get in gets )
				{
					AppearanceBase source = get( settings );
					if ( source != null )
						AppearanceData.MergeAppearance( ref appearance, source.Data, ref requestedProps );
				}
			}
		}

		public void ResolvePaneCaptionAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			bool active = this.pane.IsActive;
			this.Merge( ref appearance, ref requestedProps,
				s => active && s.HasActiveCaptionAppearance ? s.ActiveCaptionAppearance : null,
				s => s.HasCaptionAppearance ? s.CaptionAppearance : null,
				s => s.HasAppearance ? s.Appearance : null );
		}

		// The appearance of the pane's tab in its group, selected and hot-tracked as asked.
		public void ResolvePaneCaptionAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool selected, bool hotTracking )
		{
			this.Merge( ref appearance, ref requestedProps,
				s => selected && s.HasActiveTabAppearance ? s.ActiveTabAppearance : null,
				s => hotTracking && s.HasHotTrackingTabAppearance ? s.HotTrackingTabAppearance : null,
				s => s.HasTabAppearance ? s.TabAppearance : null,
				s => s.HasAppearance ? s.Appearance : null );
		}

		public void ResolvePaneControlAreaAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool active )
		{
			this.Merge( ref appearance, ref requestedProps,
				s => active && s.HasActivePaneAppearance ? s.ActivePaneAppearance : null,
				s => s.HasPaneAppearance ? s.PaneAppearance : null,
				s => s.HasAppearance ? s.Appearance : null );
		}
	}

	// The tab and sliding-group settings of group panes.
	[Serializable()]
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public class DockableGroupPaneSettings : SubObjectBase
	{
		private AppearanceHolder tabAreaAppearance;
		private Location tabLocation = Location.Default;
		private TabStyle tabStyle = TabStyle.Default;
		private TabSizing tabSizing = TabSizing.Default;
		private DefaultableOrientation slidingGroupOrientation = DefaultableOrientation.Default;
		[NonSerialized] private UltraDockManager manager;

		internal void AttachToDockManager( UltraDockManager manager )
		{
			this.manager = manager;
		}

		public AppearanceBase TabAreaAppearance
		{
			get { return this.TabAreaHolder.Appearance; }
			set
			{
				this.TabAreaHolder.Appearance = value;
				this.NotifyPropChange( TabPropertyIds.TabAreaAppearance );
			}
		}

		private AppearanceHolder TabAreaHolder
		{
			get
			{
				if ( this.tabAreaAppearance == null )
				{
					this.tabAreaAppearance = new AppearanceHolder();
					this.tabAreaAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				if ( this.manager != null )
					this.tabAreaAppearance.Collection = this.manager.Appearances;
				return this.tabAreaAppearance;
			}
		}

		internal bool HasTabAreaAppearance { get { return this.tabAreaAppearance != null && this.tabAreaAppearance.HasAppearance; } }

		[DefaultValue( Location.Default )]
		public Location TabLocation
		{
			get { return this.tabLocation; }
			set { this.Set( ref this.tabLocation, value, TabPropertyIds.TabLocation ); }
		}

		[DefaultValue( TabStyle.Default )]
		public TabStyle TabStyle
		{
			get { return this.tabStyle; }
			set { this.Set( ref this.tabStyle, value, TabPropertyIds.TabStyle ); }
		}

		[DefaultValue( TabSizing.Default )]
		public TabSizing TabSizing
		{
			get { return this.tabSizing; }
			set { this.Set( ref this.tabSizing, value, TabPropertyIds.TabSizing ); }
		}

		[DefaultValue( DefaultableOrientation.Default )]
		public DefaultableOrientation SlidingGroupOrientation
		{
			get { return this.slidingGroupOrientation; }
			set { this.Set( ref this.slidingGroupOrientation, value, PropertyIds.ChildPaneStyle ); }
		}

		private void Set<T>( ref T field, T value, object propId )
		{
			if ( object.Equals( field, value ) )
				return;
			field = value;
			this.NotifyPropChange( propId );
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( TabPropertyIds.TabAreaAppearance, propChange );
		}

		public override bool ShouldSerialize()
		{
			return this.HasTabAreaAppearance || this.tabLocation != Location.Default || this.tabStyle != TabStyle.Default
				|| this.tabSizing != TabSizing.Default || this.slidingGroupOrientation != DefaultableOrientation.Default || base.ShouldSerialize();
		}
	}

	public class DockableGroupPaneSettingsResolved
	{
		private DockableGroupPane group;

		internal DockableGroupPaneSettingsResolved( DockableGroupPane group )
		{
			this.group = group;
		}

		private IEnumerable<DockableGroupPaneSettings> Chain
		{
			get
			{
				for ( DockablePaneBase p = this.group; p != null; p = p.Parent )
				{
					DockableGroupPane g = p as DockableGroupPane;
					if ( g != null && g.HasGroupSettings )
						yield return g.GroupSettings;
				}
				if ( this.group.Manager != null )
					yield return this.group.Manager.DefaultGroupSettings;
			}
		}

		private T Resolve<T>( Func<DockableGroupPaneSettings, T> get, T unset, T fallback )
		{
			foreach ( DockableGroupPaneSettings settings in this.Chain )
			{
				if ( !object.Equals( get( settings ), unset ) )
					return get( settings );
			}
			return fallback;
		}

		public Location TabLocation { get { return this.Resolve( s => s.TabLocation, Location.Default, Location.Bottom ); } }
		public TabStyle TabStyle { get { return this.Resolve( s => s.TabStyle, TabStyle.Default, TabStyle.Default ); } }
		public TabSizing TabSizing { get { return this.Resolve( s => s.TabSizing, TabSizing.Default, TabSizing.Default ); } }
		public DefaultableOrientation SlidingGroupOrientation { get { return this.Resolve( s => s.SlidingGroupOrientation, DefaultableOrientation.Default, DefaultableOrientation.Vertical ); } }

		public bool IsVerticalTab { get { return this.TabLocation == Location.Left || this.TabLocation == Location.Right; } }

		public void ResolveGroupAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			foreach ( DockableGroupPaneSettings settings in this.Chain )
			{
				if ( settings.HasTabAreaAppearance )
					AppearanceData.MergeAppearance( ref appearance, settings.TabAreaAppearance.Data, ref requestedProps );
			}
		}
	}
}
