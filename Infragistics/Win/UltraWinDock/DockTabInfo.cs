/*
 * Gives the tab manager the settings and tab-info objects it queries when drawing a dock group's
 * tabs. The settings classes read hot tracking, button style, image size and image list from the
 * group's dock manager, and fall back to base defaults when there is no manager. DockTabInfo
 * serves a docked group, taking style, sizing and location from the group's resolved settings.
 * UnpinnedTabInfo serves auto-hidden tabs and uses fixed settings. Tabs and panes are linked only
 * by comparing a tab's Key to a pane's InternalIdString. Click, hover and selection handlers use
 * that link to select, activate, fly out or toggle the pane.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;


namespace Infragistics.Win.UltraWinDock 
{
    #region DockTabSettingsBase

    /// <summary>
    /// DockTabSettingsBase class.
    /// </summary>
    public class DockTabSettingsBase : TabSettings
    {
        #region Private Vars

        /// <summary>
        /// Every manager lookup goes through this group's Manager, which may be null; each override
        /// checks for that.
        /// </summary>
        private DockableGroupPane groupPane = null;

        #endregion //Private Vars

        #region Constructors

        /// <summary>
        /// A null group pane is rejected with ArgumentNullException.
        /// </summary>
        internal DockTabSettingsBase(DockableGroupPane pane)
        {
            if ( null == pane )
				throw new ArgumentNullException( Shared.ResourceStrings.GetString("LE_V2_Exception_17") );
				
			this.groupPane = pane;
        }

        #endregion //Constructors

        #region Base Class Overrides

        #region Public Properties
        public DockableGroupPane Group
        {
            get { return groupPane; }
        }

        /// <summary>
        /// Specifies whether tabs will provide a visual cue to the end-user when hovering over a tab.  Returns false if the tab will not provide a visual cue when hovering and true otherwise
        /// </summary>
        /// <remarks>
        /// <p class="body">The <b>HotTracking</b> property determines whether an item displays with highlight appearance when the mouse cursor is positioned over the item.</p>
        /// <p class="body">No additional code is required to provide the visual effect since it is provided internally.</p>
        /// </remarks>
        public override bool HotTracking
        {
            get
            {				
				// Without a manager, tabs never hot-track.
				UltraDockManager manager = groupPane.Manager;
				return manager != null ? manager.HotTracking : false;
            }
        }

        /// <summary>
        /// Overridden. 
        /// </summary>
        public override Infragistics.Win.UIElementButtonStyle ButtonStyleResolved
        {
            get
            {				
				// Tab buttons use the manager's caption button style; base is used only when there
				// is no manager.
				UltraDockManager manager = groupPane.Manager;
				if ( null != manager )
					return manager.CaptionButtonStyleResolved;

				return base.ButtonStyleResolved;
            }    
        }

        /// <summary>
        /// Overridden. 
        /// </summary>
        public override Infragistics.Win.ScaleImage ScaleImages
        {
            get
            {				
				// Image scaling, image size and image list all come from the manager when there is
				// one, so tab images follow manager-wide settings.
				UltraDockManager manager = groupPane.Manager;
				if ( null != manager )
					return manager.ScaleImages;

				return base.ScaleImages;
            }
            
        }

        /// <summary>
        /// Overridden. 
        /// </summary>
        public override System.Drawing.Size ImageSize
        {
            get
            {				
				UltraDockManager manager = groupPane.Manager;
				if ( null != manager )
					return manager.ImageSizeTabResolved;

				return base.ImageSize;
            }
            
        }
        
        /// <summary>
        /// Overridden. 
        /// </summary>
        public override System.Drawing.Text.HotkeyPrefix HotkeyPrefix
        {
            // Always Show, so an ampersand in pane text is drawn as an underlined mnemonic
            // character.
            get{ return System.Drawing.Text.HotkeyPrefix.Show; }
        }

        /// <summary>
        /// Overridden. 
        /// </summary>
        public override  ImageList ImageList
        {
            get
            {				
				UltraDockManager manager = groupPane.Manager;
				if ( null != manager )
					return manager.ImageList;
				
				return base.ImageList;
            }
        }

        #endregion //Public Properties

        #endregion //Base Class Overrides
    }

    #endregion DockTabSettingsBase

    #region DockTabSettings

    /// <summary>
    /// DockTabSettings class.
    /// </summary>
    public class DockTabSettings : DockTabSettingsBase
    {
        #region Constructor

        internal DockTabSettings(DockableGroupPane pane) : base(pane)
        {}
        
        #endregion //Constructor

        #region Base Class Overrides

        #region Public Properties
        /// <summary>
        /// Style and sizing are read from the group's resolved settings on every get, so changes to
        /// the group take effect on the next layout.
        /// </summary>
        public override TabStyle TabStyleResolved
        {
            get
            {
                return this.Group.GroupSettingsResolved.TabStyle;                
            }
        }
 
        public override TabSizing TabSizingResolved
        {
            get
            {
				return this.Group.GroupSettingsResolved.TabSizing;
            }            
        }
        
		public override TabLocation TabLocation
		{
			get
			{
				// Maps the group's Location to the tab enum. Bottom and any other value, such as
				// Default, become TabLocation.Bottom.
				switch ( Group.GroupSettingsResolved.TabLocation )
				{
					case Location.Left:
						return TabLocation.Left;
					case Location.Right:
						return TabLocation.Right;
					case Location.Top:
						return TabLocation.Top;
					case Location.Bottom:
					default:
						return TabLocation.Bottom;

				}
			}
		}

        public override UIElementButtonStyle TabButtonStyleResolved
        {
            get
            {
                // A fixed value, not taken from the manager.
                return UIElementButtonStyle.ButtonSoft;                
            }            
        }
        #endregion //Public Properties

        #endregion //Base Class Overrides
    }

    #endregion DockTabSettings
	
	#region DockTabInfoBase

	#region DockTabInfoBase class

	/// <summary>
	/// An object which contains the information needed for rendering a tab
	/// </summary>
	public class DockTabInfoBase : TabInfo
	{
        #region Base class overrides

		#region Constructor

		/// <summary>
		/// The TabInfo is keyed by the group pane's InternalIdString, just as each tab is keyed by
		/// its pane's id.
		/// </summary>
		internal DockTabInfoBase(DockableGroupPane pane) : base(pane.InternalIdString)
		{
			if ( null == pane )
				throw new ArgumentNullException( Shared.ResourceStrings.GetString("LE_V2_Exception_17") );
			this.groupPane = pane;			
		}

		#endregion Constructor

		#region Private Vars

		private DockableGroupPane groupPane = null;

		#endregion Private Vars

		#region Public Properties

		/// <summary>
		/// Returns group pane object for which this tab info object was initialized.
		/// </summary>
		public DockableGroupPane Group
		{
			get { return this.groupPane; }
		}

		/// <summary>
		/// The UltraDockManager instance with which the group pane object is associated with.
		/// </summary>
		public UltraDockManager Manager
		{
			// May be null when the group has no manager; callers below check before use.
			get { return this.groupPane.Manager; }
		}
	
		#endregion Public Properties

		#region Methods
		/// <summary>
		/// For the specified docking framework control pane, returns the TabItem object.
		/// </summary>
		/// <param name="pane">The control pane.</param>
		/// <returns></returns>
		public Infragistics.Win.UltraWinTabs.TabItemBase TabFromPane(DockablePaneBase pane)
		{
			if (pane != null)
			{
				// A linear scan over Tabs matching Key to the pane's id. It returns null for a
				// null pane or when no tab matches.
				foreach(TabItemBase tab in this.Tabs)
				{
					if (tab.Key == pane.InternalIdString) 
						return tab;
				}
			}
			return null;
		}

		/// <summary>
		/// For the specified tab item, returns the docking framework control pane.
		/// </summary>
		/// <param name="tab">The TabItem object.</param>
		/// <returns></returns>
		public DockablePaneBase PaneFromTab(TabItemBase tab)
		{
			if (tab != null)
			{
				// Searches the group's Panes rather than Tabs, so it finds only panes that belong
				// to this group. It returns null for a null tab or when nothing matches.
				DockablePaneBaseEnumerator allTabs = this.Group.Panes.GetEnumerator();
				while (allTabs.MoveNext()) 
				{
					DockablePaneBase pane = allTabs.Current;

					if ( tab.Key == pane.InternalIdString ) 
						return pane;
				}
			}
			
			return null;

		}

		/// <summary>
		/// Returns if the tab for the specified pane should be visible.
		/// </summary>
		/// <param name="pane"></param>
		/// <returns></returns>
		protected internal virtual bool IsTabVisible ( DockablePaneBase pane )
		{
			// The base shows every pane's tab; subclasses narrow this.
			return true;
		}

		#endregion Methods

		#region Virtual methods
		
		/// <summary>
		/// This method is called when the pane is about to resolve and draw its tab's appearance.  This method can be overridden to supply custom behavior.
		/// </summary>
		/// <param name="pane">The pane object.</param>
		/// <param name="tabState">Tab state that the pane is in.</param>
		/// <param name="appearance">Appearance of the tab that needs to be resolved.</param>
		/// <param name="requestedProps">Bit flags which request for propety resolution.</param>
		public virtual void ResolveTabAppearance(DockablePaneBase pane, TabState tabState, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// The Selected and Highlighted bits of tabState become two booleans for the pane's
			// caption appearance resolution. For example, Selected|Highlighted passes true, true,
			// and None passes false, false.
			if ( null != pane )
				pane.SettingsResolved.ResolvePaneCaptionAppearance ( 
					ref appearance,
					ref requestedProps,
					( 0 != ( tabState & TabState.Selected ) ),
					( 0 != ( tabState & TabState.Highlighted ) ) );
		}

		/// <summary>
		/// Overridden. When this method is called, TabInfo should return the appearance used for the scroll buttons.
		/// </summary>
		/// <remarks>
		/// <p class="body">This method is used internally to obtain information that's required by TabManager to properly render items.</p>
		/// <p class="body">The <b>ResolveScrollButtonAppearance</b> is called when TabManager needs to render a tab's scroll button and it needs to provide the appearance in which to render it.</p>
		/// </remarks>
		/// <param name="appearance">Supplies the <b>AppearanceData</b> object that contains the inherited appearance for this item.</param>
		/// <param name="requestedProps">Supplies the enumeration that contains flags that specify which properties need to be resolved.</param>
		protected override void ResolveScrollButtonAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Scroll buttons get a transparent back color, so the tab area behind them shows
			// through.
			appearance.BackColor = Color.Transparent;

			// Set the resolved property flag for the BackColor property. so it doesn't return the AlphaResolved from the
			// manager's DisabledAppearance.
			//
			requestedProps &= ~AppearancePropFlags.BackColor;
		}

		/// <summary>
		/// Overridden. When this method is called, TabInfo should return the color map table that contains color map pairs used for theming the images.
		/// </summary>
		/// <remarks>
		/// <p class="body"><b>Infragistics.Win.UltraWinTabs.TabInfo</b> is an object that provides information needed by the TabManager when rendering the tabs.</p>
		/// <p class="body">The <b>GetImageColorMapTable</b> method is called by TabManger when it needs to get the color map table array for theming an image.</p>
		/// </remarks>
		/// <param name="tab">Item for which the color map table is to be resolved.</param>
		/// <param name="appearanceImage">Appearance.Image property.</param>
		protected override System.Drawing.Imaging.ColorMap[] GetImageColorMapTable (TabItemBase tab, object appearanceImage)
		{
			// Without a manager no color map is supplied; otherwise the manager builds it from the
			// appearance image.
			UltraDockManager manager = this.Manager;
			if ( null == manager )
				return null;
			
			return manager.GetImageColorMapTable( appearanceImage );
		}

		#endregion Virtual methods

		#endregion Base class overrides	

	}

	#endregion // DockTabInfoBase class
	
	#endregion //DockTabInfoBase

	#region DockTabInfo

	#region DockTabInfo class
	
	/// <summary>
	/// An object which contains the information needed for rendering a tab
	/// </summary>
	public class DockTabInfo : DockTabInfoBase
	{
		#region Constructor

		internal DockTabInfo(DockableGroupPane pane) : base(pane)
		{
			// DockTabSettings takes tab style, sizing and location from the group's resolved
			// settings.
			this.Settings = new DockTabSettings(pane);		
		}

		#endregion Constructor

		#region Base class overrides

		#region Public Methods

		/// <summary>
		/// This is called when a tab for a dockable control will resolve and draw its appearance.  This method can be overridden to supply custom behavior.
		/// </summary>
		/// <param name="appearance">The appearance object</param>
		/// <param name="requestedProps">Values which represent attributes in the <i>Appearance</i> that have not been allocated.</param>
		public override void ResolveTabItemAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// The tab area's appearance comes from the group's resolved group appearance.
			if ( null != this.Group )
				this.Group.GroupSettingsResolved.ResolveGroupAppearance( ref appearance, ref requestedProps );
		}
		
		/// <summary>
		/// Returns if the tab for the specified pane should be visible.
		/// </summary>
		/// <param name="pane"></param>
		/// <returns></returns>
		protected internal override bool IsTabVisible(DockablePaneBase pane )
		{
			// Until a pane is initialized its tab counts as visible; after that the tab follows
			// the pane's IsVisible.
			if ( false == pane.IsInitialized )
				return true;

			return null == pane ? false : pane.IsVisible;
		}

		#endregion Public Methods

		#region Protected Methods		

		/// <summary>
		/// Overridden. 
		/// </summary>
		/// <param name="element"></param>
		/// <param name="tab"></param>
		/// <param name="isAllTextRendered"></param>
		protected override void MouseHoverTab(UIElement element, TabItemBase tab, bool isAllTextRendered)
		{
			UltraDockManager manager = this.Manager;
			if ( null != manager )
			{
				// The tooltip is the pane's ToolTipTab when non-empty. Otherwise, when the tab
				// text is truncated (isAllTextRendered false), it is the full resolved tab text.
				// When the text is fully drawn and ToolTipTab is empty, that empty or null text is
				// passed on.
				DockablePaneBase pane = this.PaneFromTab(tab);
				if (pane == null)	return;
				string text = pane.ToolTipTab;
				if ( null == text || 0 == text.Length )
				{
					if ( false == isAllTextRendered )
						text = pane.TextTabResolved;
				}
				
				manager.ShowToolTip( element, text, false );
			}
		}

		/// <summary>
		/// Called when a tab is automatically selected by the TabManager.
		/// </summary>
		/// <param name="tab">The TabItem object that was selected.</param>
		protected override void AutoSelectTab(TabItemBase tab)
		{
			base.AutoSelectTab (tab);

			// Routes automatic selection through TabClick, so it selects and activates the pane
			// the same way a click does.
			this.TabClick(tab);
		}

		/// <summary>
		/// Called when a docking framework tab is clicked by the user.
		/// </summary>
		/// <param name="tab">The TabItem object that was clicked.</param>
		protected override void TabClick(TabItemBase tab)
		{
			base.TabClick (tab);

			DockablePaneBase pane = this.PaneFromTab(tab);
			if (pane == null)	return;
			// The group's selected tab pane is set before the pane is activated.
			this.Group.SelectedTabPane = pane;
			pane.Activate();
		}

		/// <summary>
		/// This routine gets fired after a Docking Framework <i>Tab</i> is double-clicked by the user.
		/// </summary>
		/// <param name="element">The UIElement that was double-clicked.</param>
		/// <param name="tab">The TabItem object that was double-clicked.</param>
		protected override void DoubleClickTab(UIElement element, TabItemBase tab)
		{
			// Always call the base first.
			//
			base.DoubleClickTab (element, tab);

			DockablePaneBase pane = this.PaneFromTab(tab);
			if (pane == null)	return;
			
			// mouseButtonsLast is recorded in AfterMouseDownTab. Only a left-button double-click
			// can toggle the dock state.
			if ( System.Windows.Forms.MouseButtons.Left != this.mouseButtonsLast )
				return;

			// The toggle happens only when the pane's resolved DoubleClickAction is
			// ToggleDockedState.
			if (pane.SettingsResolved.DoubleClickAction == PaneDoubleClickAction.ToggleDockedState)
			{
				pane.ToggleDockState();
			}
		}

		/// <summary>
		/// Gets called when the mouse is depressed. (MouseDown Event)
		/// </summary>
		/// <param name="element">The UIElement that was clicked.</param>
		/// <param name="tab">The TabItem object that was clicked.</param>
		/// <param name="e">MouseEventArgs returned from the MouseDown event off of the (UltraTabManager) tabControl.</param>
		/// <returns>True if you would like to cancel the default behavior, false otherwise (the default).</returns>
		/// <remarks>
		/// <p class="body">Returning <b>True</b> from the <b>AfterMouseDownTab</b> event indicates that we do not want the standard 'click action' to occur when clicking a tab.</p>
		/// <p class="body">This event is not cancalable so regardless of whether you return True or False from this method, all the 'events' will be fired afterwards.</p>
		/// </remarks>
		protected override bool AfterMouseDownTab(UIElement element, TabItemBase tab, System.Windows.Forms.MouseEventArgs e)
		{
			// Stored before anything else so DoubleClickTab can tell which button started the
			// click, even when the drag manager takes the mouse-down.
			this.mouseButtonsLast = e.Button;

			if ( null != this.Manager )
			{
				DockablePaneBase controlPane = this.PaneFromTab(tab);			
				// The drag manager gets the mouse-down first. When it returns true, this method
				// returns true to skip the standard click action.
				if ( this.Manager.DragManager.PerformMouseDown( element, e ) )
					return true;
			}
			return false;
		}

		#endregion Protected Methods

		#endregion Base class overrides	

        #region Private Vars

		/// <summary>
		/// Last button pressed on a tab; None until the first mouse-down.
		/// </summary>
		private System.Windows.Forms.MouseButtons		mouseButtonsLast = System.Windows.Forms.MouseButtons.None;

        #endregion //Private Vars
    }

    #endregion // DockTabInfo class

    #endregion DockTabInfo

    #region UnpinnedTabInfo Class

    /// <summary>
    /// An object which contains the information needed for rendering a tab in the Unpinned mode.
    /// </summary>
    public class UnpinnedTabInfo : DockTabInfoBase
    {
		#region Constructor

		internal UnpinnedTabInfo(DockableGroupPane pane) : base( pane )
		{
			// Unpinned tabs use fixed settings and do not read the group's tab settings: size to
			// content with fill, no scroll buttons, Office2003 style.
			DockTabSettingsBase settings = new DockTabSettingsBase( pane );
			settings.TabSizing = TabSizing.SizeToContentFill;
			settings.ScrollButtons = TabScrollButtons.None;
			settings.TabStyle = TabStyle.Office2003;

			this.Settings = settings;
			// Layout is measured against the virtual screen, the bounding area of all monitors.
			this.AvailableSize = System.Windows.Forms.SystemInformation.VirtualScreen.Size;
		}

        #endregion //Constructor

		#region Base class overrides

		#region Public Methods

		/// <summary>
		/// Docking framework will call this method to resolve the appearance for the text area.
		/// </summary>
		/// <param name="appearance">Appearance.</param>
		/// <param name="requestedProps">Values which represent attributes in the appearance that have not been allocated.</param>
		public override void ResolveTabItemAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Same transparent treatment as the scroll buttons, applied to the whole unpinned tab
			// area.
			appearance.BackColor = Color.Transparent;

			// Set the resolved property flag for the BackColor property. so it doesn't return the AlphaResolved from the
			// manager's DisabledAppearance.
			//
			requestedProps &= ~AppearancePropFlags.BackColor;
		}
		
		/// <summary>
		/// Returns if the tab for the specified pane should be visible.
		/// </summary>
		/// <param name="pane"></param>
		/// <returns></returns>
		protected internal override bool IsTabVisible( DockablePaneBase pane )
		{
			// Only control panes that are not closed and still hold a control get a tab; group
			// panes never show here.
			return pane is DockableControlPane && 
				false == pane.Closed &&
				null != ((DockableControlPane)pane).Control;
		}

		#endregion Public Methods

		#region NonPublic Methods

		/// <summary>
		/// Called when a tab is automatically selected by the TabManager.
		/// </summary>
		/// <param name="tab">The TabItem object that was selected.</param>
		protected override void AutoSelectTab(TabItemBase tab)
		{
			base.AutoSelectTab (tab);

			// Automatic selection flies out only a pane that is still unpinned. It passes false as
			// the second Flyout argument, where a click passes true.
			DockableControlPane dockControlPane = this.PaneFromTab(tab) as DockableControlPane;

			if (null == dockControlPane || false == dockControlPane.IsUnpinned )
				return;

			dockControlPane.Flyout( true, false );
		}

		/// <summary>
		/// This routine gets fired when a tab is clicked by the user.
		/// </summary>
		/// <param name="tab">The TabItem object that was clicked.</param>
		protected override void TabClick(TabItemBase tab)
		{
			// Always call the base first.
			//
			base.TabClick (tab);
			
			DockableControlPane paneHdr = this.PaneFromTab(tab) as DockableControlPane;
			// A click flies out any control pane, with no IsUnpinned check.
			if (paneHdr == null)	return;

			paneHdr.Flyout( true, true );
		}
		
		/// <summary>
		/// Overridden. Notification that the mouse has hovered over the tab.
		/// </summary>
		/// <param name="tab">The tab object.</param>
		protected override void MouseEnterTab(TabItemBase tab)
		{
			// Always call the base first.
			//
			base.MouseEnterTab (tab);

			UltraDockManager manager = this.Manager;
			if ( null != manager )
				manager.AutoHideControl.AutoHideTabMouseEnter( this.PaneFromTab( tab ) as DockableControlPane );
		}
		
		/// <summary>
		/// Overridden. Notification that the mouse has moved out of the tab.
		/// </summary>
		/// <param name="tab">The tab object.</param>
		protected override void MouseLeaveTab(TabItemBase tab)
		{
			// Always call the base first.
			//
			base.MouseLeaveTab (tab);

			UltraDockManager manager = this.Manager;
			if ( null != manager )
				manager.AutoHideControl.AutoHideTabMouseLeave( this.PaneFromTab( tab ) as DockableControlPane );		
		}		

		#endregion NonPublic methods

		#endregion Base class overrides	
    }
	#endregion // UnpinnedTabInfo Class
}
