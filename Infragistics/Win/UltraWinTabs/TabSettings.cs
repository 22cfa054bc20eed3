/*
 * Holds the look and behaviour settings of a tab strip as private fields, each exposed through a
 * property whose setter returns early on an unchanged value, validates the input, stores it and
 * then calls NotifyPropChange with the matching TabPropertyIds value, so the owner hears only of
 * real changes. Read-only Resolved properties turn a Default choice into a concrete value, and
 * several depend on other settings: caption orientation on TabLocation, auto-select on the
 * resolved sizing, and spacing, line heights and client edge on the resolved style. The four
 * appearance properties create an AppearanceHolder on first use, hook its change event to the base
 * handler, and point it at the shared Appearances collection on every access.
 * OnSubObjectPropChanged maps a change raised by one of those appearances back to the right
 * property id. Reset drives properties back to their defaults through their setters, and
 * ShouldSerialize reports whether any field differs from its default.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Text;
using System.Resources;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Text;
using Infragistics.Shared;
using Infragistics.Win;
using System.Reflection;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinTabs
{
	#region TabSettings
	/// <summary>
	/// Settings object for the <see cref="UltraTabControl"/> control
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class TabSettings : SubObjectBase
	{
		#region Member Variables

		/// <summary>
		/// Shared collection that every appearance holder is pointed at; each appearance accessor
		/// reassigns it to the holder, so replacing it takes effect at the next read or write of an
		/// appearance property.
		/// </summary>
		private AppearancesCollection	appearances			= null;
		/// <summary>
		/// Default for hotTracking, used by the field initializer, Reset and ShouldSerialize; the
		/// DefaultValue attribute on HotTracking repeats the same value as a literal.
		/// </summary>
		private const	bool			DEFAULT_HOT_TRACKING = true;
		

		private bool				hotTracking			= DEFAULT_HOT_TRACKING;
		/// <summary>
		/// Holder for TabAreaAppearance, left null until that property is first read or set, so
		/// HasTabAreaAppearance and ShouldSerialize can test it without allocating one.
		/// </summary>
		private AppearanceHolder	appearanceTabArea	= null;
		/// <summary>
		/// Backing field of the TabSizing property; it is read and written only through TabSizing
		/// and holds a TabSizing value.
		/// </summary>
		private TabSizing			dropDownButton		= TabSizing.Default;
		private UIElementButtonStyle	tabButtonStyle	= UIElementButtonStyle.Default;
		private TabStyle			tabStyle			= TabStyle.Default;
		private const	bool			DEFAULT_SHOW_TOOLTIPS = true;

		private bool				showToolTips		= DEFAULT_SHOW_TOOLTIPS;
		private DefaultableBoolean	autoSelect			= DefaultableBoolean.Default;
		/// <summary>
		/// Hover time in milliseconds before a tab is auto-selected; Reset restores it and
		/// ShouldSerialize compares against it.
		/// </summary>
		private const	int			DEFAULT_AUTOSELECTDELAY = 250;

		private int					autoSelectDelay		= DEFAULT_AUTOSELECTDELAY;
		/// <summary>
		/// Holder for TabAppearance, created on first access like the tab area holder.
		/// </summary>
		private AppearanceHolder	appearanceTabs		= null;
		/// <summary>
		/// Holder for SelectedTabAppearance, created on first access.
		/// </summary>
		private AppearanceHolder	appearanceSelected	= null;
		/// <summary>
		/// Holder for HotTrackTabAppearance, created on first access.
		/// </summary>
		private AppearanceHolder	appearanceHotTrack	= null;
		private const	TabLocation	DEFAULT_TABLOCATION = TabLocation.Top;

		private TabLocation			tabLocation			= DEFAULT_TABLOCATION;
		private const	bool		DEFAULT_SHOWCLOSEBUTTON = false;

		
		private bool				showCloseButton		= DEFAULT_SHOWCLOSEBUTTON;
		private const TabScrollButtons DEFAULT_TABSCROLLBUTTONS = TabScrollButtons.Automatic;

		private TabScrollButtons	scrollButtons		= DEFAULT_TABSCROLLBUTTONS;

		private const bool DEFAULT_SHOWBUTTONSEPARATORS	= true;

		private	bool					showButtonSeparators	= DEFAULT_SHOWBUTTONSEPARATORS;
		/// <summary>
		/// Sentinel -1 meaning no fixed width; public so callers can compare TabWidth against it,
		/// and it is also the smallest value the TabWidth setter accepts.
		/// </summary>
		public	const	int				TabWidthDefault		= -1;
		/// <summary>
		/// Sentinel -1 meaning no height is set; IsTabHeightSet and ShouldSerialize test tabHeight
		/// against it.
		/// </summary>
		public	const	int				TabHeightDefault	= -1;
		/// <summary>
		/// -1 means the spacing comes from the resolved tab style; InterTabSpacingResolved turns it
		/// into a pixel count.
		/// </summary>
		private const	int				DEFAULT_INTERTABSPACING	= -1;
		private			int				interTabSpacing		= DEFAULT_INTERTABSPACING;
		private			int				tabWidth			= TabWidthDefault;
		private			CaptionOrientation captionOrientation	= Infragistics.Win.UltraWinTabs.CaptionOrientation.Default;
		private			UIElementButtonStyle	buttonStyle			= UIElementButtonStyle.Default;
		private			int						tabHeight			= TabHeightDefault;
		private const	ScaleImage				DEFAULT_SCALEIMAGES	= ScaleImage.OnlyWhenNeeded;
		private			ScaleImage				scaleImages			= DEFAULT_SCALEIMAGES;
		/// <summary>
		/// Size is a struct and cannot be const, so the default is a static readonly field;
		/// ShouldSerializedImageSize and ResetImageSize both use it.
		/// </summary>
		private static readonly Size			DEFAULT_IMAGESIZE	= new Size(0,0);
		private			Size					imageSize			= DEFAULT_IMAGESIZE;
		private const	HotkeyPrefix			DEFAULT_HOTKEYPREFIX = HotkeyPrefix.None;
		private			HotkeyPrefix			hotkeyPrefix		= DEFAULT_HOTKEYPREFIX;
		private			ImageList				imageList;
		private			ScrollArrowStyle		scrollArrowStyle	= ScrollArrowStyle.VisualStudio;
		/// <summary>
		/// Default padding of 3 pixels to the left and right of each tab and 0 above and below;
		/// static readonly for the same reason as the image size default.
		/// </summary>
		private static readonly Size			DEFAULT_PADDING =	new Size(3,0);
		private			Size					padding				= DEFAULT_PADDING;
		/// <summary>
		/// Default limit of 3 tabs per row; the TabsPerRow setter never lets the field drop below
		/// 1.
		/// </summary>
		private const	int						DEFAULT_TABSPERROW	= 3;
		private			int						tabsPerRow			= DEFAULT_TABSPERROW;
		/// <summary>
		/// Default of 0 for the maximum tab width, which is also the smallest value the MaxTabWidth
		/// setter accepts.
		/// </summary>
		internal const	int						DefaultMaxTabWidth	= 0;
		private			int						maxTabWidth			= DefaultMaxTabWidth;

		#endregion //Member Variables	
		
		#region Constructor

		/// <summary>
		/// Creates a new TabSettings instance
		/// </summary>
		public TabSettings( )
		{}
		#endregion //Constructor

		#region Behavioral Properties

		#region Appearances

		/// <summary>
		/// Returns or sets the collection of appearances used by the appearance properties.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		[DefaultValue(null)]
		public virtual AppearancesCollection Appearances
		{
			get
			{
				return this.appearances;
			}
			set
			{
				// Reference comparison, so assigning the same collection again raises no
				// notification.
				if ( this.appearances == value )
					return;

				this.appearances = value;

				// Only the id is raised here; existing holders pick up the new collection the next
				// time their appearance property is read or set.
				this.NotifyPropChange( TabPropertyIds.Appearances );
			}
		}
		#endregion //Appearances

		#region HotTracking

		
        /// <summary>
        /// Returns or sets whether hot tracking should be enabled for the tabs. 
        /// </summary>
        [SRDescription("LD_TabSettings_P_HotTracking")]
        [SRCategory("LC_Appearance")]
		[DefaultValue(true)]
		public virtual bool HotTracking
		{
			get
			{
			    return this.hotTracking;
			}
            set
            {
                // Unchanged values return before the notification, so setting HotTracking to its
                // current value never reaches the owner.
                if ( this.hotTracking == value )
                    return;

                this.hotTracking = value;

                this.NotifyPropChange( TabPropertyIds.HotTracking );
            }
		}
		#endregion //HotTracking

		#region TabAreaAppearance
		
		/// <summary>
		/// Returns true if the TabAreaAppearance needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeTabAreaAppearance( )
		{
			// HasTabAreaAppearance is checked first so no holder is created just to answer; the
			// holder's own ShouldSerialize then decides whether its content needs persisting.
			return this.HasTabAreaAppearance && this.appearanceTabArea.ShouldSerialize();	
		}

		/// <summary>
		/// Returns or sets an object that controls the formatting attributes 
		/// of the TabArea.
		/// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		[SRDescription("LD_TabSettings_P_TabAreaAppearance")]
        [SRCategory("LC_Appearance")]
		public AppearanceBase TabAreaAppearance
		{
			get
			{
				// Created on first read and subscribed to the base SubObjectPropChangeHandler, so
				// later edits to the appearance flow into OnSubObjectPropChanged.
				if ( null == this.appearanceTabArea )
				{
					this.appearanceTabArea = new AppearanceHolder();
					this.appearanceTabArea.SubObjectPropChanged += new SubObjectPropChangeEventHandler( base.SubObjectPropChangeHandler );
				}
                
				// Reassigned on every read so the holder always works against the current
				// Appearances collection, even if that collection was replaced after the holder
				// was created.
				this.appearanceTabArea.Collection = this.Appearances;

				return this.appearanceTabArea.Appearance;
			}
			set
			{
				// Proceeds when there is no holder, the holder holds no appearance yet, or a
				// different appearance is given; assigning the appearance already held does
				// nothing and raises no notification.
				if ( this.appearanceTabArea == null ||
                     !this.appearanceTabArea.HasAppearance ||
                     value != this.appearanceTabArea.Appearance )
				{
					if ( this.appearanceTabArea == null )
					{
						this.appearanceTabArea = new AppearanceHolder();
						// Same creation and wiring as the getter, so whichever accessor runs first
						// creates the holder.
						this.appearanceTabArea.SubObjectPropChanged += new SubObjectPropChangeEventHandler( base.SubObjectPropChangeHandler );
					}
                    
					// The collection is updated before the appearance is stored, the same order
					// the getter uses.
					this.appearanceTabArea.Collection = this.Appearances;
					this.appearanceTabArea.Appearance = value;
                    
					this.NotifyPropChange( TabPropertyIds.TabAreaAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if a TabAreaAppearance has been set. 
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasTabAreaAppearance
		{
			get
			{
				// The null test comes first, so this property never creates a holder.
				return this.appearanceTabArea != null && this.appearanceTabArea.HasAppearance;
			}
		}
        
		/// <summary>Restores the property to its default setting. </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetTabAreaAppearance()
		{
			// Reset and notification happen only when an appearance is present; calling this on an
			// untouched object raises nothing.
			if ( this.HasTabAreaAppearance )
			{
				this.appearanceTabArea.Reset();
				this.NotifyPropChange( TabPropertyIds.TabAreaAppearance );
			}
		}
		#endregion //TabAreaAppearance
		
		#region TabSizing
		/// <summary>
		/// Returns or sets how the tab sizes are determined.
		/// </summary>
        [SRCategory("LC_Appearance")]
		[SRDescription("LD_TabSettings_P_TabSizing")]
		[DefaultValue(TabSizing.Default)]
		public virtual TabSizing TabSizing
		{
			get
			{ 
				// Reads the dropDownButton field, the backing store for this property.
				return this.dropDownButton; 
			}
			set
			{ 
				// The equality test runs before validation, so reassigning the current value never
				// throws.
				if ( this.dropDownButton == value )
					return;

				// Rejects integers cast to TabSizing that are not named members with
				// InvalidEnumArgumentException, leaving the stored value unchanged.
				if (!Enum.IsDefined(typeof(TabSizing), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(TabSizing));

				this.dropDownButton = value;

				this.NotifyPropChange( TabPropertyIds.TabSizing );
			}
		}

		/// <summary>
		/// Returns the resolved TabSizing property
		/// </summary>
		[Browsable( false )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual TabSizing TabSizingResolved
		{
			get
			{
				// Default resolves to AutoSize and every other value passes through;
				// AutoSelectResolved relies on this, so only an explicit Compressed sizing turns
				// auto-select on.
				TabSizing result = this.TabSizing;

				if ( TabSizing.Default == result )
					result = TabSizing.AutoSize;

				return result;
			}
		}
		#endregion //TabSizing


		#region TabButtonStyle
		/// <summary>
		/// Returns or sets the type of border that appears when tabs are drawn with TabStyles that show tabs looking like push buttons.
		/// </summary>
		/// <remarks>
		/// <seealso cref="TabStyle"/>
		/// <seealso cref="UltraTabControl"/>
		/// </remarks>
        [SRCategory("LC_Appearance")]
		[SRDescription("LD_TabSettings_P_TabButtonStyle")]
		[DefaultValue(UIElementButtonStyle.Default)]
		public virtual UIElementButtonStyle TabButtonStyle
		{
			get
			{ 
				return this.tabButtonStyle; 
			}
			set
			{
				// Unchanged values return early, before the enum check.
				if ( this.tabButtonStyle == value )
					return;

				// Undefined enum values throw, and the field keeps its previous value.
				if (!Enum.IsDefined(typeof(UIElementButtonStyle), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(UIElementButtonStyle));
				
				this.tabButtonStyle = value;

				this.NotifyPropChange( TabPropertyIds.TabButtonStyle );
			}
		}


		/// <summary>
		/// Gets a resolved <see cref="TabSettings.TabButtonStyle"/> property. If set to UIElementButtonStyle.Default then UIElementButtonStyle.Button3D is returned.
		/// </summary>
        [Browsable( false )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual UIElementButtonStyle TabButtonStyleResolved
		{
			get
			{
				UIElementButtonStyle result = this.TabButtonStyle;

				// Default resolves to Button3D; any explicit style is returned as set.
				if ( UIElementButtonStyle.Default == result )
					result = UIElementButtonStyle.Button3D;
				
				return result;
			}
		}
		#endregion //TabButtonStyle

		#region TabStyle
		/// <summary>
		/// Returns or sets the style with which the tabs are drawn
		/// </summary>
		/// <remarks>
		/// <seealso cref="TabStyle"/>
		/// <seealso cref="UltraTabControl"/>
		/// </remarks>
        [SRDescription("LD_TabSettings_P_TabStyle")]
        [SRCategory("LC_Appearance")]
		[DefaultValue(TabStyle.Default)]
		public virtual TabStyle TabStyle
		{
			get
			{ 
				return this.tabStyle; 
			}
			set
			{
				// Returning early on an unchanged style also skips the enum check.
				if ( this.tabStyle == value )
					return;

				// Throws for values outside the TabStyle enum without touching the stored style.
				if (!Enum.IsDefined(typeof(TabStyle), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(TabStyle));
				
				this.tabStyle = value;

				this.NotifyPropChange( TabPropertyIds.TabStyle );
			}
		}

		/// <summary>
		/// Returns the resolved TabStyle property
		/// </summary>
		[Browsable( false )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual TabStyle TabStyleResolved
		{
			get
			{	
				// Default resolves to VisualStudio. InterTabSpacingResolved, TabLineHeight,
				// SelectTabHeightIncrease and DisplayTabClientEdge all switch on this, so with no
				// style set the client edge is shown and the line height is 1.
				if ( TabStyle.Default == this.TabStyle )
					return TabStyle.VisualStudio;

				return this.TabStyle;
			}
		} 
		#endregion //TabStyle
        
		#region ShowToolTips
		/// <summary>
		/// Returns or sets whether a tooltip is displayed when the user hovers the mouse over a <see cref="Tab"/>
		/// </summary>
        [SRCategory("LC_Behavior")]
		[SRDescription("LD_TabSettings_P_ShowToolTips")]
		[DefaultValue(DEFAULT_SHOW_TOOLTIPS)]
		public virtual bool ShowToolTips
		{
			get
			{ 
				return this.showToolTips; 
			}
			set
			{ 
				// No validation is needed for a bool; only an actual change is stored and
				// notified.
				if ( this.showToolTips == value )
					return;

				this.showToolTips = value;

				this.NotifyPropChange( TabPropertyIds.ShowToolTips );
			}
		} 
		#endregion //ShowToolTips

        #region AutoSelect

		/// <summary>
        /// Returns or sets whether the <see cref="Tab"/> is automatically selected when the mouse hovers over the Tab. 
		/// </summary>
		/// <remarks><p class="body">If this property is set to <b>True</b>, when the mouse hovers over a tab for a specified time period (AutoSelectDelay - default = 250 msec), 
		/// the tab is automatically selected. This behavior is the default for a <b>Compressed Style</b> tab. If this property is set to <b>Default</b>
		/// then the value is determined by the value of the <see cref="Infragistics.Win.UltraWinTabs.TabSizing"/> property. Since the Compressed TabSizing has AutoSelect = true by default,
		/// it is the system default value</p></remarks>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.Tab"/>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.TabSettings.AutoSelectDelay"/>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.TabSizing"/>
        [SRCategory("LC_Behavior")]
        [SRDescription("LD_TabSettings_P_AutoSelect")]
        [DefaultValue(DefaultableBoolean.Default)]
        public virtual DefaultableBoolean AutoSelect
		{
			get
			{ 
				return this.autoSelect; 
			}
			set
			{ 
                // Equal values return early; any other value is stored and notified.
                if ( this.autoSelect == value )
                    return;
					
                this.autoSelect = value;

                this.NotifyPropChange( TabPropertyIds.AutoSelect );
			}
		} 

        

		/// <summary>
		/// Returns the resolved <see cref="AutoSelect"/> property
		/// </summary>
        [Browsable( false )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        public virtual DefaultableBoolean AutoSelectResolved
		{
			get
			{	
				DefaultableBoolean autoSelectResolved = this.AutoSelect;

				// Only Default with a resolved sizing of Compressed becomes True. Example:
				// AutoSelect Default and TabSizing Compressed gives True; AutoSelect Default and
				// TabSizing Default resolves sizing to AutoSize and Default is returned as is, so
				// callers must still handle Default themselves.
				if ( autoSelectResolved == DefaultableBoolean.Default &&  this.TabSizingResolved == TabSizing.Compressed )
					autoSelectResolved = DefaultableBoolean.True;

				return autoSelectResolved;				
			}
		} 		
		#endregion //AutoSelect

		#region AutoSelectDelay

		/// <summary>
		/// Returns or sets how long (msec) the mouse must hover over a tab to automatically select it
		/// </summary>
		/// <remarks>
		/// <p class="body">When <see cref="UltraWinTabs.TabSettings.AutoSelect"/> is in effect and the mouse hovers over a tab for the specified time (default = 250 msec), the tab is automatically selected </p></remarks>
		/// <seealso cref="UltraWinTabs.Tab"/>
		/// <seealso cref="UltraWinTabs.TabSettings.AutoSelect"/>
        [SRDescription("LD_TabSettings_P_AutoSelectDelay")]
        [SRCategory("LC_Behavior")]
		[DefaultValue(DEFAULT_AUTOSELECTDELAY)]
		public virtual int AutoSelectDelay
		{
			get
			{ 
				return this.autoSelectDelay; 
			}
			set
			{ 
				// Any int is stored, including 0 and negative numbers; no range check is made
				// here.
				if ( this.autoSelectDelay == value )
					return;
					
				this.autoSelectDelay = value;

                this.NotifyPropChange( TabPropertyIds.AutoSelectDelay );
			}
		} 
		#endregion //AutoSelectDelay

		#region TabAppearance
    
		/// <summary>
		/// Returns true if the TabAppearance needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeTabAppearance( )
		{
			// Same pattern as the tab area version: the Has check avoids creating a holder and the
			// holder decides about its content.
			return this.HasTabAppearance && this.appearanceTabs.ShouldSerialize();	
		}
		/// <summary>
		/// Returns or sets an object that controls the formatting attributes 
		/// of a tab.
		/// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
        [SRCategory("LC_Appearance")]
		[SRDescription("LD_TabSettings_P_TabAppearance")]
		public AppearanceBase TabAppearance
		{
			get
			{
				// Lazily created and wired to the base change handler, so edits to the tab
				// appearance reach OnSubObjectPropChanged.
				if ( null == this.appearanceTabs )
				{
					this.appearanceTabs = new AppearanceHolder();
					this.appearanceTabs.SubObjectPropChanged += new SubObjectPropChangeEventHandler( base.SubObjectPropChangeHandler );
				}
				// Kept in step with the current Appearances collection on every read.
				this.appearanceTabs.Collection = this.Appearances;
				return this.appearanceTabs.Appearance;
			}
			set
			{
				// Skips the store and notification only when a holder exists, already holds an
				// appearance and the same appearance is assigned again.
				if ( this.appearanceTabs == null ||
                     !this.appearanceTabs.HasAppearance ||
                     value != this.appearanceTabs.Appearance )
				{
					if ( this.appearanceTabs == null )
					{
						this.appearanceTabs = new AppearanceHolder();
						this.appearanceTabs.SubObjectPropChanged += new SubObjectPropChangeEventHandler( base.SubObjectPropChangeHandler );
					}
					this.appearanceTabs.Collection = this.Appearances;
					this.appearanceTabs.Appearance = value;
					this.NotifyPropChange( TabPropertyIds.TabAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if a TabAppearance has been set. 
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasTabAppearance
		{
			get
			{
				// True only once a holder exists and reports an appearance; never allocates.
				return this.appearanceTabs != null && this.appearanceTabs.HasAppearance;
			}
		}
        
		/// <summary>Restores the property to its default setting. </summary>
		[ EditorBrowsableAttribute( EditorBrowsableState.Advanced ) ]
		public void ResetTabAppearance()
		{
			// Nothing is reset or raised if no tab appearance was ever assigned.
			if ( this.HasTabAppearance )
			{
				this.appearanceTabs.Reset();
				this.NotifyPropChange( TabPropertyIds.TabAppearance );
			}
		}
		#endregion //TabAppearance
        
		#region SelectedTabAppearance
		/// <summary>
		/// Returns or sets an object that controls the formatting attributes 
		/// for the selected tab.
		/// </summary>
        [SRCategory("LC_Appearance")]
		[SRDescription("LD_TabSettings_P_SelectedTabAppearance")]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase SelectedTabAppearance
		{
			get
			{
				// First read creates and wires the holder for the selected tab appearance.
				if ( null == this.appearanceSelected )
				{
					this.appearanceSelected = new AppearanceHolder();
					this.appearanceSelected.SubObjectPropChanged += new SubObjectPropChangeEventHandler( base.SubObjectPropChangeHandler );
				}
                
				// Reassigned on every read so a replaced Appearances collection is picked up.
				this.appearanceSelected.Collection = this.Appearances;

				return this.appearanceSelected.Appearance;
			}
			set
			{
				// A repeated assignment of the held appearance is ignored; any other case stores
				// the value and notifies.
				if ( this.appearanceSelected == null ||
                     !this.appearanceSelected.HasAppearance ||
                     value != this.appearanceSelected.Appearance )
				{
					if ( this.appearanceSelected == null )
					{
						this.appearanceSelected = new AppearanceHolder();
						this.appearanceSelected.SubObjectPropChanged += new SubObjectPropChangeEventHandler( base.SubObjectPropChangeHandler );
					}
                    
					this.appearanceSelected.Collection = this.Appearances;
					this.appearanceSelected.Appearance = value;
                    
					this.NotifyPropChange( TabPropertyIds.SelectedTabAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if a SelectedTabAppearance has been set. 
		/// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public bool HasSelectedTabAppearance
		{
			get
			{
				// Null check first, so checking for a selected tab appearance never creates a
				// holder.
				return this.appearanceSelected != null && this.appearanceSelected.HasAppearance;
			}
		}
        
		/// <summary>
		/// Returns true if the SelectedTabAppearance needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeSelectedTabAppearance( )
		{
			// Persisted only if a selected tab appearance exists and its holder reports content
			// worth serializing.
			return this.HasSelectedTabAppearance && this.appearanceSelected.ShouldSerialize();	
		}
        
		/// <summary>Restores the property to its default setting. </summary>
		[ EditorBrowsableAttribute( EditorBrowsableState.Advanced ) ]
		public void ResetSelectedTabAppearance()
		{
			// Only a present appearance is reset and notified.
			if ( this.HasSelectedTabAppearance )
			{
				this.appearanceSelected.Reset();
				this.NotifyPropChange( TabPropertyIds.SelectedTabAppearance );
			}
		}
		#endregion //SelectedTabAppearance
        
		#region HotTrackTabAppearance
		/// <summary>
		/// Returns or sets an object that controls the formatting attributes 
		/// of a tab while the mouse is hovering over it.
		/// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
        [SRCategory("LC_Appearance")]
		[SRDescription("LD_TabSettings_P_HotTrackTabAppearance")]
		public AppearanceBase HotTrackTabAppearance
		{
			get
			{
				// First read creates and wires the hot-track holder.
				if ( null == this.appearanceHotTrack )
				{
					this.appearanceHotTrack = new AppearanceHolder();
					this.appearanceHotTrack.SubObjectPropChanged += new SubObjectPropChangeEventHandler( base.SubObjectPropChangeHandler );
				}
				// Kept pointed at the current Appearances collection.
				this.appearanceHotTrack.Collection = this.Appearances;
				return this.appearanceHotTrack.Appearance;
			}
			set
			{
				// Same guard as the other appearance setters; the same appearance assigned twice
				// raises a single notification.
				if ( this.appearanceHotTrack == null ||
                     !this.appearanceHotTrack.HasAppearance ||
                     value != this.appearanceHotTrack.Appearance )
				{
					if ( this.appearanceHotTrack == null )
					{
						this.appearanceHotTrack = new AppearanceHolder();
						this.appearanceHotTrack.SubObjectPropChanged += new SubObjectPropChangeEventHandler( base.SubObjectPropChangeHandler );
					}
					this.appearanceHotTrack.Collection = this.Appearances;
					this.appearanceHotTrack.Appearance = value;
					this.NotifyPropChange( TabPropertyIds.HotTrackTabAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if a HotTrackTabAppearance has been set. 
		/// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        [Browsable(false)]
		public bool HasHotTrackTabAppearance
		{
			get
			{
				// Reports a hot-track appearance only when its holder exists and holds one.
				return this.appearanceHotTrack != null && this.appearanceHotTrack.HasAppearance;
			}
		}
        
		/// <summary>
		/// Returns true if the HotTrackTabAppearance needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeHotTrackTabAppearance( )
		{
			// Guarded by HasHotTrackTabAppearance so no holder is created to answer.
			return this.HasHotTrackTabAppearance && this.appearanceHotTrack.ShouldSerialize();	
		}

		/// <summary>Restores the property to its default setting. </summary>
		[ EditorBrowsableAttribute( EditorBrowsableState.Advanced ) ]
		public void ResetHotTrackTabAppearance()
		{
			// A no-op when no hot-track appearance is set.
			if ( this.HasHotTrackTabAppearance )
			{
				this.appearanceHotTrack.Reset();
				this.NotifyPropChange( TabPropertyIds.HotTrackTabAppearance );
			}
		}
		#endregion //HotTrackTabAppearance
		#endregion //Behavioral Properties


		#region Visual Properties

		#region TabLocation
		/// <summary>
		/// Returns or sets the location of the tabs
		/// </summary>
        [DefaultValue(TabLocation.Top)]
        [SRDescription("LD_TabSettings_P_TabLocation")]
        [SRCategory("LC_Appearance")]
		public virtual TabLocation TabLocation
		{
			get
			{ 
				return this.tabLocation; 
			}
			set
			{ 
				// Equal values return before the enum check.
				if ( this.tabLocation == value )
					return;

				// Values outside TabLocation throw and the location stays as it was.
				if (!Enum.IsDefined(typeof(TabLocation), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(TabLocation));

				this.tabLocation = value;

				// Changing the location also changes what CaptionOrientationResolved and
				// IsVerticalTab return, though only the TabLocation id is raised.
				this.NotifyPropChange( TabPropertyIds.TabLocation );
			}
		}
		#endregion //TabLocation

		#region ShowCloseButton
		/// <summary>
        /// Determines whether the close button is displayed in the specified tab area
		/// </summary>
		/// <remarks><p class="body">
		/// If set to <b>True</b>, a button with an x appears in this area.</p></remarks> 
		/// <seealso cref="UltraTabControl.CloseButtonLocation"/>
        [DefaultValue(false)]
        [SRCategory("LC_Appearance")]
        [SRDescription("LD_TabSettings_P_ShowCloseButton")]
		public virtual bool ShowCloseButton
		{
			get
			{ 
				return this.showCloseButton; 
			}
			set
			{ 
				// Only a real change is stored and notified.
				if ( this.showCloseButton == value )
					return;

				this.showCloseButton = value;

				this.NotifyPropChange( TabPropertyIds.ShowCloseButton );
			}
		}
		#endregion //ShowCloseButton

		#region ScrollButtons
		/// <summary>
        /// Returns or sets when the scroll buttons are visible
		/// </summary>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.TabScrollButtons"/>
        [ DefaultValue(TabScrollButtons.Automatic),
         SRDescription("LD_TabSettings_P_ScrollButtons"),
            SRCategory("LC_Appearance") ]
		public virtual TabScrollButtons ScrollButtons
		{
			get
			{ 
				return this.scrollButtons; 
			}
			set
			{ 
				// Unchanged values return early.
				if ( this.scrollButtons == value )
					return;

				// Undefined TabScrollButtons values throw InvalidEnumArgumentException.
				if (!Enum.IsDefined(typeof(TabScrollButtons), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(TabScrollButtons));
                
				this.scrollButtons = value;

				this.NotifyPropChange( TabPropertyIds.ScrollButtons );
			}
		}
		#endregion //ScrollButtons

		#region ShowButtonSeparators
		/// <summary>
        /// Returns or sets a value that determines if the tab item scroll buttons should be separated with a line; <b>True</b> to separate them, otherwise <b>False</b>. The default is <b>True</b>.
		/// </summary>
		/// <seealso cref="UltraTab.ShowButtonSeparators"/>
        [SRCategory("LC_Appearance")]
        [SRDescription("LD_TabSettings_P_ShowButtonSeparators")]
        [DefaultValue(DEFAULT_SHOWBUTTONSEPARATORS)]
		public virtual bool ShowButtonSeparators
		{
			get
			{ 
				return this.showButtonSeparators; 
			}
			set
			{ 
				// Only a real change is stored and notified.
				if ( this.showButtonSeparators == value )
					return;

				this.showButtonSeparators = value;

				this.NotifyPropChange( TabPropertyIds.ShowButtonSeparators );
			}
		}

		#endregion //ShowButtonSeparators

		#region InterTabSpacing	
		/// <summary>
		/// Indicates how many extra pixels of space should be drawn between all the tabs.
		/// </summary>
		/// <remarks>
		/// <p class="body">Negative values are not supported.</p>
		/// <p class="body">Note: the value specified should be even if the tab location is Top or Bottom and odd if the tab location is Left or Right.</p></remarks>
        [SRCategory("LC_Appearance")]
		[SRDescription("LD_TabSettings_P_InterTabSpacing")]
		[DefaultValue(DEFAULT_INTERTABSPACING)]
		public virtual int InterTabSpacing
		{
			get
			{ 
				return this.interTabSpacing; 
			}
			set
			{ 
				// Unchanged values return early, before the range check.
				if ( this.interTabSpacing == value )
					return;

				// -1 is the smallest accepted value because it is the use-the-style sentinel; -2
				// or lower throws ArgumentOutOfRangeException with a resource message and leaves
				// the field unchanged.
				if ( value < -1 )
					throw new ArgumentOutOfRangeException( StringResources.GetString("LE_ArgumentOutOfRangeException_160") );
                
				this.interTabSpacing = value;

				this.NotifyPropChange( TabPropertyIds.InterTabSpacing );
			}
		}

		/// <summary>
		/// Returns the resolved InterTabSpacing property. If set to -1, this property will return the TabStyle's default
		/// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual int InterTabSpacingResolved
		{
			get
			{
				// An explicit value of 0 or more wins. For -1 the StateButtons style gets 6 pixels
				// and every other resolved style 0. Example: InterTabSpacing -1 with TabStyle
				// StateButtons gives 6; InterTabSpacing 4 gives 4 whatever the style.
				if (this.InterTabSpacing != -1)
					return this.InterTabSpacing;

                if (this.TabStyleResolved == TabStyle.StateButtons)
                    return 6;

				return 0;
			}
		} 
		#endregion //InterTabSpacing

		#region TabWidth
		/// <summary>
		/// Sets the width of all the tabs.
		/// </summary>
		/// <remarks>
		/// <p class="body">-1 for automatic sizing based on width of caption, otherwise positive integer.</p></remarks>
		/// <seealso cref="TabSettings.TabSizing"/>
        [DefaultValue(TabWidthDefault)]
        [SRCategory("LC_Appearance")]
        [SRDescription("LD_TabSettings_P_TabWidth")]
		public virtual int TabWidth
		{
			get
			{ 
				return this.tabWidth; 
			}
			set
			{ 
				// Unchanged values return before the range check.
				if ( this.tabWidth == value )
					return;

				// -1 is accepted as the automatic sentinel; 0 and positive widths pass too, and
				// anything below -1 throws.
				if ( value < -1 )
					throw new ArgumentOutOfRangeException( StringResources.GetString("LE_ArgumentOutOfRangeException_161") );
                
				this.tabWidth = value;

				this.NotifyPropChange( TabPropertyIds.TabWidth );
			}
		}
		#endregion //TabWidth

		#region CaptionOrientation  
		/// <summary>
		/// Returns or sets then orientation of a tab's caption
		/// </summary>
		/// <seealso cref="UltraTab.CaptionOrientation"/>
        [SRDescription("LD_TabSettings_P_CaptionOrientation")]
        [SRCategory("LC_Appearance")]
        [DefaultValue(CaptionOrientation.Default)]
		public virtual CaptionOrientation CaptionOrientation
		{
			get
			{ 
				return this.captionOrientation; 
			}
			set
			{ 
				// Unchanged values return before the enum check.
				if ( this.captionOrientation == value)
					return;

				// Values outside CaptionOrientation throw without changing the field.
				if (!Enum.IsDefined(typeof(CaptionOrientation), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(CaptionOrientation));
                
				this.captionOrientation = value;
				
				this.NotifyPropChange( TabPropertyIds.CaptionOrientation );
			}
		}

		/// <summary>
		/// Returns the resolved <see cref="UltraTab.CaptionOrientation"/> property
		/// </summary>
        [Browsable( false )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public CaptionOrientation CaptionOrientationResolved
		{
			get
			{
				
				// The four Horizontal values are absolute and returned unchanged. The Default
				// values are relative to TabLocation: the base is Horizontal for Top and Bottom,
				// HorizontalPlus270 for Left and HorizontalPlus90 for Right, and the extra angle
				// is added to that base.
				CaptionOrientation captionOrientation = this.CaptionOrientation;

				switch( captionOrientation )
				{
					case CaptionOrientation.Horizontal:
					case CaptionOrientation.HorizontalPlus90:
					case CaptionOrientation.HorizontalPlus180:
					case CaptionOrientation.HorizontalPlus270:
						return this.CaptionOrientation;
					case CaptionOrientation.Default:
						switch (TabLocation)
						{
							case TabLocation.Top:
							case TabLocation.Bottom:
								return CaptionOrientation.Horizontal;
							case TabLocation.Left:
								return CaptionOrientation.HorizontalPlus270;
							case TabLocation.Right:
								return CaptionOrientation.HorizontalPlus90;
						}
						// Reached only when TabLocation is none of the four named values; control
						// then falls to the Horizontal fallback below.
						break;
					// Adds 90 degrees to the location's base. Example: on the Left, 270 plus 90 is
					// 360, so Horizontal; on the Right, 90 plus 90 gives HorizontalPlus180.
					case CaptionOrientation.DefaultPlus90:
						switch (TabLocation)
						{
							case TabLocation.Top:
							case TabLocation.Bottom:
								return CaptionOrientation.HorizontalPlus90;
							case TabLocation.Left:
								return CaptionOrientation.Horizontal;
							case TabLocation.Right:
								return CaptionOrientation.HorizontalPlus180;
						}
						break;
					// Adds 180 degrees. Example: on the Left, 270 plus 180 is 450, which wraps to
					// 90, so HorizontalPlus90.
					case CaptionOrientation.DefaultPlus180:
						switch (TabLocation)
						{
							case TabLocation.Top:
							case TabLocation.Bottom:
								return CaptionOrientation.HorizontalPlus180;
							case TabLocation.Left:
								return CaptionOrientation.HorizontalPlus90;
							case TabLocation.Right:
								return CaptionOrientation.HorizontalPlus270;
						}
						break;
					// Adds 270 degrees. Example: on the Right, 90 plus 270 is 360, so Horizontal;
					// on the Left, 270 plus 270 wraps to 180.
					case CaptionOrientation.DefaultPlus270:
						switch (TabLocation)
						{
							case TabLocation.Top:
							case TabLocation.Bottom:
								return CaptionOrientation.HorizontalPlus270;
							case TabLocation.Left:
								return CaptionOrientation.HorizontalPlus180;
							case TabLocation.Right:
								return CaptionOrientation.Horizontal;
						}
						break;
				}


				// Fallback for any orientation or location not matched above.
				return CaptionOrientation.Horizontal; // default
			}
		}

		/// <summary>
		/// Determines if the tabs for this <see cref="UltraTabGroup"/> are Vertical, judging by the location of the tab item caption
		/// </summary>
        [EditorBrowsableAttribute( EditorBrowsableState.Advanced )]
        [Browsable( false )]
		public bool IsVerticalTab
		{
			get
			{
				// Depends only on TabLocation, not on the caption orientation; Left and Right
				// count as vertical.
				switch( this.TabLocation )
				{
					case TabLocation.Left:
					case TabLocation.Right:
						return true;
					default:
						return false;
				}
			}
		}

		/// <summary>
		/// Determines if the captions for this <see cref="UltraTabGroup"/> are Vertical, judging by the CaptionOrientation property
		/// </summary>
        [Browsable( false )]
        [EditorBrowsableAttribute( EditorBrowsableState.Advanced )]
		public bool IsVerticalCaption
		{
			get
			{
				// Uses the resolved orientation, so a Default caption on a Left strip
				// (HorizontalPlus270) counts as vertical; 90 and 270 degrees are vertical.
				switch( this.CaptionOrientationResolved )
				{
					case Infragistics.Win.UltraWinTabs.CaptionOrientation.HorizontalPlus90:
					case Infragistics.Win.UltraWinTabs.CaptionOrientation.HorizontalPlus270:
						return true;
					default:
						return false;
				}
			}
		}

		/// <summary>
		/// Determines if the captions for this <see cref="UltraTabGroup"/> are Rotated, judging by the CaptionOrientation property
		/// </summary>
        [Browsable( false )]
        [EditorBrowsableAttribute( EditorBrowsableState.Advanced )]
		protected internal bool IsRotatedCaption
		{
			get
			{
				// 180 and 270 degrees count as rotated, so HorizontalPlus270 is both vertical and
				// rotated while HorizontalPlus90 is vertical only.
				switch( this.CaptionOrientationResolved )
				{
					case Infragistics.Win.UltraWinTabs.CaptionOrientation.HorizontalPlus180:
					case Infragistics.Win.UltraWinTabs.CaptionOrientation.HorizontalPlus270:
						return true;
					default:
						return false;
				}
			}
		}

		#endregion //CaptionOrientation

		#region ButtonStyle


		/// <summary>
		/// Returns or sets the type of border that appears when the cursor hovers over the tab
		/// </summary>
        [SRCategory("LC_Appearance")]
        [SRDescription("LD_TabSettings_P_ButtonStyle")]
		[DefaultValue(UIElementButtonStyle.Default)]
		public virtual UIElementButtonStyle ButtonStyle
		{
			get
			{ 
				return this.buttonStyle; 
			}
			set
			{ 
				// Unchanged values return before the enum check.
				if ( this.buttonStyle == value )
					return;

				// Undefined UIElementButtonStyle values throw and the field is kept.
				if (!Enum.IsDefined(typeof(UIElementButtonStyle), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(UIElementButtonStyle));

				this.buttonStyle = value;

				this.NotifyPropChange( TabPropertyIds.ButtonStyle );
			}
		}

		/// <summary>
		/// Returns the resolved ButtonStyle property
		/// </summary>
        [Browsable( false )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual UIElementButtonStyle ButtonStyleResolved
		{
			get
			{
				UIElementButtonStyle result = this.ButtonStyle;

				// Default resolves to PopupSoftBorderless, unlike TabButtonStyleResolved which
				// resolves Default to Button3D.
				if ( UIElementButtonStyle.Default == result )
					result = UIElementButtonStyle.PopupSoftBorderless;

				return result;
			}
		}

		#endregion //ButtonStyle

		#region TabHeight
		/// <summary>
		/// Returns or sets the maximum tab height in pixels. The default is -1 indicating no specific height is set.
		/// </summary>
		/// <remarks><p class="body">To set both TabHeight and TabWidth, use the MinimumSize property of the <see cref="Infragistics.Win.UltraWinTabs.UltraTab"/>.</p></remarks>
        [SRCategory("LC_Appearance")]
        [DefaultValue(TabHeightDefault)]
		[SRDescription("LD_TabSettings_P_TabHeight")]
		public virtual int TabHeight
		{
			get
			{ 
				return this.tabHeight; 
			}
			set
			{ 
				// Unchanged values return before the range check.
				if ( this.tabHeight == value )
					return;

				// Same rule as TabWidth: -1 means no height is set, and anything below -1 throws.
				if ( value < -1 )
					throw new ArgumentOutOfRangeException( StringResources.GetString("LE_ArgumentOutOfRangeException_161") );
                
				this.tabHeight = value;

				this.NotifyPropChange( TabPropertyIds.TabHeight );
			}
		}

		internal bool IsTabHeightSet
		{
			get
			{
				// True for any value other than -1, including 0.
				return !( TabHeight == TabHeightDefault ) ;
			}
		}
        #endregion //TabHeight

		#region ImageSize

		/// <summary>
		/// Returns or sets the height and width, in pixels, of item images
		/// </summary>
		/// <remarks>
        /// <p class="body">The default <b>ImageSize</b> is the actual size of the image, but by setting the <see cref="Infragistics.Win.UltraWinTabs.TabSettings.ScaleImages"/> to on, you can force these dimensions to one you specify here.</p>
		/// </remarks>
		/// <seealso cref="UltraTab.Image"/>
		/// <seealso cref="TabSettings.ScaleImages"/>
        [SRCategory("LC_Appearance")]
        [SRDescription("LD_TabSettings_P_ImageSize")]
		public virtual Size ImageSize
		{
			get
			{ 
				return this.imageSize; 
			}
			set
			{
				// Size equality compares width and height together, so a change to either one is
				// stored.
				if ( this.imageSize == value )
					return;

                if ( value.Width < 0 || value.Height < 0 )
                    throw new NotSupportedException( StringResources.GetString("LE_NotSupportedException_162") );
                
				this.imageSize = value;

				this.NotifyPropChange( TabPropertyIds.ImageSize );
			}
		}

		/// <summary>
		/// Called by the designer when the value of this property must be serialized
		/// </summary>
		protected virtual bool ShouldSerializedImageSize()
		{
			// Persisted only when the size differs from the (0,0) default; the root
			// ShouldSerialize calls this.
			return this.ImageSize != DEFAULT_IMAGESIZE;

		}
		
		/// <summary>
		/// Resets the <see cref="ImageSize"/> property to its default value 
		/// </summary>
        [EditorBrowsableAttribute( EditorBrowsableState.Advanced )]
        public void ResetImageSize()
		{
			// Goes through the setter, so a notification is raised only if the size actually
			// changes.
			this.ImageSize = DEFAULT_IMAGESIZE;
		}
		#endregion //ImageSize

		#region HotkeyPrefix
		/// <summary>
		/// Returns or sets a value that indicates whether the text uses the <b>&amp;</b> (ampersand) character as a hotkey prefix, and how the text indicates the hotkey.
		/// </summary>
		/// <remarks>
		/// <p class="body">The default value for the <b>UltraTab.HotkeyPrefix</b> property is <b>HotkeyPrefix.None</b>. The value of this property, which can be determined either by <see cref="Infragistics.Win.UltraWinTabs.TabSettings.HotkeyPrefix"/> or <see cref="Infragistics.Win.UltraWinTabs.UltraTab.HotkeyPrefix "/>, determines how the <see cref="UltraTab"/> interprets an ampersand (&amp;) embedded in the tab name.</p>
		/// </remarks>
        [DefaultValue(DEFAULT_HOTKEYPREFIX)]
        [SRCategory("LC_Appearance")]
        [SRDescription("LD_TabSettings_P_HotkeyPrefix")]
		public virtual HotkeyPrefix HotkeyPrefix
		{
			get
			{
				return this.hotkeyPrefix;
			}
			set
			{
				// Unchanged values return before the enum check.
				if ( this.hotkeyPrefix == value )
					return;
				
				// Values outside the HotkeyPrefix enum throw and the prefix is kept.
				if (!Enum.IsDefined(typeof(HotkeyPrefix), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(HotkeyPrefix));

				this.hotkeyPrefix = value;

				this.NotifyPropChange( TabPropertyIds.HotkeyPrefix );
			}
		}
		#endregion //HotkeyPrefix

		#region ImageList
		/// <summary>
		/// Specifies the ImageList which can be used by the tabs, if it has not been overridden at the <see cref="UltraTabGroup"/> level.
		/// </summary>
        [DefaultValue(null)]
        [SRCategory("LC_Appearance")]
        [SRDescription("LD_TabSettings_P_ImageList")]
		public virtual ImageList ImageList
		{
			get
			{ 
				return this.imageList; 
			}
			set
			{ 
				// Reference comparison; null is accepted and is the default.
				if ( this.imageList == value )
					return;
                
				this.imageList = value;

				this.NotifyPropChange( TabPropertyIds.ImageList );
			}
		}
		#endregion //ImageList

		#region ScaleImages
		/// <summary>
		/// Returns or sets whether tab item images are resized to fit the defined ImageSize
		/// </summary>
		/// <seealso cref="TabSettings.ImageSize"/>
		/// <seealso cref="UltraTabControl.ScaleImages"/>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.UltraTab.Image"/>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.UltraTab.UseWindowsStyleNaturalScaleWithinImageSize"/>
        [SRCategory("LC_Appearance")]
        [DefaultValue(DEFAULT_SCALEIMAGES)]
        [SRDescription("LD_TabSettings_P_ScaleImages")]
		public virtual ScaleImage ScaleImages
		{
			get
			{ 
				return this.scaleImages; 
			}
			set
			{ 
				// Unchanged values return early.
				if ( this.scaleImages == value )
					return;
				
				// Undefined ScaleImage values throw InvalidEnumArgumentException.
				if (!Enum.IsDefined(typeof(ScaleImage), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(ScaleImage));

				this.scaleImages = value;
                
				this.NotifyPropChange( TabPropertyIds.ScaleImages );
			}
		}
		#endregion //ScaleImages

		#region ScrollArrowStyle
		/// <summary>
		/// Returns or sets the style drawn for the scroll arrows.
		/// </summary>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.UltraTabControl"/>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.TabSettings.ScrollButtons"/>
		/// <seealso cref="Infragistics.Win.UltraWinTabs.ScrollArrowStyle"/>
        [SRCategory("LC_Appearance")]
        [DefaultValue(ScrollArrowStyle.VisualStudio)]
        [SRDescription("LD_TabSettings_P_ScrollArrowStyle")]
		public virtual ScrollArrowStyle ScrollArrowStyle
		{
			get
			{ 
				return this.scrollArrowStyle;
			}
			set
			{ 
				// Unchanged values return early.
				if ( this.scrollArrowStyle == value )
					return;			
	
				// Values outside ScrollArrowStyle throw without changing the style.
				if (!Enum.IsDefined(typeof(ScrollArrowStyle), value))
					throw new InvalidEnumArgumentException("value", (int)value, typeof(ScrollArrowStyle));

				this.scrollArrowStyle = value;
                
				this.NotifyPropChange( TabPropertyIds.ScrollArrowStyle );
			}
		}
		#endregion //ScrollArrowStyle		

		#region Padding
		/// <summary>
		/// Returns or sets the padding, in pixels, between an item's border and the content area (images, text of the item). 
		/// </summary>
		/// <remarks>
		/// <note type="note">Width is for left and right of each tab. Height is for above and below each tab.</note></remarks>
        [SRCategory("LC_Appearance")]
		[SRDescription("LD_TabSettings_P_Padding")]
		public virtual Size Padding
		{
			get
			{ 
				return this.padding; 
			}
			set
			{
				// Both dimensions are compared together through Size equality.
				if ( this.padding == value )
					return;

                if ( value.Width < 0 || value.Height < 0 ) 
                    throw new NotSupportedException( StringResources.GetString("LE_NotSupportedException_163") ); 
				
				this.padding = value;

				this.NotifyPropChange( TabPropertyIds.Padding );
			}
		}
		/// <summary>
		/// Called by the designer when the value of this property must be serialized
		/// </summary>
		protected virtual bool ShouldSerializedPadding()
		{
			// Compares the field directly against the (3,0) default; the root ShouldSerialize
			// includes this.
			return this.padding != DEFAULT_PADDING;

		}
		
		/// <summary>
		/// Resets the <see cref="Padding"/> property to its default value 
		/// </summary>
        [EditorBrowsableAttribute( EditorBrowsableState.Advanced )]
        public void ResetPadding()
		{
			// Uses the setter, so resetting an already default padding raises no notification.
			this.Padding = DEFAULT_PADDING;
		}

		#endregion //Padding

		#region TabsPerRow

		/// <summary>
		/// Determines the maximum number of tabs to display in one tab row. 
		/// </summary>
		/// <seealso cref="TabScrollButtons"/>
		/// <seealso cref="UltraTabGroup"/>
		/// <seealso cref="TabSettings.ScrollButtons"/>
		/// <seealso cref="TabSettings.InterTabSpacing"/>
		/// <remarks>
		/// <p class="body">If the number of tabs exceeds the value of this property, a new row of tabs is created. Rows can be scrolled by using the <see cref="TabScrollButtons"/> for the control or the up and down arrow keys while the control has focus. Rows are then sorted/reordered so the selected tab is in the first row. </p>
		/// </remarks>
		[SRDescription("LD_TabSettings_P_TabsPerRow")]
		[SRCategory("LC_Appearance")]
		[DefaultValue( DEFAULT_TABSPERROW )]
		public virtual int TabsPerRow
		{
			get
			{ 
				return this.tabsPerRow;
			}
			set
			{ 
				// Unchanged values return before the range check.
				if ( this.tabsPerRow == value )
					return;			
	
				// At least one tab per row is required; 0 or a negative number throws and the row
				// limit is kept.
				if ( value < 1 )
					throw new ArgumentOutOfRangeException( StringResources.GetString("LE_ArgumentOutOfRangeException_164") ); 

				this.tabsPerRow = value;
                
				this.NotifyPropChange( TabPropertyIds.TabsPerRow );
			}
		}
		#endregion //TabsPerRow

		#region Not Used

		#region InternalTabLineHeight, SelectTabHeightIncrease

		/// <summary>
		/// The height in pixels of the line that offsets the location of the tab in the direction
		/// that the tabs should be located within the tab area. Tabs will always be at least this
		/// far from the "center" of the tab area (the area that the caption is to be laid into)
		/// </summary>
		protected internal virtual int TabLineHeight
		{
			get
			{
				// PropertyPage gives 2 pixels, StateButtons and Flat give 0, and every other
				// resolved style, including the VisualStudio style a Default style resolves to,
				// gives 1.
				switch ( this.TabStyleResolved)
				{
					case TabStyle.PropertyPage:
						return 2;
					case TabStyle.StateButtons: 
					case TabStyle.Flat:
						return 0;
					default:
						return 1;
				}
			}
		}

		/// <summary>
		/// The height in pixels of the increase in height a tab should have when it is the selected
		/// tab. For example, the "Compatible Ultra" style makes the selected tab 2 pixels higher
		/// than the non-selected tabs and a height of 2 is returned. 
		/// </summary>
		protected internal virtual int SelectTabHeightIncrease
		{
			get
			{
				// Only the PropertyPage style raises the selected tab, by 2 pixels; every other
				// resolved style gives 0.
				return this.TabStyleResolved == TabStyle.PropertyPage ? 2 : 0;
			}
		}
		#endregion //TabLineHeight

        #region DisplayTabClientEdge

        /// <summary>
        /// Indicates whether a border should appear along the client area of the 
        /// tab control. This border is used to bound the tab area from the client 
        /// area.
        /// </summary>
        protected internal bool DisplayTabClientEdge
        {
            get
            {
                // PropertyPage and VisualStudio show the edge; because Default resolves to
                // VisualStudio, a strip with no style set shows it too.
                switch (this.TabStyleResolved)
                {
                    case TabStyle.PropertyPage:
                    case TabStyle.VisualStudio:
                        return true;
                }

                return false;
            }
        }

        #endregion //DisplayTabClientEdge

		#endregion //Not Used

		#region MaxTabWidth

		/// <summary>
		/// Returns or sets the maximum width for a tab item.
		/// </summary>
		[DefaultValue(DefaultMaxTabWidth)]
		[Description("The maximum width for a tab item")]
		[Category("Appearance")]
		public virtual int MaxTabWidth
		{
			get
			{
				return this.maxTabWidth;
			}
			set
			{
				// Unchanged values return before the range check.
				if ( this.maxTabWidth == value )
					return;

				// 0 is the smallest allowed value; negatives throw ArgumentOutOfRangeException
				// carrying the rejected value.
				if ( value < 0 )
					throw new ArgumentOutOfRangeException( "value", value, string.Format( "MaxTabWidth must be at least {0}", 0 ) );

				this.maxTabWidth = value;

				this.NotifyPropChange( TabPropertyIds.MaxTabWidth );
			}
		}
		#endregion //MaxTabWidth

		#endregion //Visual Properties

		#region ISubObject interface methods
		/// <summary>
		/// Called by the implementing object when one of its own properties has changed
		/// </summary>
        /// <param name="propChange">Information about the change that occurred</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			// See if the event came from our TabAreaAppearance's underlying Appearance object.
			// If it did, notify the derived object.
			//
			if ( this.HasTabAreaAppearance &&
                propChange.Source == this.appearanceTabArea.RootAppearance )
			{
				// The Has check in each condition guarantees the holder is not null before
				// RootAppearance is read; the original change info is passed along with the
				// property id.
				this.NotifyPropChange( TabPropertyIds.TabAreaAppearance, propChange );
			}

			// See if the event came from our HotTrackTabAppearance's underlying Appearance 
			// object. If it did, notify the derived object.
			//
			else if ( this.HasHotTrackTabAppearance &&
                propChange.Source == this.appearanceHotTrack.RootAppearance )
			{
				// The chain is else-if, so a change is reported under at most one appearance id,
				// tested in the order tab area, hot track, selected, tab.
				this.NotifyPropChange( TabPropertyIds.HotTrackTabAppearance, propChange );
			}

			// See if the event came from our SelectedTabAppearance's underlying Appearance 
			// object. If it did, notify the derived object.
			//
			else if ( this.HasSelectedTabAppearance &&
                propChange.Source == this.appearanceSelected.RootAppearance )
			{
				// Reached only if the source matched neither the tab area nor the hot-track root
				// appearance.
				this.NotifyPropChange( TabPropertyIds.SelectedTabAppearance, propChange );
			}

			// See if the event came from our TabAppearance's underlying Appearance object.
			// If it did, notify the derived object.
			//
			else if ( this.HasTabAppearance &&
                propChange.Source == this.appearanceTabs.RootAppearance )
			{
				// A source matching none of the four root appearances raises nothing here but
				// still reaches the base call below.
				this.NotifyPropChange( TabPropertyIds.TabAppearance, propChange );
			}

			// Base will handle the propchange.
			//
			base.OnSubObjectPropChanged( propChange );
		}
		#endregion ISubObject interface methods

		#region Methods

		#region Public

		#region Reset
        /// <see cref="Infragistics.Shared.ISubObject.Reset()"/>
        /// <summary>
        /// Resets all property values on this object
        /// </summary>
		[ EditorBrowsableAttribute( EditorBrowsableState.Advanced ) ]
		public virtual void Reset()
		{
			// Each assignment goes through its setter, so one notification is raised per property
			// that actually changes and none for those already at their default.
			this.HotTracking = DEFAULT_HOT_TRACKING;
			// The appearance reset methods notify only when an appearance is present.
			this.ResetHotTrackTabAppearance();
			this.ResetImageSize();
			this.ResetPadding();
			this.ResetSelectedTabAppearance();
			this.ResetTabAppearance();
			this.ResetTabAreaAppearance();
			// ResetTag comes from the base class and clears the tag along with the tab settings.
			this.ResetTag();
			this.TabSizing	= TabSizing.Default;
			this.TabButtonStyle	= UIElementButtonStyle.Default;
			this.TabStyle		= TabStyle.Default;
			this.AutoSelect		= DefaultableBoolean.Default;
			this.AutoSelectDelay= DEFAULT_AUTOSELECTDELAY;
			this.ShowToolTips	= DEFAULT_SHOW_TOOLTIPS;
			this.TabLocation	= DEFAULT_TABLOCATION;
			this.ShowCloseButton= DEFAULT_SHOWCLOSEBUTTON;
			this.ShowButtonSeparators = DEFAULT_SHOWBUTTONSEPARATORS;
			this.ScrollButtons	= DEFAULT_TABSCROLLBUTTONS;
			this.InterTabSpacing= DEFAULT_INTERTABSPACING;
			this.TabWidth		= TabWidthDefault;
			this.CaptionOrientation = CaptionOrientation.Default;
			this.ButtonStyle	= UIElementButtonStyle.Default;
			// HotkeyPrefix.None equals DEFAULT_HOTKEYPREFIX.
			this.HotkeyPrefix	= HotkeyPrefix.None;
			this.ImageList		= null;
			// VisualStudio matches the scrollArrowStyle field initializer and the value
			// ShouldSerialize compares against.
			this.ScrollArrowStyle	= ScrollArrowStyle.VisualStudio;

			this.TabsPerRow		= DEFAULT_TABSPERROW;
			this.TabHeight		= TabHeightDefault;
			this.ScaleImages	= DEFAULT_SCALEIMAGES;
			this.MaxTabWidth	= DefaultMaxTabWidth;
		}
		#endregion //Reset

		#region ShouldSerialize
        /// <see cref="Infragistics.Shared.ISubObject.ShouldSerialize()"/>
        /// <summary>
        /// Called by the designer when the value of this property must be serialized
        /// </summary>
		[ EditorBrowsableAttribute( EditorBrowsableState.Advanced ) ]
        public virtual  bool ShouldSerialize( )
		{
			// Short-circuit OR over every setting: it returns true as soon as one field differs
			// from its default. A fresh instance returns false; setting TabsPerRow to 4 alone
			// makes it true. Appearances count only through their ShouldSerialize helpers, so a
			// holder that was created by a read but holds no appearance does not make this true.
			return 
				(DEFAULT_HOT_TRACKING != this.hotTracking)				||
				ShouldSerializeTabAreaAppearance()						||
				(TabSizing.Default != this.TabSizing)					||
				(UIElementButtonStyle.Default != this.TabButtonStyle)	||
				(TabStyle.Default != this.TabStyle)						||
				(DEFAULT_SHOW_TOOLTIPS != this.showToolTips)			||
				(DefaultableBoolean.Default != this.autoSelect)			||
				(DEFAULT_AUTOSELECTDELAY != this.autoSelectDelay)		||
				ShouldSerializeTabAppearance()							||
				ShouldSerializeSelectedTabAppearance()					||
				ShouldSerializeHotTrackTabAppearance()					||
				(DEFAULT_TABLOCATION != this.tabLocation)				||
				(DEFAULT_SHOWCLOSEBUTTON != this.showCloseButton)		||
				(DEFAULT_TABSCROLLBUTTONS != this.scrollButtons)		||
				(DEFAULT_SHOWBUTTONSEPARATORS != this.showButtonSeparators)	||
				(DEFAULT_INTERTABSPACING != this.interTabSpacing)		||
				(TabWidthDefault != this.tabWidth)						||
				(CaptionOrientation.Default != this.captionOrientation)	||
				(UIElementButtonStyle.Default != this.buttonStyle)		||
				(this.tabHeight != TabHeightDefault )					||
				(this.scaleImages != DEFAULT_SCALEIMAGES)				||
                ShouldSerializedImageSize()                             ||
				(this.hotkeyPrefix != DEFAULT_HOTKEYPREFIX)				||
				(null != this.imageList)								||
				(ScrollArrowStyle.VisualStudio != this.scrollArrowStyle)||
				ShouldSerializedPadding()								||
				(this.tabsPerRow != DEFAULT_TABSPERROW)					||
				(this.maxTabWidth != DefaultMaxTabWidth);

                
		}
		#endregion //ShouldSerialize

		#endregion // Public

		#endregion //Methods

	}
	#endregion //TabSettings
}
