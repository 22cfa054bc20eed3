/*
 * Holds the appearance, style, border and padding settings for an owner-drawn context menu, and
 * applies them when that menu is shown and painted. Appearance setters, plain property setters and
 * font or padding changes reported by the appearance holders all lead to NotifyPropChange, which
 * only sets a dirty flag. The nested UltraContextMenu reads that flag in OnPopup: when it is set,
 * owner drawing is switched off and back on for every UltraMenuItem, and a thread-local
 * window-procedure hook is installed before the popup appears. The hook watches window creation
 * and the menu loop, hands each new popup menu window to MenuWindowHelper, and removes itself when
 * the menu loop ends or the component is disposed. ResolveAppearance, GetBorderWidth and
 * NonClientPaint supply the resolved colors, frame widths and frame painting for the popup window.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Text;

using System.Windows.Forms;
using System.Windows.Forms.Design;

using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using Infragistics.Shared;
using Infragistics.Win;

using QAD=Infragistics.Win.UltraWinDock.Menus.Design;

namespace Infragistics.Win.UltraWinDock.Menus
{
	/// <summary>
	/// Attributes hide the component from the toolbox, tie it to the licensing provider, and route
	/// design-time editing through UltraContextMenuDesigner.
	/// </summary>
	[ToolboxBitmap(typeof(Infragistics.Win.UltraWinDock.UltraDockManager), "Menus.UltraContextMenuManager.bmp") ]
	[ LicenseProvider( typeof( UltraLicenseProvider ) ) ]
	[ToolboxItem(false)]
	[ UltraWinDockLicense( "UltraContextMenuManager" ) ]
	[ Designer( typeof( QAD.UltraContextMenuDesigner ), typeof( IDesigner ) ) ]
	public class UltraContextMenuManager : Component, IUltraLicensedComponent
	{
		#region Member Variables

		/// <summary>
		/// Internal const so that it can also serve as the DefaultValue attribute argument on
		/// Style; the Style getter starts from this value through the menuStyle field.
		/// </summary>
		internal const MenuStyle DefaultMenuStyle = MenuStyle.OfficeXP;
		private const bool DefaultShowShortcuts = false;
		/// <summary>
		/// Sentinel meaning "use the style's own padding". GetBorderWidth swaps it for 0 or 1 per
		/// side, and the padding setters accept it even though it is negative.
		/// </summary>
		private const int DefaultPadding = -1;
		/// <summary>
		/// Starting value of imageSize. ShouldSerializeImageSize compares against it, and
		/// ResetImageSize assigns it back through the ImageSize setter.
		/// </summary>
		internal static readonly Size DefaultImageSize;

		private AppearanceHolder appearanceHolder = null;
		private AppearanceHolder itemAppearanceHolder = null;
		private AppearanceHolder checkedAppearanceHolder = null;
		private AppearanceHolder selectedAppearanceHolder = null;
		private AppearanceHolder defaultItemAppearanceHolder = null;
		private AppearanceHolder backgroundAppearanceHolder = null;
		private UltraLicense license = null;
		/// <summary>
		/// Created once by SubObjectPropChangeHandler. That same instance is added to and removed
		/// from every holder's SubObjectPropChanged event.
		/// </summary>
		private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
		private MenuStyle menuStyle = DefaultMenuStyle;
		private Size imageSize = DefaultImageSize;
		private AppearancesCollection appearances = null;
		private DefaultableBoolean highlightDisableItems = DefaultableBoolean.Default;
		private UIElementBorderStyle borderStyle = UIElementBorderStyle.Default;
		private bool showShortcuts = DefaultShowShortcuts;
		private int paddingLeft = DefaultPadding;
		private int paddingRight = DefaultPadding;
		private int paddingTop = DefaultPadding;
		private int paddingBottom = DefaultPadding;
		/// <summary>
		/// The managed delegate passed to SetWindowsHookEx. It is kept in a field so it stays
		/// reachable for as long as native code may call it.
		/// </summary>
		private UnsafeNativeMethods.HookProcedure hookDelegate = null;
		/// <summary>
		/// IntPtr.Zero means no hook is installed. InstallApplicationHook and
		/// UninstallApplicationHook use this to avoid a second install or a double unhook.
		/// </summary>
		private IntPtr hookHandle = IntPtr.Zero;
		/// <summary>
		/// Set by DirtyMenuItemSize and cleared in UltraContextMenu.OnPopup. While it is true, the
		/// next popup runs the full off-then-on owner-draw toggle instead of only switching owner
		/// draw on.
		/// </summary>
		private bool dirtyMenuItemSize = false;
		/// <summary>
		/// Created lazily by the ContextMenu getter outside design mode. MenuItems reads this field
		/// directly, so it yields null until the menu exists.
		/// </summary>
		private UltraContextMenu contextMenu = null;
		/// <summary>
		/// Set when the hook is installed and cleared by the first WM_ENTERMENULOOP that follows.
		/// This lets the hook survive the menu loop it was installed for and be removed by any
		/// later one.
		/// </summary>
		private bool isWndProcTrapperInstalled = false;

		#endregion //Member Variables

		#region Dispose
		/// <summary>
		/// Called when the component is disposed.
		/// </summary>
		/// <param name="disposing">true if Dispose has been called; false if the object is being finalized </param>
		protected override void Dispose( bool disposing )
		{
			// Runs for both dispose and finalization, because the native hook must be removed even
			// when no managed cleanup happens; the call returns at once when no hook handle is
			// held.
			this.UninstallWndProcTrapper( );

			if (disposing)
			{
				// The owned UltraContextMenu is disposed and the field cleared, so a later read of
				// MenuItems returns null.
				if (this.contextMenu != null)
				{
					this.contextMenu.Dispose();
					this.contextMenu = null;
				}

				// Every holder is detached from the cached handler before Reset, so resetting
				// cannot raise a change notification back into this disposing component.
				if ( null != this.appearanceHolder )
				{
					// unhook from the SubObject notifications
					//
					this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.appearanceHolder.Reset( );
					this.appearanceHolder = null;
				}
				if ( null != this.backgroundAppearanceHolder )
				{
					// unhook from the SubObject notifications
					//
					this.backgroundAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.backgroundAppearanceHolder.Reset( );
					this.backgroundAppearanceHolder = null;
				}
				if ( null != this.defaultItemAppearanceHolder )
				{
					// unhook from the SubObject notifications
					//
					this.defaultItemAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.defaultItemAppearanceHolder.Reset( );
					this.defaultItemAppearanceHolder = null;
				}
				if ( null != this.itemAppearanceHolder )
				{
					// unhook from the SubObject notifications
					//
					this.itemAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.itemAppearanceHolder.Reset( );
					this.itemAppearanceHolder = null;
				}
				if ( null != this.checkedAppearanceHolder )
				{
					// unhook from the SubObject notifications
					//
					this.checkedAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.checkedAppearanceHolder.Reset( );
					this.checkedAppearanceHolder = null;
				}
				if ( null != this.selectedAppearanceHolder )
				{
					// unhook from the SubObject notifications
					//
					this.selectedAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.selectedAppearanceHolder.Reset( );
					this.selectedAppearanceHolder = null;
				}
			}

			base.Dispose( disposing );
		}
		#endregion Dispose

		#region Constructor

		/// <summary>
		/// Initializes a new <b>UltraContextMenuManager</b>
		/// </summary>
		public UltraContextMenuManager()
		{
		}
		#endregion // Constructor

		#region NotificationMembers
		#region Appearances

		/// <summary>
		/// Returns the collection of appearance objects used by the menu.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_Appearances") ]
		[ LocalizedCategory("LC_Appearance") ]
		public AppearancesCollection Appearances
		{
			// Created on first access with no owner. Every appearance getter and setter reads this
			// property, so touching any appearance also creates the collection.
			get
			{
				if (this.appearances == null)
				{
					this.appearances = new Infragistics.Win.AppearancesCollection(null);
				}

				return this.appearances;
			}
		}

		/// <summary>
		/// Returns true if the appearances collection should be serialized.
		/// </summary>
		/// <returns>Returns true if the appearances collection should be serialized.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeAppearances()
		{
			// An empty or never-created collection is not written by the designer serializer.
			return null != this.appearances && this.appearances.Count > 0;
		}

		/// <summary>
		/// Resets the appearances collection by removing all the appearances from the collection.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public virtual void ResetAppearances() 
		{
			// Clears the existing collection but keeps the instance. A collection that was never
			// created stays uncreated.
			if ( null != this.appearances )
			{
				this.appearances.Clear( );
			}
		}
		#endregion //Appearances

		#region Appearance
		/// <summary>
		/// Returns or sets an object that controls the formatting of various user interface elements. 
		/// (Read/Write)
		/// </summary>
		[ LocalizedDescription("LD_UltraContextMenuManager_P_Appearance") ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[ LocalizedCategory("LC_Appearance") ]
		public AppearanceBase Appearance
		{
			// Reading creates an empty holder if needed, so HasAppearance can stay false after a
			// read while the holder itself exists.
			get 
			{
				if ( null == this.appearanceHolder )
				{
					// Subscribes the cached handler, so font or padding changes inside this
					// appearance reach OnSubObjectPropChange and mark item sizes dirty.
					this.appearanceHolder = new AppearanceHolder();
					// hook up to SubObject notifications so we can propagate
					// them to our subscribers
					//
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
                
				// make sure the appearance collection is set
				//
                this.appearanceHolder.Collection = this.Appearances;

				// The holder is re-linked to the Appearances collection on every read, before its
				// Appearance is returned.
				return this.appearanceHolder.Appearance;
			}
		
			// Assignment is skipped only when a holder exists, already has an appearance, and that
			// appearance is the same reference as value. Anything else assigns the value and
			// notifies.
			set 
			{
				// if the new value is different then the current one or the holder
				// hasn't been been instantiated, let's go ahead and set the value
				if ( null == this.appearanceHolder || 
					!this.appearanceHolder.HasAppearance || 
					value != this.appearanceHolder.Appearance )
				{
					// instantiate the apperance holder first if it's null
					if ( null == this.appearanceHolder)
					{
						this.appearanceHolder = new AppearanceHolder();
						// hook up to SubObject notifications so we can propagate
						// them to our subscribers
						//
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
                
					// make sure the appearance collection is set
					//
                    this.appearanceHolder.Collection = this.Appearances;

					// The collection is linked before this assignment, so the holder sees the
					// manager's collection while taking the new value.
					this.appearanceHolder.Appearance	= value;

					// notify listeners of the prop change
					//
					this.NotifyPropChange( );
				}
			}
		}
		

		/// <summary>
		/// Returns true if the formatting element has been instantiated through the Appearance
		/// property.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasAppearance
		{
			get 
			{
				// True only when a holder exists and reports an appearance, so it never forces the
				// holder to be created.
				return (null != this.appearanceHolder) && this.appearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Indicates whether the appearance has been modified.
		/// </summary>
		/// <returns>True when the appearance has been modified.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeAppearance()
		{
			// Short-circuits on HasAppearance, so an absent holder is never dereferenced.
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Discards the appearance.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			// Does nothing, and sends no notification, when no appearance has been set.
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset();
				this.NotifyPropChange();
			}
		}
		#endregion //Appearance

		#region ItemAppearance
		/// <summary>
		/// Returns or sets an object that controls the formatting of various user interface elements. 
		/// (Read/Write)
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_ItemAppearance") ]
		public AppearanceBase ItemAppearance
		{
			// Same lazy holder pattern as Appearance, kept in itemAppearanceHolder. Reading links
			// it to the Appearances collection without raising a change.
			get 
			{
				if ( null == this.itemAppearanceHolder  )
				{
					this.itemAppearanceHolder  = new AppearanceHolder();
					// hook up to SubObject notifications so we can propagate
					// them to our subscribers
					//
					this.itemAppearanceHolder .SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
                
				// make sure the appearance collection is set
				//
                this.itemAppearanceHolder.Collection = this.Appearances;
                
				return this.itemAppearanceHolder.Appearance;
			}
		
			// Skipped only for the same reference already held. A first assignment always creates
			// the holder and marks menu item sizes dirty.
			set 
			{
				// if the new value is different then the current one or the holder
				// hasn't been been instantiated, let's go ahead and set the value
				if ( null == this.itemAppearanceHolder || !this.itemAppearanceHolder.HasAppearance || value != this.itemAppearanceHolder.Appearance )
				{
					// instantiate the apperance holder first if it's null
					if ( null == this.itemAppearanceHolder )
					{
						this.itemAppearanceHolder = new AppearanceHolder();
						// hook up to SubObject notifications so we can propagate
						// them to our subscribers
						//
						this.itemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
                
					// make sure the appearance collection is set
					//
                    this.itemAppearanceHolder.Collection = this.Appearances;

					this.itemAppearanceHolder.Appearance	= value;

					// notify listeners of the prop change
					//
					this.NotifyPropChange( );
				}
			}
		}
		

		/// <summary>
		/// Returns true if the formatting element has been instantiated through the ItemAppearance
		/// property.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasItemAppearance
		{
			get 
			{
				return (null != this.itemAppearanceHolder ) && this.itemAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Indicates whether the appearance has been modified.
		/// </summary>
		/// <returns>True when the appearance has been modified.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeItemAppearance()
		{
			return this.HasItemAppearance && this.itemAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Discards the appearance.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetItemAppearance()
		{
			if ( this.HasItemAppearance )
			{
				this.itemAppearanceHolder.Reset();
				this.NotifyPropChange();
			}
		}

		#endregion //ItemAppearance

		#region CheckedAppearance
		/// <summary>
		/// Returns or sets an object that controls the formatting of various user interface elements. 
		/// (Read/Write)
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_CheckedAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
		public AppearanceBase CheckedAppearance
		{
			// Lazily creates checkedAppearanceHolder with the shared handler and links it to the
			// Appearances collection on every read.
			get 
			{
				if ( null == this.checkedAppearanceHolder )
				{
					this.checkedAppearanceHolder = new AppearanceHolder();
					// hook up to SubObject notifications so we can propagate
					// them to our subscribers
					//
					this.checkedAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
                
				// make sure the appearance collection is set
				//
                this.checkedAppearanceHolder.Collection = this.Appearances;
                
				return this.checkedAppearanceHolder.Appearance;
			}
		
			// Same guard as the other appearance setters: a different reference, or a holder
			// without an appearance, leads to assignment and NotifyPropChange.
			set 
			{
				// if the new value is different then the current one or the holder
				// hasn't been been instantiated, let's go ahead and set the value
				if ( null == this.checkedAppearanceHolder || !this.checkedAppearanceHolder.HasAppearance || value != this.checkedAppearanceHolder.Appearance )
				{
					// instantiate the apperance holder first if it's null
					if ( null == this.checkedAppearanceHolder )
					{
						this.checkedAppearanceHolder = new AppearanceHolder();
						// hook up to SubObject notifications so we can propagate
						// them to our subscribers
						//
						this.checkedAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
                
					// make sure the appearance collection is set
					//
                    this.checkedAppearanceHolder.Collection = this.Appearances;

					this.checkedAppearanceHolder.Appearance	= value;

					// notify listeners of the prop change
					//
					this.NotifyPropChange( );
				}
			}
		}
		

		/// <summary>
		/// Returns true if the formatting element has been instantiated through the CheckedAppearance
		/// property.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasCheckedAppearance
		{
			get 
			{
				return (null != this.checkedAppearanceHolder ) && this.checkedAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Indicates whether the appearance has been modified.
		/// </summary>
		/// <returns>True when the appearance has been modified.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeCheckedAppearance()
		{
			return this.HasCheckedAppearance && this.checkedAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Discards the appearance.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCheckedAppearance()
		{
			if ( this.HasCheckedAppearance )
			{
				this.checkedAppearanceHolder.Reset();
				this.NotifyPropChange();
			}
		}
		#endregion //CheckedAppearance

		#region SelectedAppearance
		/// <exclude />
		[ LocalizedDescription("LD_UltraContextMenuManager_P_SelectedAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase SelectedAppearance
		{
			// Lazily creates selectedAppearanceHolder and links it to the Appearances collection
			// on every read.
			get 
			{
				if ( null == this.selectedAppearanceHolder )
				{
					this.selectedAppearanceHolder = new AppearanceHolder();
					// hook up to SubObject notifications so we can propagate
					// them to our subscribers
					//
					this.selectedAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
                
				// make sure the appearance collection is set
				//
                this.selectedAppearanceHolder.Collection = this.Appearances;
                
				return this.selectedAppearanceHolder.Appearance;
			}
		
			set 
			{
				// if the new value is different then the current one or the holder
				// hasn't been been instantiated, let's go ahead and set the value
				if ( null == this.selectedAppearanceHolder || !this.selectedAppearanceHolder.HasAppearance || value != this.selectedAppearanceHolder.Appearance )
				{
					// instantiate the apperance holder first if it's null
					if ( null == this.selectedAppearanceHolder )
					{
						this.selectedAppearanceHolder = new AppearanceHolder();
						// hook up to SubObject notifications so we can propagate
						// them to our subscribers
						//
						this.selectedAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
                
					// make sure the appearance collection is set
					//
                    this.selectedAppearanceHolder.Collection = this.Appearances;

					this.selectedAppearanceHolder.Appearance	= value;

					// notify listeners of the prop change
					//
					this.NotifyPropChange( );
				}
			}
		}
		

		/// <exclude />
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasSelectedAppearance
		{
			get 
			{
				return (null != this.selectedAppearanceHolder ) && this.selectedAppearanceHolder.HasAppearance;
			}
		}

		/// <exclude />
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeSelectedAppearance()
		{
			return this.HasSelectedAppearance && this.selectedAppearanceHolder.ShouldSerialize();
		}

		/// <exclude />
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetSelectedAppearance()
		{
			if ( this.HasSelectedAppearance )
			{
				this.selectedAppearanceHolder.Reset();
				this.NotifyPropChange();
			}
		}
		#endregion //SelectedAppearance

		#region DefaultItemAppearance
		/// <summary>
		/// Returns or sets an object that controls the formatting of various user interface elements. 
		/// (Read/Write)
		/// </summary>
		[ LocalizedDescription("LD_UltraContextMenuManager_P_DefaultItemAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase DefaultItemAppearance
		{
			// Lazily creates defaultItemAppearanceHolder and links it to the Appearances
			// collection on every read.
			get 
			{
				if ( null == this.defaultItemAppearanceHolder )
				{
					this.defaultItemAppearanceHolder = new AppearanceHolder();
					// hook up to SubObject notifications so we can propagate
					// them to our subscribers
					//
					this.defaultItemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
                
				// make sure the appearance collection is set
				//
                this.defaultItemAppearanceHolder.Collection = this.Appearances;
                
				return this.defaultItemAppearanceHolder.Appearance;
			}
		
			set 
			{
				// if the new value is different then the current one or the holder
				// hasn't been been instantiated, let's go ahead and set the value
				if ( null == this.defaultItemAppearanceHolder || !this.defaultItemAppearanceHolder.HasAppearance || value != this.defaultItemAppearanceHolder.Appearance )
				{
					// instantiate the apperance holder first if it's null
					if ( null == this.defaultItemAppearanceHolder )
					{
						this.defaultItemAppearanceHolder = new AppearanceHolder();
						// hook up to SubObject notifications so we can propagate
						// them to our subscribers
						//
						this.defaultItemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
                
					// make sure the appearance collection is set
					//
                    this.defaultItemAppearanceHolder.Collection = this.Appearances;
                    
					this.defaultItemAppearanceHolder.Appearance	= value;

					// notify listeners of the prop change
					//
					this.NotifyPropChange( );
				}
			}
		}
		

		/// <summary>
		/// Returns true if the formatting element has been instantiated through the DefaultItemAppearance
		/// property.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasDefaultItemAppearance
		{
			get 
			{
				return (null != this.defaultItemAppearanceHolder ) && this.defaultItemAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Indicates whether the appearance has been modified.
		/// </summary>
		/// <returns>True when the appearance has been modified.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeDefaultItemAppearance()
		{
			return this.HasDefaultItemAppearance && this.defaultItemAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Discards the appearance.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDefaultItemAppearance()
		{
			if ( this.HasDefaultItemAppearance )
			{
				this.defaultItemAppearanceHolder.Reset();
				this.NotifyPropChange();
			}
		}
		#endregion //DefaultItemAppearance

		#region BackgroundAppearance

		/// <summary>
		/// Returns or sets an object that controls the formatting of various user interface elements. 
		/// (Read/Write)
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_BackgroundAppearance") ]
		public AppearanceBase BackgroundAppearance
		{
			// Lazily creates backgroundAppearanceHolder. ResolveAppearance merges this holder
			// before Appearance.
			get 
			{
				if ( null == this.backgroundAppearanceHolder )
				{
					this.backgroundAppearanceHolder = new AppearanceHolder();
					// hook up to SubObject notifications so we can propagate
					// them to our subscribers
					//
					this.backgroundAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
                
				// make sure the appearance collection is set
				//
                this.backgroundAppearanceHolder.Collection = this.Appearances;
                
				return this.backgroundAppearanceHolder.Appearance;
			}
		
			// Same guard as the other appearance setters. A change here affects ResolveAppearance
			// and NonClientPaint through the dirty flag on the next popup.
			set 
			{
				// if the new value is different then the current one or the holder
				// hasn't been been instantiated, let's go ahead and set the value
				if ( null == this.backgroundAppearanceHolder || !this.backgroundAppearanceHolder.HasAppearance || value != this.backgroundAppearanceHolder.Appearance )
				{
					// instantiate the apperance holder first if it's null
					if ( null == this.backgroundAppearanceHolder )
					{
						this.backgroundAppearanceHolder = new AppearanceHolder();
						// hook up to SubObject notifications so we can propagate
						// them to our subscribers
						//
						this.backgroundAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
                
					// make sure the appearance collection is set
					//
                    this.backgroundAppearanceHolder.Collection = this.Appearances;                    

					this.backgroundAppearanceHolder.Appearance	= value;

					// notify listeners of the prop change
					//
					this.NotifyPropChange( );
				}
			}
		}
		

		/// <summary>
		/// Returns true if the formatting element has been instantiated through the BackgroundAppearance
		/// property.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasBackgroundAppearance
		{
			get 
			{
				return (null != this.backgroundAppearanceHolder ) && this.backgroundAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Indicates whether the appearance has been modified.
		/// </summary>
		/// <returns>True when the appearance has been modified.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeBackgroundAppearance()
		{
			return this.HasBackgroundAppearance && this.backgroundAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Discards the appearance.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetBackgroundAppearance()
		{
			// Resets and notifies only when an appearance is present.
			if ( this.HasBackgroundAppearance )
			{
				this.backgroundAppearanceHolder.Reset();
				this.NotifyPropChange();
			}
		}
		#endregion //BackgroundAppearance
		#endregion // NotificationMembers

		#region ImageSize
		/// <summary>
		/// Gets/sets ImageSize property. Indicates the size of images associated with menu items
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_ImageSize") ]
		public Size ImageSize
		{
			get
			{
				return this.imageSize;
			}

			// An unchanged value returns before any check or notification.
			set
			{
				// if no change, simply return
				if (value == this.imageSize)
				{
					return;
				}

				// validate input range
				if (value.Width < 0 || value.Height < 0)
				{
					throw new ArgumentOutOfRangeException( /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_32")/* NOLOC <<*/, /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_33")/* NOLOC <<*/ );
				}

				// Stores the new size and marks menu item sizes dirty, so the next popup runs the
				// full owner-draw toggle.
				this.imageSize = value;
				this.NotifyPropChange();
			}
		}

		/// <exclude />
		protected bool ShouldSerializeImageSize()
		{
			// Serialized only when the size differs from DefaultImageSize.
			return this.imageSize != DefaultImageSize;
		}

		/// <exclude />
		public void ResetImageSize()
		{
			// Goes through the ImageSize setter, so resetting an already-default size returns
			// early without notifying.
			this.ImageSize = DefaultImageSize; 
		}

		#endregion //ImageSize

		#region Style

		/// <summary>
		/// Gets/sets Style property.
		/// </summary>
		[ LocalizedDescription("LD_UltraContextMenuManager_P_Style") ]
		[ DefaultValue(DefaultMenuStyle) ]
		[ LocalizedCategory("LC_Appearance") ]
		public MenuStyle Style
		{
			get
			{
				return this.menuStyle;
			}

			// Style also decides HighlightDisableItemsResolved, BorderStyleResolved, default
			// padding, default colors, and whether OnPopup uses owner drawing at all.
			set
			{
				// if no change, simply return
				if (this.menuStyle == value)
				{
					return;
				}

				// Marks item sizes dirty; the owner-draw toggle itself happens on the next
				// OnPopup.
				this.menuStyle = value;
				this.NotifyPropChange();
			}
		}

		#endregion //Style

		#region HighlightDisableItems

		/// <summary>
		/// Gets/sets HighlightDisableItems property, which indicates whether the mouse should be allowed to rest over disable items.
		/// </summary>
		[ LocalizedDescription("LD_UltraContextMenuManager_P_HighlightDisableItems") ]
		[ LocalizedCategory("LC_Appearance") ]
		[ DefaultValue(DefaultableBoolean.Default) ]
		public DefaultableBoolean HighlightDisableItems
		{
			get
			{
				return this.highlightDisableItems;
			}

			// Stores the value directly, with no equality check and no NotifyPropChange call.
			set
			{
				this.highlightDisableItems = value;
			}
		}

		/// <exclude />
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable( false ) ]
		public DefaultableBoolean HighlightDisableItemsResolved
		{
			get
			{
				// An explicit True or False always wins over the style-based default.
				if ( this.highlightDisableItems != DefaultableBoolean.Default )
					return this.highlightDisableItems;

				// With Default left in place, Office2000 and OfficeXP resolve to False and every
				// other style resolves to True. For example, Style = Custom with
				// HighlightDisableItems = Default gives True.
				switch ( this.Style )
				{
					case MenuStyle.Office2000:
					case MenuStyle.OfficeXP:
						return DefaultableBoolean.False;

					default:
						return DefaultableBoolean.True;
				}
			}
		}

		#endregion //HighlightDisableItems

		#region ShowShortcuts

		/// <summary>
		/// Gets/sets ShowShortcuts property.
		/// </summary>
		[ DefaultValue(DefaultShowShortcuts) ]
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_ShowShortcuts") ]
		public bool ShowShortcuts
		{
			get
			{
				return this.showShortcuts;
			}

			set
			{
				// if no change, simply return
				if (this.showShortcuts == value)
				{
					return;
				}

				this.showShortcuts = value;
				this.NotifyPropChange();
			}
		}

		#endregion //ShowShortcuts

		#region BorderStyle

		/// <summary>
		/// Gets/sets BorderStyle property.
		/// </summary>
		[ LocalizedDescription("LD_UltraContextMenuManager_P_BorderStyle") ]
		[ DefaultValue(UIElementBorderStyle.Default) ]
		[ LocalizedCategory("LC_Appearance") ]
		public UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.borderStyle;
			}

			set
			{
				// if no change, simply return
				if (this.borderStyle == value)
				{
					return;
				}

				this.borderStyle = value;
				this.NotifyPropChange();
			}
		}

		/// <exclude />
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable( false ) ]
		public UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// An explicit border style always wins. Only UIElementBorderStyle.Default falls
				// through to the style table below.
				if (this.borderStyle != UIElementBorderStyle.Default )
				    return this.borderStyle;

				// Custom and Office2000 resolve to Raised. OfficeXP, and any style without its own
				// case, resolve to Solid. StandardMenu keeps its own case even though it is listed
				// after default.
				switch ( this.Style )
				{
					case MenuStyle.Custom:
						return UIElementBorderStyle.Raised;

					case MenuStyle.Office2000:
						return UIElementBorderStyle.Raised;

					case MenuStyle.OfficeXP:
					default:
						return UIElementBorderStyle.Solid;

					// StandardMenu uses Solid only when the OS supports themes and the non-client
					// area is themed; otherwise it uses Raised.
					case MenuStyle.StandardMenu:
						if ( OSFeature.Feature.IsPresent( OSFeature.Themes ) && XPThemes.NonClientAreaThemed )
							return UIElementBorderStyle.Solid;

						return UIElementBorderStyle.Raised;
				}
			}
		}

		#endregion //BorderStyle

		#region Padding

		/// <summary>
		/// Gets/sets PaddingLeft property.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ DefaultValue(DefaultPadding) ]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_PaddingLeft") ]
		public int PaddingLeft
		{
			get
			{
				return this.paddingLeft;
			}

			// Values from 0 upward are accepted, and so is -1 (the style default). For example, -2
			// throws ArgumentOutOfRangeException with the value attached, while -1 is stored and
			// later turned into 0 or 1 by GetBorderWidth.
			set
			{
				// if no change, simply return
				if (this.paddingLeft == value)
				{
					return;
				}

				// validate input range
				if ( value < 0 && value != DefaultPadding )
				{
					throw new ArgumentOutOfRangeException( /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_34")/* NOLOC <<*/, value, /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_35")/* NOLOC <<*/ );
				}

				this.paddingLeft = value;
				this.NotifyPropChange();
			}
		}

		/// <summary>
		/// Gets/sets PaddingRight property.
		/// </summary>
		[ LocalizedDescription("LD_UltraContextMenuManager_P_PaddingRight") ]
		[ DefaultValue(DefaultPadding) ]
		[ LocalizedCategory("LC_Appearance") ]
		public int PaddingRight
		{
			get
			{
				return this.paddingRight;
			}

			// Same rules as PaddingLeft: unchanged values return early, and negatives other than
			// -1 throw before anything is stored.
			set
			{
				// if no change, simply return
				if (this.paddingRight == value)
				{
					return;
				}

				// validate input range
				if ( value < 0 && value != DefaultPadding )
				{
					throw new ArgumentOutOfRangeException( /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_34")/* NOLOC <<*/, value, /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_35")/* NOLOC <<*/ );

				}

				this.paddingRight = value;
				this.NotifyPropChange();
			}
		}

		/// <summary>
		/// Gets/sets PaddingTop property.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_PaddingTop") ]
		[ DefaultValue(DefaultPadding) ]
		public int PaddingTop
		{
			get
			{
				return this.paddingTop;
			}

			// Same validation as the other padding setters. GetBorderWidth maps -1 here to 1 for
			// every style.
			set
			{
				// if no change, simply return
				if (this.paddingTop == value)
				{
					return;
				}

				// validate input range
				if ( value < 0 && value != DefaultPadding )
				{
					throw new ArgumentOutOfRangeException( /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_34")/* NOLOC <<*/, value, /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_35")/* NOLOC <<*/ );

				}

				this.paddingTop = value;
				this.NotifyPropChange();
			}
		}

		/// <summary>
		/// Gets/sets PaddingBottom property.
		/// </summary>
		[ DefaultValue(DefaultPadding) ]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_PaddingBottom") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int PaddingBottom
		{
			get
			{
				return this.paddingBottom;
			}

			// Same validation as the other padding setters. GetBorderWidth maps -1 here to 1 for
			// every style.
			set
			{
				// if no change, simply return
				if (this.paddingBottom == value)
				{
					return;
				}

				// validate input range
				if ( value < 0 && value != DefaultPadding )
				{
					throw new ArgumentOutOfRangeException( /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_34")/* NOLOC <<*/, value, /* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_35")/* NOLOC <<*/ );

				}

				this.paddingBottom = value;
				this.NotifyPropChange();
			}
		}

		#endregion //Padding

		#region SubObjectPropChangeHandler

		/// <summary>
		/// Returns the handler used to receive property change notifications from sub objects.
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				// The delegate is built once and reused, so every holder subscribes and
				// unsubscribes the same instance.
				if ( this.subObjectPropChangeHandler == null )
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChange );

				return this.subObjectPropChangeHandler;
			}
		}

		#endregion //SubObjectPropChangeHandler

		#region MenuItems

		/// <summary>
		/// Returns the menu items of the context menu.
		/// </summary>
		[ Editor( typeof( QAD.UltraMenuItemCollectionEditor ), typeof( UITypeEditor ) ) ]
		[ Browsable( true ) ]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_MenuItems") ]
		[ LocalizedCategory("LC_Collections") ]
		[ ListBindable( false ) ]
		public virtual Menu.MenuItemCollection MenuItems
		{
			get
			{
				// Reads the field rather than the ContextMenu property, so it never creates the
				// menu and returns null before the menu exists or in design mode.
				if ( this.contextMenu == null )
					return null;

				return this.contextMenu.MenuItems;
			}
		}

		/// <summary>
		/// Returns true if the menu items should be serialized.
		/// </summary>
		/// <returns>True when there are menu items.</returns>
		protected bool ShouldSerializeMenuItems()
		{
			// Both parts go through MenuItems; a missing menu counts as nothing to serialize.
			return this.MenuItems != null && this.MenuItems.Count > 0;
		}

		#endregion //MenuItems

		#region Private Methods

		#region OnSubObjectPropChange

		/// <summary>
		/// Called when a sub object has a propertychange notification needs to be propagated.
		/// </summary>
		/// <param name="propChangeInfo">The PropChangeInfo associated with the PropertyChange notification.</param>
		protected virtual void OnSubObjectPropChange(PropChangeInfo propChangeInfo)
		{
			// FindTrigger(null) walks back to the change that started the notification chain, so a
			// nested font change is judged by its original property id.
			PropChangeInfo rootPropChange = propChangeInfo.FindTrigger( null );

			// changes to fonts or padding affect the size of the menu items
			//
			if ( rootPropChange.PropId is AppearancePropIds )
			{
				AppearancePropIds propId = (AppearancePropIds)rootPropChange.PropId;

				// Only FontData and Padding change item measurements. Other appearance properties,
				// such as colors, leave the dirty flag untouched.
				switch ( propId )
				{
					case AppearancePropIds.FontData:
					
					case AppearancePropIds.Padding:

						this.DirtyMenuItemSize( );
						break;
				}
			}
			else if ( rootPropChange.PropId is FontDataPropIds )
			{
				this.DirtyMenuItemSize( );
			}
		}

		#endregion //OnSubObjectPropChange

		#region NotifyPropChange

		/// <summary>
		/// Notifies subscribers of a property change.
		/// </summary>
		protected virtual void NotifyPropChange()
		{
			// Every settings change routes here. Overrides that skip the base call also skip
			// marking item sizes dirty.
			this.DirtyMenuItemSize( );
		}

		#endregion //NotifyPropChange

		#region DirtyMenuItemSize
		
		/// <summary>
		/// May be called to invalidate the condition that causes menu items
		/// to calculate the preferred size of the items.
		/// </summary>
		protected internal virtual void DirtyMenuItemSize( )
		{
			// Only sets the flag. The owner-draw reset waits until the next
			// UltraContextMenu.OnPopup, which also clears the flag.
			this.dirtyMenuItemSize = true;
		}

		#endregion //DirtyMenuItemSize

		#region CollapseSeparators

		/// <summary>
		/// Used when item sizes are dirty. Owner draw is turned off across the whole item tree and
		/// then back on, so the items go through another owner-drawn pass. StandardMenu returns
		/// first because it is never owner drawn.
		/// </summary>
		private void CollapseSeparators( )
		{
			// the standard menu is not owner drawn
			if ( this.Style == MenuStyle.StandardMenu )
				return;

			// loop all items and turn off the owner draw so the .net stuff will
			// control drawing of the separators
			this.CollapseSeparators(false, this.MenuItems);

			// then turn it on again after any structural changes have been made
			this.CollapseSeparators(true, this.MenuItems);
		}
		#endregion //CollapseSeparators

		#region ResolveAppearance

		/// <summary>
		/// Resolves the menu appearance and applies it to a resolved apperance object passed in by an owner control.
		/// </summary>
		/// <param name="appearance">The resolved <see cref="AppearanceData"/> object being passed in by an owner.</param>
		/// <param name="requestedProps">A combination of <see cref="AppearancePropFlags"/> flags representing the properties.</param>
		public void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// BackgroundAppearance is merged before Appearance, and both use the same
			// requestedProps flags passed by reference.
			if ( this.HasBackgroundAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.BackgroundAppearance.Data, ref requestedProps );

			// Appearance is merged after BackgroundAppearance. Absent holders are skipped through
			// the Has* checks, so they are never created here.
			if ( this.HasAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.Appearance.Data, ref requestedProps );

			MenuStyle menustyle;
			
			// The default background color is Menu																													
			if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) && ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
			{
				// Reached only when no merged appearance set BackColor and the caller still asks
				// for it. OfficeXP uses SystemColors.Window and every other style uses
				// SystemColors.Menu.
				menustyle = this.Style;

				switch ( menustyle )
				{
					case MenuStyle.OfficeXP:
						appearance.BackColor = SystemColors.Window;
						break;
					default:
						appearance.BackColor = SystemColors.Menu;
						break;
				}

				// Removes the BackColor flag once a default has been chosen, so the caller sees it
				// as resolved.
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			// The default border color is MenuText
			if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) && ( requestedProps & AppearancePropFlags.BorderColor ) != 0 )
			{
				// Same fallback rule for BorderColor: OfficeXP uses SystemColors.WindowFrame and
				// every other style uses SystemColors.MenuText.
				menustyle = this.Style;

				switch ( menustyle )
				{
					case MenuStyle.OfficeXP:
						appearance.BorderColor = SystemColors.WindowFrame;
						break;
					default:
						appearance.BorderColor = SystemColors.MenuText;
						break;
				}

				// Removes the BorderColor flag after supplying the default.
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			// The context menu has to act like a 3D thing
			if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) &&
			    ( requestedProps & AppearancePropFlags.BorderColor3DBase ) != 0 )
			{
			    // Copies whatever BackColor the earlier steps left in the structure, so a 3D
			    // border base follows the resolved or default back color. The BackColor block
			    // above has to run first.
			    appearance.BorderColor3DBase = appearance.BackColor;

			    requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}
		}

		#endregion //ResolveAppearance

		#region GetBorderWidth

		/// <summary>
		/// Returns a UIElementBorderWidths struct containing left, top, right, and bottom border
		/// widths for this menu manager.
		/// </summary>
		/// <returns>UIElementBorderWidths struct containing left, top, right, and
		/// bottom border widths for this menu manager</returns>
		protected internal virtual UIElementBorderWidths GetBorderWidth()
		{
			// Starts from the frame width that DrawUtility reports for the resolved border style
			// on all four sides; padding is added on top of it.
			UIElementBorderWidths borderWidths = 
				DrawUtility.CalculateBorderWidths( this.BorderStyleResolved, Border3DSide.All );

			// The raw property values may still be -1, which the switch below replaces with
			// per-style defaults.
			int left	= this.PaddingLeft;
			int right	= this.PaddingRight;
			int top		= this.PaddingTop;
			int bottom	= this.PaddingBottom;

			// a padding of -1 means the default padding for the style
			//
			switch ( this.Style )
			{
				// OfficeXP defaults to no horizontal padding and 1 pixel top and bottom. For
				// example, all paddings at -1 add 0, 0, 1 and 1 to the left, right, top and bottom
				// widths.
				case MenuStyle.OfficeXP:
					left    = ( left   == DefaultPadding ) ? 0 : left;
					right   = ( right  == DefaultPadding ) ? 0 : right;
					top     = ( top    == DefaultPadding ) ? 1 : top;
					bottom  = ( bottom == DefaultPadding ) ? 1 : bottom;
					break;

				// Every other style defaults to 1 pixel on each side. Explicit values pass through
				// unchanged; PaddingLeft = 3 adds 3 under any style.
				default:
					left    = ( left   == DefaultPadding ) ? 1 : left;
					right   = ( right  == DefaultPadding ) ? 1 : right;
					top     = ( top    == DefaultPadding ) ? 1 : top;
					bottom  = ( bottom == DefaultPadding ) ? 1 : bottom;
					break;
			}

			// The final width on each side is the border width plus the resolved padding for that
			// side.
			borderWidths.Left   += left;
			borderWidths.Right  += right;
			borderWidths.Top    += top;
			borderWidths.Bottom += bottom;
			
			// Returned by value, so callers can adjust the result without affecting later calls.
			return borderWidths;
		}
		#endregion //GetBorderWidth		

		#region EraseBackground

		/// <summary>
		/// This method gets called to do paint the background of the menu.
		/// </summary>
		/// <param name="e">PaintEventArgs</param>
		/// <returns>Returns true if the background was painted</returns>
		protected internal virtual bool EraseBackground(PaintEventArgs e)
		{
			// Paints nothing and reports success. Overrides can paint the menu background and
			// return their own result.
			return true;
		}

		#endregion //EraseBackground

		#region NonClientPaint

		/// <summary>
		/// Allows you to hook into the non client paint operation and paint
		/// the border and background.
		/// </summary>
		/// <param name="e">PaintEventArgs</param>
		/// <param name="displayRect">The display rect in non client area coordinates</param>
		/// <returns>Returns true if the non client area was painted</returns>
		protected internal virtual bool NonClientPaint( 
			PaintEventArgs e, 
			Rectangle displayRect )
		{
			// Starts from an empty AppearanceData, so every rendering property comes from the
			// merges and defaults in ResolveAppearance.
			AppearanceData appData = new AppearanceData();

			// resolve the appearance and border properties
			//
			AppearancePropFlags flags = AppearancePropFlags.AllRender;

			// Asking for AllRender makes ResolveAppearance supply default BackColor, BorderColor
			// and BorderColor3DBase for whatever the appearances leave unset.
			this.ResolveAppearance( ref appData, ref flags );

			// Fills displayRect with the resolved back color, limited to the paint clip rectangle.
			DrawUtility.DrawBackColor( 
							e.Graphics, 
							ref appData, 
							displayRect, 
							e.ClipRectangle, 
							true );

			// The border is drawn after the background so that it lies on top of the fill.
			UIElementBorderStyle newBorderStyle = this.BorderStyleResolved;

			// Passes flatMode as false, so DrawUtility.AdjustBorderStyle keeps the resolved style
			// when choosing how to draw it.
			DrawBorders( e.Graphics, 
						 newBorderStyle,
						 Border3DSide.All,
				         appData.BorderColor,
				         appData.BorderColor3DBase,
				         displayRect,
				         e.ClipRectangle,
						 false );

			// ok we handled it
			return true;
		}
		#endregion //NonClientPaint

		#region CollapseSeparators

		private void CollapseSeparators( bool ownerDraw, Menu.MenuItemCollection items )
		{
			// Walks the whole tree depth first. An empty collection simply ends that branch.
			foreach  ( MenuItem item in items )
			{
				// Only UltraMenuItem entries have OwnerDraw changed. Children of every item are
				// still visited through the recursive call.
				if ( item is UltraMenuItem )
				{
					item.OwnerDraw = ownerDraw;
				}

				// process any children
				this.CollapseSeparators( ownerDraw, item.MenuItems );
			}
		}
		#endregion //CollapseSeparators

		#region InstallWndProcTrapper

		/// <summary>
		/// The flag is raised before the attempt, so even a failed install leaves it set. A failure
		/// is reported only by the false return value.
		/// </summary>
		private bool InstallWndProcTrapper( )
		{
			this.isWndProcTrapperInstalled = true;

			try
			{
				// Asserts unmanaged-code permission for the native hook calls that follow.
				SecurityPermission perm = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );
				perm.Assert( );

				this.InstallApplicationHook( );

				return true;

			} 
			catch ( Exception ) 
			{
				// Any exception from the permission assert or the hook install is swallowed and
				// turned into false.
				return false;
			}
		}

		#endregion // InstallWndProcTrapper

		#region UninstallWndProcTrapper

		/// <summary>
		/// Called from Dispose and from the hook callback. Exceptions are swallowed, so teardown
		/// never throws.
		/// </summary>
		private void UninstallWndProcTrapper( )
		{
			try
			{
				SecurityPermission perm = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );
				perm.Assert( );

				// Returns at once when no hook handle is held, so repeated calls do nothing.
				this.UninstallApplicationHook( );

			} 
			catch ( Exception ) 
			{
			}
		}

		#endregion // UninstallWndProcTrapper

		#region InstallApplicationHook

		/// <summary>
		/// Keeps at most one hook: an existing handle is released before a new one is requested.
		/// </summary>
		private void InstallApplicationHook( )
		{
			if ( this.hookHandle != IntPtr.Zero )
				this.UninstallApplicationHook( );

			// The delegate is created only once and reused for every later install.
			if ( this.hookDelegate == null )
				this.hookDelegate = new UnsafeNativeMethods.HookProcedure( this.OnMessageHooked );

			// WH_CALLWNDPROC on the current thread, with no module handle, sees messages sent to
			// windows on this UI thread, which includes the popup menu window the system creates.
			this.hookHandle = UnsafeNativeMethods.SetWindowsHookEx( 
				UnsafeNativeMethods.HookType.WH_CALLWNDPROC, this.hookDelegate, 0, System.AppDomain.GetCurrentThreadId( ) );
		}

		#endregion // InstallApplicationHook

		#region UninstallApplicationHook

		/// <summary>
		/// Guarded by the zero check, so a double unhook cannot happen.
		/// </summary>
		private void UninstallApplicationHook( )
		{
			if ( this.hookHandle == IntPtr.Zero )
				return;

			// The handle is cleared after unhooking, so the next install starts fresh.
			UnsafeNativeMethods.UnhookWindowsHookEx( this.hookHandle );
			this.hookHandle = IntPtr.Zero;
		}

		#endregion // UninstallApplicationHook

		#region OnMessageHooked

		/// <summary>
		/// Runs for each message the hook sees. It reacts to only three message ids and always
		/// passes the message down the hook chain.
		/// </summary>
		private int OnMessageHooked( int nCode, IntPtr wParam, IntPtr lParam )
		{
			// lParam is copied into a managed HookMessageData structure, from which the target
			// window and message id are read.
			UnsafeNativeMethods.HookMessageData msg = (UnsafeNativeMethods.HookMessageData)Marshal.PtrToStructure( lParam, 
				typeof( UnsafeNativeMethods.HookMessageData ) );

			switch ( msg.message )
			{
				case 0x0001: // WM_CREATE
				{
					// A 40-character buffer; its capacity is passed as the maximum length, so
					// longer class names are cut short. Trailing whitespace is trimmed before the
					// compare.
					StringBuilder className = new StringBuilder( 40 );
					UnsafeNativeMethods.GetClassName( msg.hwnd, className, className.Capacity );

					// the window class of popup menus
					if ( className.ToString( ).Trim( ) == "#32768" )
						MenuWindowHelper.OnPopupMenuCreated( this, msg.hwnd );

					break;
				}

				case 0x0211: // WM_ENTERMENULOOP
				{
					// The first menu-loop entry after an install only clears the flag, keeping the
					// hook for the menu that is opening. A later entry with the flag already
					// cleared removes the hook.
					if ( this.isWndProcTrapperInstalled )
						this.isWndProcTrapperInstalled = false;
					else
						this.UninstallWndProcTrapper( );

					break;
				}

				case 0x0212: // WM_EXITMENULOOP
				{
					// Leaving the menu loop always removes the hook. The next OnPopup installs it
					// again.
					this.UninstallWndProcTrapper( );
					break;
				}
			}

			// Forwards every message, whether handled or not, so other hooks on the thread still
			// receive it.
			return UnsafeNativeMethods.CallNextHookEx( this.hookHandle, nCode, wParam, lParam );
		}

		#endregion // OnMessageHooked

		#region DrawBorders (Static)
		
		/// <exclude />
		public static void DrawBorders( 
			Graphics gr,
			UIElementBorderStyle style,
			Border3DSide sides,
			Color borderColor,
			Color borderColor3DBase,
			Rectangle rect,
			Rectangle invalidRect,
			bool flatMode)
		{
			// The style is normalized for flatMode before drawing. After that, None and Default
			// draw nothing.
			style = DrawUtility.AdjustBorderStyle(style, flatMode);

			if( UIElementBorderStyle.None == style || 
				UIElementBorderStyle.Default == style )
			{
				return;
			}

			switch( style )
			{			
				case UIElementBorderStyle.Solid:
				{
					// The Solid, Dashed and Dotted styles draw a one-pass border in borderColor,
					// using the matching ButtonBorderStyle.
					ControlPaint.DrawBorder( 
						gr,
						rect,
						borderColor,
						ButtonBorderStyle.Solid );

					break;
				}

				case UIElementBorderStyle.Dashed:
				{
					ControlPaint.DrawBorder( 
						gr,
						rect,
						borderColor,
						ButtonBorderStyle.Dashed );

					break;
				}
				
				case UIElementBorderStyle.Dotted:
				{
					ControlPaint.DrawBorder( 
						gr,
						rect,
						borderColor,
						ButtonBorderStyle.Dotted );

					break;
				}

				// Raised and Inset use borderColor3DBase instead of borderColor, so
				// ResolveAppearance's copy of the back color decides their shading.
				case UIElementBorderStyle.Raised:
				{
					ControlPaint.DrawBorder( gr, rect, borderColor3DBase, ButtonBorderStyle.Outset );

					break;
				}

				case UIElementBorderStyle.Inset:
				{
					ControlPaint.DrawBorder( gr, rect, borderColor3DBase, ButtonBorderStyle.Inset );

					break;
				}

				case UIElementBorderStyle.InsetSoft:
				{
					// InsetSoft draws left and top in the dark color and right and bottom in the
					// light color, each 1 pixel wide.
					Color darkColor			= SystemColors.ControlDark;
					Color lightLightColor	= SystemColors.ControlLightLight;

					ButtonBorderStyle border3DStyle = ButtonBorderStyle.Solid;

					// Only a base color different from SystemColors.Control replaces the system
					// shades with ones derived from that base.
					if (borderColor3DBase != System.Drawing.SystemColors.Control )
					{
						darkColor = ControlPaint.Dark( borderColor3DBase );

						lightLightColor = ControlPaint.LightLight( borderColor3DBase );
					}

					ControlPaint.DrawBorder(
						gr,
						rect,

						darkColor,			1, border3DStyle,	// left
						darkColor,			1, border3DStyle,	// top
						lightLightColor,	1, border3DStyle,	// right
						lightLightColor,	1, border3DStyle );	// bottom

					break;
				}

				case UIElementBorderStyle.RaisedSoft:
				{
					// RaisedSoft is the mirror of InsetSoft: light on the left and top, dark on
					// the right and bottom.
					Color lightLightColor	= SystemColors.ControlLightLight;
					Color darkColor			= SystemColors.ControlDark;

					ButtonBorderStyle border3DStyle = ButtonBorderStyle.Solid;

					if ( borderColor3DBase != System.Drawing.SystemColors.Control )
					{
						lightLightColor = ControlPaint.LightLight( borderColor3DBase );

						darkColor		= ControlPaint.Dark( borderColor3DBase );
					}

					ControlPaint.DrawBorder(
						gr,
						rect,

						lightLightColor,	1, border3DStyle,	// left
						lightLightColor,	1, border3DStyle,	// top
						darkColor,			1, border3DStyle,	// right
						darkColor,			1, border3DStyle );	// bottom

					break;
				}

				case UIElementBorderStyle.Etched:
				{
					// draw the border twice with the colors swapped the second time
					for (int i = 0; i < 2; i++)
					{
						// Colors are recalculated on each pass, so the swap in the second pass
						// always starts from dark and light in their original order.
						Color c = SystemColors.ControlDark;
						Color c2 = SystemColors.ControlLightLight;

						ButtonBorderStyle bbs = ButtonBorderStyle.Solid;

						if (borderColor3DBase != System.Drawing.SystemColors.Control)
						{
							c = ControlPaint.Dark(borderColor3DBase);
							c2 = ControlPaint.LightLight(borderColor3DBase);
						}

						// The second pass swaps the two colors and shrinks the rectangle by 1
						// pixel on every side, which draws an inner ring that is shaded the
						// opposite way. rect is a value-type parameter, so the caller's rectangle
						// is unchanged.
						if (1 == i)
						{
							Color temp = c;
							c = c2;
							c2 = temp;

							rect.Inflate(-1, -1);
						}

						// Dark goes on the left and top edges and light on the right and bottom
						// edges, each 1 pixel wide, in solid style.
						ControlPaint.DrawBorder(gr, rect, c, 1, bbs, c, 1, bbs, c2, 1, bbs, c2, 1, bbs);
					}
					break;
				}
			};
		}

		#endregion // DrawBorders (Static)
		#endregion // Private Methods

		#region IUltraLicensedComponent
		/// <summary>
		/// Explicit implementation that returns the license field as it stands.
		/// </summary>
		Infragistics.Shared.UltraLicense Infragistics.Shared.IUltraLicensedComponent.License
		{
			get{ return license; }		
		}
		#endregion //IUltraLicensedComponent

		#region Properties

		#region About
		/// <summary>
		/// Returns the about information for the control
		/// </summary>
		[ Editor( typeof( Infragistics.Shared.AboutDialogEditor ), typeof( System.Drawing.Design.UITypeEditor ) ) ]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ LocalizedDescription("LD_UltraContextMenuManager_P_About") ]
		[ LocalizedCategory( "LC_Design" )]
		[ ParenthesizePropertyName(true) ]
		[ DesignOnly(true )]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public object About { get{ return null; } }
		#endregion //About

		#region ContextMenu

		/// <summary>
		/// Gets/sets the ContextMenu. For internal use only.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ), Browsable( false ) ]
		public UltraContextMenu ContextMenu
		{
			get
			{
				// Outside design mode, the menu is created on first read and gets this manager as
				// Owner. In design mode the current field, possibly null, is returned without
				// creating anything.
				if ( !this.DesignMode && null == this.contextMenu )
				{
					this.contextMenu = new UltraContextMenu();
					this.contextMenu.Owner = this;
				}
				
				return this.contextMenu;
			}

			set
			{
				// Stores the menu as given; its Owner is not changed here.
				this.contextMenu = value;
			}
		}
		#endregion //ContextMenu
		#endregion //Properties

		#region UltraContextMenu

		/// <summary>
		/// Overridden ContextMenu class.
		/// </summary>
		/// <remarks>
		/// <para class="body">A developer can use this class as they would the standard .Net ContextMenu class, with 
		/// the added benefit that any menu items inside this menu will have all the properties associated
		/// with the UltraContextMenuManager.</para>
		/// </remarks>
		[ DesignTimeVisible(false) ]
		[ToolboxBitmap(typeof(Infragistics.Win.UltraWinDock.UltraDockManager), "Menus.UltraContextMenu.bmp")]
		[ ToolboxItem(false) ]
		public class UltraContextMenu : System.Windows.Forms.ContextMenu
		{
			#region Member Variables

			/// <summary>
			/// Starts null. OnPopup only applies manager settings once an owner has been assigned,
			/// and the Owner setter refuses null afterwards.
			/// </summary>
			private UltraContextMenuManager owner = null;

			#endregion //Member Variables

			#region Constructors

			/// <summary>
			/// Creates a new instance of an UltraContextMenu objects.
			/// </summary>
			public UltraContextMenu()
			{
			}

			/// <summary>
			/// Creates a new instance of an UltraContextMenu object containing all the
			/// menu items specified as an array.
			/// </summary>
			/// <param name="menuItems">Array of MenuItems for the shortcut menu.</param>
			public UltraContextMenu( MenuItem [] menuItems ) : base( menuItems )
			{
			}

			#endregion //Constructors

			#region Owner

			/// <summary>
			/// Gets/sets Owner property.
			/// </summary>
			[ Browsable( false ) ]
			public UltraContextMenuManager Owner
			{
				get
				{
					return this.owner;
				}

				// Assigning the current owner again returns early. Assigning null always throws
				// NotSupportedException, even when no owner has been set yet.
				set
				{
					// if no change, simply return
					if (value == this.owner)
					{
						return;
					}

					// the owner must be a non-null value at all times
					if (value == null)
					{
						throw new NotSupportedException(/* NOLOC >>*/ResourceStrings.GetString("LE_V2_Exception_36")/* NOLOC <<*/);
					}
					
					this.owner = value;
				}
			}

			#endregion //Owner

			#region Base Class Overrides

			#region OnPopup

			/// <summary>
			/// Raises the Popup event
			/// </summary>
			/// <param name="e"><see cref="EventArgs"/></param>
			protected override void OnPopup(EventArgs e)
			{
				// A menu without an owner skips all manager handling and only raises the Popup
				// event.
				if ( this.owner != null )
				{
				    // StandardMenu turns owner draw off for the whole item tree and installs no
				    // hook.
				    if (this.owner.Style == MenuStyle.StandardMenu)
				    {
				        this.owner.CollapseSeparators( false, this.MenuItems );
				    }
				    else
				    {
						// The hook is installed before base.OnPopup raises Popup and before the
						// menu window is created, so the hook sees that window's WM_CREATE.
						this.owner.InstallWndProcTrapper( );

				        // When sizes are dirty, the flag is cleared first and the full off-then-on
				        // toggle runs. Otherwise owner draw is only switched on for items that are
				        // currently off.
				        if ( this.owner.dirtyMenuItemSize )
				        {
				            this.owner.dirtyMenuItemSize = false;
				            this.owner.CollapseSeparators( false, this.MenuItems );
				            this.owner.CollapseSeparators( true, this.MenuItems );
				        }
				        else
				        {
				            this.owner.CollapseSeparators( true, this.MenuItems );
				        }
				    }
				}

				// The Popup event is raised only after owner draw and the hook are in their final
				// state for this popup.
				base.OnPopup(e);
			}

			#endregion //OnPopup
			#endregion // Base Class Overrides
		}
		#endregion //UltraContextMenu
	}
}
