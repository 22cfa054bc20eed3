/*
 * Stores the per-pane appearance, behaviour and layout overrides used by a dock manager. Every
 * value starts unset (Default, or -1 for sizes), and an unset value defers to a broader setting.
 * The twelve appearance holders are created lazily by their property getters and setters, and
 * every change is reported through NotifyPropChange with a property id. Until AttachToDockManager
 * supplies a manager, holders are neither subscribed for change events nor bound to the manager's
 * appearance collection. GetObjectData writes only non-default values and the deserialization
 * constructor reads them back by name. Reset, InitializeFrom and Clone return the object to
 * defaults or copy another instance.
 */
using System;
using System.Reflection;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// A class for containing configurable pane properties.
	/// </summary>
	[Serializable()]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class PaneSettings : SubObjectBase, ISerializable
	{
		#region Constants

		/// <summary>
		/// Sentinel and lower bound for PaddingBottom: -1 means unset, and the setter rejects
		/// anything below it. All four constants in this region share the value -1, but each
		/// padding property is checked only against the constant it names, so changing one constant
		/// affects only the properties that use it.
		/// </summary>
		internal const int UnsetPaddingValue					= -1;
		/// <summary>
		/// Sentinel and lower bound for PaddingLeft. The DefaultValue attribute, GetObjectData,
		/// ShouldSerialize and Reset all compare against this same constant.
		/// </summary>
		private const int NoPaddingLeft					    = -1;
		/// <summary>
		/// Shared by PaddingRight and TabWidth as both the unset value and the lower bound. For
		/// TabWidth the property remarks describe -1 as automatic sizing to fit the pane's text.
		/// </summary>
		internal const int UnsetDimension						= -1;
		/// <summary>
		/// Sentinel and lower bound for PaddingTop. It is used the same way as the other padding
		/// constants: values below it throw, and a value equal to it is not serialized.
		/// </summary>
		private const int NoPaddingTop							= -1;

		#endregion // Constants

		# region Private Members

		/// <summary>
		/// The owning dock manager. It is null until AttachToDockManager runs and is null again
		/// after OnDispose. While it is null, holders created by the getters are not subscribed to
		/// change events and are not given the manager's Appearances collection.
		/// </summary>
		private UltraDockManager manager					        = null;
		/// <summary>
		/// Holder behind the Appearance property. Like every holder field here, it stays null until
		/// a getter, setter, InitializeFrom or the deserialization constructor creates it. Has
		/// checks test for null so that queries never allocate a holder.
		/// </summary>
		private AppearanceHolder   baseAppearance				    = null;
		/// <summary>
		/// The next eight holders back the active, plain and hot-tracking variants of the caption,
		/// pane and tab appearances. Each is paired below with a public property, a Has check, a
		/// ShouldSerialize method and a Reset method that share one pattern.
		/// </summary>
		private AppearanceHolder   appearanceCaptionActive		    = null;
		private AppearanceHolder   appearancePaneActive			    = null;
		private AppearanceHolder   appearanceTabActive			    = null;
		private AppearanceHolder   appearanceCaption               = null; 
		private AppearanceHolder   appearanceCaptionHotTracking    = null;
		private AppearanceHolder   appearanceTabHotTracking		= null;
		private AppearanceHolder   appearancePane					= null;
		private AppearanceHolder   appearanceTab					= null;
        /// <summary>
        /// Behaviour flags. Default means unset, and per the property remarks the matching
        /// manager-level setting then applies. Only non-Default values are written by GetObjectData
        /// or counted by ShouldSerialize.
        /// </summary>
        private DefaultableBoolean allowPin					= DefaultableBoolean.Default;
		private DefaultableBoolean allowDragging				= DefaultableBoolean.Default;
		private DefaultableBoolean allowDockLeft				= DefaultableBoolean.Default;
		private DefaultableBoolean allowDockTop					= DefaultableBoolean.Default;
		private DefaultableBoolean allowDockRight				= DefaultableBoolean.Default;
		private DefaultableBoolean allowDockBottom				= DefaultableBoolean.Default;
		private DefaultableBoolean allowClose					= DefaultableBoolean.Default;
		private DefaultableBoolean allowFloating				= DefaultableBoolean.Default;
		private DefaultableBoolean allowMaximize				= DefaultableBoolean.Default;
		private DefaultableBoolean allowMinimize				= DefaultableBoolean.Default;
		private DefaultableBoolean allowResize					= DefaultableBoolean.Default;
		/// <summary>
		/// Border styles for the caption and body areas. Default is treated as unset in the same
		/// way as the flags above.
		/// </summary>
		private UIElementBorderStyle    borderStyleCaption			= UIElementBorderStyle.Default;
		private UIElementBorderStyle    borderStylePane				= UIElementBorderStyle.Default;
		/// <summary>
		/// Holders for the three sliding group appearances. They follow the same lazy creation,
		/// subscription and reset rules as the other holders.
		/// </summary>
		private AppearanceHolder   appearanceSlidingGroupActive = null;
		private AppearanceHolder   appearanceSlidingGroupHotTracking = null;
		private AppearanceHolder   appearanceSlidingGroup = null;
		/// <summary>
		/// Caption visibility. It is serialized only when it is not Default.
		/// </summary>
		private DefaultableBoolean showCaption				= DefaultableBoolean.Default;
		/// <summary>
		/// Each padding side starts at its own sentinel constant, -1. Values of 0 or more are
		/// explicit padding, and the setters reject values below -1.
		/// </summary>
		private int paddingLeft = PaneSettings.NoPaddingLeft;
		private int paddingRight					= PaneSettings.UnsetDimension;
		private int paddingTop						= PaneSettings.NoPaddingTop;
		private int paddingBottom					= PaneSettings.UnsetPaddingValue;
		/// <summary>
		/// The literal -1 here equals UnsetDimension, which the setter, GetObjectData,
		/// ShouldSerialize and Reset all compare against.
		/// </summary>
		private int tabWidth						= -1;
		/// <summary>
		/// Action taken on a pane double click. Default is treated as unset by GetObjectData and
		/// ShouldSerialize.
		/// </summary>
		PaneDoubleClickAction paneDblClickAction	= PaneDoubleClickAction.Default;

		#endregion // Private Members

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> class
		/// </summary>
		public PaneSettings() : base()
		{
		}

		#endregion // Constructors

		#region Base Class Overrides

		#region GetObjectData

		/// <summary>
		/// Writes only values that differ from their defaults, so a new instance produces an info
		/// holding just the assembly name and whatever SerializeTag adds. Every key written here
		/// must match a case label in the deserialization constructor, otherwise the value is
		/// silently dropped when the stream is read back.
		/// </summary>
		void ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			// Records the assembly name for the serialized type, so reading the stream resolves
			// the type against that name.
			info.AssemblyName = "Infragistics.Win.UltraWinDock";

			// An appearance is written only when its holder exists, holds an appearance and its
			// own ShouldSerialize agrees. These checks read the fields, so serializing never
			// creates a holder as a side effect.
			if (this.ShouldSerializeAppearance())
				Utils.SerializeProperty(info, "Appearance", this.baseAppearance);

			if (this.ShouldSerializeActiveCaptionAppearance())
				Utils.SerializeProperty(info, "ActiveCaptionAppearance", this.appearanceCaptionActive);

			if (this.ShouldSerializeActivePaneAppearance())
				Utils.SerializeProperty(info, "ActivePaneAppearance", this.appearancePaneActive);

			if (this.ShouldSerializeActiveTabAppearance())
				Utils.SerializeProperty(info, "ActiveTabAppearance", this.appearanceTabActive);

			if (this.ShouldSerializeCaptionAppearance())
				Utils.SerializeProperty(info, "CaptionAppearance", this.appearanceCaption);

			if (this.ShouldSerializeHotTrackingCaptionAppearance())
				Utils.SerializeProperty(info, "HotTrackingCaptionAppearance", this.appearanceCaptionHotTracking);

			if (this.ShouldSerializeHotTrackingTabAppearance())
				Utils.SerializeProperty(info, "HotTrackingTabAppearance", this.appearanceTabHotTracking);

			if (this.ShouldSerializePaneAppearance())
				Utils.SerializeProperty(info, "PaneAppearance", this.appearancePane);

			if (this.ShouldSerializeTabAppearance())
				Utils.SerializeProperty(info, "TabAppearance", this.appearanceTab);

			// The tag is handled by the base class helpers. On reading, the constructor passes the
			// "Tag" entry to DeserializeTag.
			this.SerializeTag(info);

			// Flags are compared through the public getters, which return the fields unchanged. A
			// flag still at Default adds no entry.
			if (this.AllowClose != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowClose", this.AllowClose);

			if (this.AllowDockBottom != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowDockBottom", this.AllowDockBottom);

			// The key is AllowDockingLeft, not the property name AllowDockLeft; right and top
			// follow the same pattern. The deserialization cases use the same spellings, so
			// renaming a key on one side only would break round-tripping.
			if (this.AllowDockLeft != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowDockingLeft", this.AllowDockLeft);

			if (this.AllowDockRight != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowDockingRight", this.AllowDockRight);

			if (this.AllowDockTop != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowDockingTop", this.AllowDockTop);

			if (this.AllowMinimize != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowMinimize", this.AllowMinimize);

			if (this.AllowMaximize != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowMaximize", this.AllowMaximize);

			if (this.AllowPin != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowPin", this.AllowPin);

			if (this.AllowDragging != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowDragging", this.AllowDragging);

			if (this.AllowFloating != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowFloating", this.AllowFloating);

			if (this.AllowResize != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "AllowResize", this.AllowResize);

			if (this.ShowCaption != DefaultableBoolean.Default)
				Utils.SerializeProperty(info, "ShowCaption", this.ShowCaption);

			// Border styles are written only when not Default, matching the two BorderStyle cases
			// in the constructor.
			if (this.BorderStyleCaption != UIElementBorderStyle.Default)
				Utils.SerializeProperty(info, "BorderStyleCaption", this.BorderStyleCaption);

			if (this.BorderStylePane != UIElementBorderStyle.Default)
				Utils.SerializeProperty(info, "BorderStylePane", this.BorderStylePane);

			// Each padding side is compared against its own sentinel. For example, a PaddingBottom
			// of 4 is written, while -1 is skipped and comes back as the field default.
			if (this.PaddingBottom != PaneSettings.UnsetPaddingValue)
				Utils.SerializeProperty(info, "PaddingBottom", this.PaddingBottom);

			if (this.PaddingLeft != PaneSettings.NoPaddingLeft)
				Utils.SerializeProperty(info, "PaddingLeft", this.PaddingLeft);

			if (this.PaddingRight != PaneSettings.UnsetDimension)
				Utils.SerializeProperty(info, "PaddingRight", this.PaddingRight);

			if (this.PaddingTop != PaneSettings.NoPaddingTop)
				Utils.SerializeProperty(info, "PaddingTop", this.PaddingTop);

			// A TabWidth of -1 (automatic) is omitted. An explicit width such as 80 is written and
			// restored directly into the field.
			if (this.TabWidth != PaneSettings.UnsetDimension)
				Utils.SerializeProperty(info, "TabWidth", this.TabWidth);

			// The sliding group holders are written after the scalar values. The order does not
			// matter on reading because the constructor matches entries by name.
			if (this.ShouldSerializeActiveSlidingGroupAppearance())
				Utils.SerializeProperty(info, "ActiveSlidingGroupAppearance", this.appearanceSlidingGroupActive);

			if (this.ShouldSerializeHotTrackingSlidingGroupAppearance())
				Utils.SerializeProperty(info, "HotTrackingSlidingGroupAppearance", this.appearanceSlidingGroupHotTracking);

			if (this.ShouldSerializeSlidingGroupAppearance())
				Utils.SerializeProperty(info, "SlidingGroupAppearance", this.appearanceSlidingGroup);

			// DoubleClickAction is written last, and only when it is not Default.
			if (this.DoubleClickAction != PaneDoubleClickAction.Default)
				Utils.SerializeProperty(info, "DoubleClickAction", this.DoubleClickAction);
		}

		#endregion //GetObjectData

		#region DeserializationConstructor

		/// <summary>
		/// Constructor used during deserialization.
		/// </summary>
		/// <param name="info">Serialization information</param>
		/// <param name="context">Streaming context</param>
		protected PaneSettings(SerializationInfo info, StreamingContext context)
		{
			// Walks every stored entry by name, so entry order in the stream does not matter and
			// names with no matching case are ignored. Fields with no entry keep their initializer
			// defaults. The manager is null here, so holders rebuilt now get no subscription until
			// AttachToDockManager is called.
			foreach ( SerializationEntry entry in info )
			{
				switch (entry.Name)
				{
					// Each appearance case passes the expected type and the field's current value,
					// which is normally still null at this point, and stores the returned holder.
					case "Appearance":
						this.baseAppearance = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.baseAppearance);
						break;
					case "ActiveCaptionAppearance":
						this.appearanceCaptionActive = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearanceCaptionActive);
						break;
					case "ActivePaneAppearance":
						this.appearancePaneActive = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearancePaneActive);
						break;
					case "ActiveTabAppearance":
						this.appearanceTabActive = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearanceTabActive);
						break;
					case "CaptionAppearance":
						this.appearanceCaption = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.appearanceCaption );
						break;
					case "HotTrackingCaptionAppearance":
						this.appearanceCaptionHotTracking = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearanceCaptionHotTracking);
						break;
					case "HotTrackingTabAppearance":
						this.appearanceTabHotTracking = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearanceTabHotTracking);
						break;
					case "PaneAppearance":
						this.appearancePane = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearancePane);
						break;
					case "TabAppearance":
						this.appearanceTab = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearanceTab);
						break;
					// Tag restoration is delegated to the base class helper, the counterpart of
					// SerializeTag in GetObjectData.
					case "Tag":
						this.DeserializeTag( entry );
						break;
					// Each flag case passes the field's initializer value, Default, as the third
					// argument and casts the result back to DefaultableBoolean.
					case "AllowClose":
						this.allowClose = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowClose);
						break;
					case "AllowDockBottom":
						this.allowDockBottom = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowDockBottom);
						break;
					// Matches the AllowDockingLeft key written by GetObjectData. The right and top
					// cases below use the same prefix.
					case "AllowDockingLeft":
						this.allowDockLeft = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowDockLeft);
						break;
					case "AllowDockingRight":
						this.allowDockRight = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowDockRight);
						break;
					case "AllowDockingTop":
						this.allowDockTop = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowDockTop);
						break;
					case "AllowMinimize":
						this.allowMinimize = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowMinimize);
						break;
					case "AllowMaximize":
						this.allowMaximize = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowMaximize);
						break;
					case "AllowPin":
						this.allowPin = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowPin);
						break;
					case "AllowDragging":
						this.allowDragging = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowDragging);
						break;
					case "AllowFloating":
						this.allowFloating = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowFloating);
						break;
					case "AllowResize":
						this.allowResize = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.allowResize);
						break;
					case "ShowCaption":
						this.showCaption = (DefaultableBoolean)Utils.DeserializeProperty(entry, typeof(DefaultableBoolean), this.showCaption);
						break;
					// Border styles are assigned straight to their fields, bypassing the setters,
					// so no change notification is raised during construction.
					case "BorderStyleCaption":
						this.borderStyleCaption = (UIElementBorderStyle)Utils.DeserializeProperty(entry, typeof(UIElementBorderStyle), this.borderStyleCaption);
						break;
					case "BorderStylePane":
						this.borderStylePane = (UIElementBorderStyle)Utils.DeserializeProperty(entry, typeof(UIElementBorderStyle), this.borderStylePane);
						break;
					// Padding values go straight to the fields without the setter's lower-bound
					// check or notification, so the stored integer is kept as read.
					case "PaddingBottom":
						this.paddingBottom = (int)Utils.DeserializeProperty( entry, typeof( int ), this.paddingBottom );
						break;
					case "PaddingLeft":
						this.paddingLeft = (int)Utils.DeserializeProperty( entry, typeof( int ), this.paddingLeft );
						break;
					case "PaddingRight":
						this.paddingRight = (int)Utils.DeserializeProperty( entry, typeof( int ), this.paddingRight );
						break;
					case "PaddingTop":
						this.paddingTop = (int)Utils.DeserializeProperty( entry, typeof( int ), this.paddingTop );
						break;
					// TabWidth is restored in the same direct way as padding.
					case "TabWidth":
						this.tabWidth = (int)Utils.DeserializeProperty( entry, typeof( int ), this.tabWidth );
						break;
					// The sliding group holders are rebuilt like the other holders. They receive
					// no collection until a property read or write after attachment.
					case "ActiveSlidingGroupAppearance":
						this.appearanceSlidingGroupActive = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearanceSlidingGroupActive);
						break;
					case "HotTrackingSlidingGroupAppearance":
						this.appearanceSlidingGroupHotTracking = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearanceSlidingGroupHotTracking);
						break;
					case "SlidingGroupAppearance":
						this.appearanceSlidingGroup = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof( AppearanceHolder ), this.appearanceSlidingGroup );
						break;
					// DoubleClickAction is assigned directly to its field. Like every case here,
					// it bypasses the property setter.
					case "DoubleClickAction":
						this.paneDblClickAction = (PaneDoubleClickAction)Utils.DeserializeProperty( entry, typeof( PaneDoubleClickAction ), this.paneDblClickAction );
						break;
				}
			}
		}

		#endregion //DeserializationConstructor

		#region Clone

		/// <summary>
		/// Creates a copy of this object.
		/// </summary>
		/// <returns>A new <see cref="PaneSettings"/> initialized from this instance.</returns>
		public object Clone()
		{
			// The copy starts with no manager. Its holders are therefore unsubscribed and have no
			// appearance collection until the copy is itself attached.
			PaneSettings settings = new PaneSettings();
			// InitializeFrom resets the new object first and then copies every appearance holder,
			// flag, size and the tag from this instance.
			settings.InitializeFrom( this );
			return settings;
		}

		#endregion

		#endregion // Base Class Overrides

		#region Appearance Properties

		#region Appearance

		/// <summary>
		/// The <see cref="Infragistics.Win.UltraWinDock.UltraDockManager"/> level base appearance on a pane within the dockable area.  
		/// </summary>
		[LocalizedDescription("LD_PaneSettings_P_Appearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase Appearance
		{
			// On first read the getter creates the holder. Callers therefore always get an
			// appearance object back, even when nothing has been set yet.
			get
			{
				if (this.baseAppearance == null)
				{
					// Subscribes only when a manager exists. AttachToDockManager subscribes every
					// holder that already exists at attach time, so also subscribing here before
					// attachment would deliver each change twice.
					this.baseAppearance = new AppearanceHolder();
					if (this.manager != null)
						this.baseAppearance.SubObjectPropChanged += new SubObjectPropChangeEventHandler(this.SubObjectPropChangeHandler);
				}
				// The collection is reassigned on every read. A holder created before attachment
				// is therefore bound to the manager's Appearances the first time it is read
				// afterwards.
				if (this.manager != null)
					this.baseAppearance.Collection = this.manager.Appearances;	

				// Returns the holder's appearance object. When the holder is subscribed, edits
				// made on that object by callers reach OnSubObjectPropChanged through the holder's
				// SubObjectPropChanged event.
				return this.baseAppearance.Appearance;
			}

			set
			{
				// Skips the update only when the holder exists, already holds an appearance and
				// the new value equals the current one. In every other case the value is stored
				// and a change is raised, including the first assignment to an empty holder.
				if (this.baseAppearance == null ||
					!this.baseAppearance.HasAppearance ||
					value != this.baseAppearance.Appearance)
				{
					// Uses the same lazy creation and conditional subscription as the getter, so
					// assigning before any read still produces a properly wired holder.
					if (this.baseAppearance == null)
					{
						this.baseAppearance = new AppearanceHolder();
						if (this.manager != null)
							this.baseAppearance.SubObjectPropChanged += new SubObjectPropChangeEventHandler(this.SubObjectPropChangeHandler);
					}
					// The holder is bound to the manager's collection before the appearance is
					// assigned to it.
					if (this.manager != null)
						this.baseAppearance.Collection = this.manager.Appearances;	
					this.baseAppearance.Appearance = value;

					// The null second argument marks a direct assignment. OnSubObjectPropChanged
					// passes the original change info instead when forwarding edits.
					this.NotifyPropChange( PropertyIds.Appearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasAppearance
		{
			// Reads the field rather than the getter, so asking whether an appearance is set never
			// allocates a holder.
			get
			{
				return this.baseAppearance != null &&
					this.baseAppearance.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeAppearance() 
		{
			// Both conditions must hold. The Has check also prevents dereferencing a null holder.
			return this.HasAppearance && this.baseAppearance.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the appearance.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance() 
		{
			// Does nothing when there is no holder or no appearance, so resetting an empty
			// appearance raises no notification.
			if (this.HasAppearance)
			{
				this.baseAppearance.Reset( );
				// Raised after the holder reset, so listeners observe the cleared state.
				this.NotifyPropChange( PropertyIds.Appearance, null );
			}
		}

		#endregion Appearance

		#region ActiveCaptionAppearance

		/// <summary>
		/// Alters the appearance of the pane when it is a part of the active pane and in the caption area.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If any Appearance in the AppearancesCollection of the <see cref="UltraDockManager.Appearances"/> have its Type property set to 
		/// <see cref="AppearanceType.Caption"/> and an ImageBackground that is not set to Nothing, the ImageBackground will have precedence over any 
		/// setting for the Image Property within this object.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_ActiveCaptionAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase ActiveCaptionAppearance 
		{
			// Follows the pattern of Appearance: create the holder on first read, subscribe only
			// when attached, then refresh the collection binding.
			get 
            {
				if (this.appearanceCaptionActive == null)
				{
					this.appearanceCaptionActive = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceCaptionActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				// Reassigning on every read keeps a holder created before attachment tied to the
				// manager's Appearances once a manager exists.
				if (this.manager != null)
					this.appearanceCaptionActive.Collection = this.manager.Appearances;	
				
				return this.appearanceCaptionActive.Appearance;
			}

			set 
            {
				// Assigning the object already held is a no-op once the holder has an appearance.
				// For example, setting the property to the value its getter just returned raises
				// nothing.
				if (this.appearanceCaptionActive == null ||
					!this.appearanceCaptionActive.HasAppearance ||
					value != this.appearanceCaptionActive.Appearance)
				{
					if (this.appearanceCaptionActive == null)
					{
						this.appearanceCaptionActive = new AppearanceHolder();
						if (this.manager != null)
							this.appearanceCaptionActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearanceCaptionActive.Collection = this.manager.Appearances;	
					
					this.appearanceCaptionActive.Appearance = value;					

					// Reported under ActiveCaptionAppearance, the same id that
					// OnSubObjectPropChanged uses for edits forwarded from this holder.
					this.NotifyPropChange( PropertyIds.ActiveCaptionAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasActiveCaptionAppearance
		{
			get
			{
				// False when the holder is missing. Reset, InitializeFrom and
				// OnSubObjectPropChanged use this to test state without creating a holder.
				return  this.appearanceCaptionActive != null &&
						this.appearanceCaptionActive.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeActiveCaptionAppearance()
		{
			// Consulted both by GetObjectData and by the aggregate ShouldSerialize.
			return this.HasActiveCaptionAppearance && this.appearanceCaptionActive.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the ActiveCaptionAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetActiveCaptionAppearance() 
		{
			// Clears existing content only. The holder object itself is kept and stays subscribed,
			// so later edits are still forwarded.
			if (this.HasActiveCaptionAppearance)
			{
				this.appearanceCaptionActive.Reset( );
				this.NotifyPropChange( PropertyIds.ActiveCaptionAppearance, null );
			}
		}

		#endregion // ActiveCaptionAppearance

		#region ActivePaneAppearance
		/// <summary>
		/// Alters the appearance of the pane when it is a part of the active pane and in the body area of a pane.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If an Image has been associated with the Appearance object, this shows up as a tiled background across the body of the pane.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_ActivePaneAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase ActivePaneAppearance 
		{
			// Same lazy getter as the other appearances. InitializeFrom reads it only to make sure
			// the holder exists before copying into it.
			get 
			{
				if (this.appearancePaneActive == null)
				{
					this.appearancePaneActive = new AppearanceHolder();

					if (this.manager != null)
						this.appearancePaneActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearancePaneActive.Collection = this.manager.Appearances;	
				
				return this.appearancePaneActive.Appearance;
			}

			set 
            {
				// The same guard as the other setters: skip only when the holder exists, has an
				// appearance, and that appearance equals the new value.
				if (this.appearancePaneActive == null ||
					!this.appearancePaneActive.HasAppearance ||
					value != this.appearancePaneActive.Appearance)
				{
					if (this.appearancePaneActive == null)
					{
						this.appearancePaneActive = new AppearanceHolder();
						if (this.manager != null)
							this.appearancePaneActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearancePaneActive.Collection = this.manager.Appearances;	
					
					this.appearancePaneActive.Appearance = value;					

					// Notification id for the active pane body appearance.
					this.NotifyPropChange( PropertyIds.ActivePaneAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasActivePaneAppearance
		{
			get
			{
				return this.appearancePaneActive != null &&
					this.appearancePaneActive.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeActivePaneAppearance()
		{
			// Returns false without creating a holder when none exists.
			return this.HasActivePaneAppearance && this.appearancePaneActive.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the ActivePaneAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetActivePaneAppearance() 
		{
			// No holder or no content means no reset and no notification.
			if (this.HasActivePaneAppearance)
			{
				this.appearancePaneActive.Reset( );
				this.NotifyPropChange( PropertyIds.ActivePaneAppearance, null );
			}
		}

		#endregion // ActivePaneAppearance

		#region ActiveTabAppearance

		/// <summary>
		/// Alters the appearance of the pane when it is a part of the active pane and is in Tab Mode.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If any Appearance in the AppearancesCollection of the <see cref="UltraDockManager.Appearances"/> have its Type property set to 
		/// <see cref="AppearanceType.Tab"/> and an ImageBackground that is not set to Nothing, the ImageBackground will have precedence over any 
		/// setting for the Image Property within this object.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_ActiveTabAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase ActiveTabAppearance 
		{
			// Lazy getter with the same shape as ActiveCaptionAppearance. Only the holder field
			// and property id differ.
			get 
			{
				if (this.appearanceTabActive == null)
				{
					this.appearanceTabActive = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceTabActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearanceTabActive.Collection = this.manager.Appearances;	
				
				return this.appearanceTabActive.Appearance;
			}

			set 
			{
				// The setter guard matches the other appearance properties.
				if (this.appearanceTabActive == null ||
					!this.appearanceTabActive.HasAppearance ||
					value != this.appearanceTabActive.Appearance)
				{
					if (this.appearanceTabActive == null)
					{
						this.appearanceTabActive = new AppearanceHolder();
						if (this.manager != null)
							this.appearanceTabActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearanceTabActive.Collection = this.manager.Appearances;	
					
					this.appearanceTabActive.Appearance = value;					

					// Must use the same id that OnSubObjectPropChanged raises for changes
					// forwarded from this holder, so listeners see one identity for both paths.
					this.NotifyPropChange( PropertyIds.ActiveTabAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasActiveTabAppearance
		{
			get
			{
				return this.appearanceTabActive != null &&
					this.appearanceTabActive.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeActiveTabAppearance()
		{
			// Part of both GetObjectData and the aggregate ShouldSerialize.
			return this.HasActiveTabAppearance && this.appearanceTabActive.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the ActiveTabAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetActiveTabAppearance() 
		{
			// Resets and notifies only when there is content to clear.
			if (this.HasActiveTabAppearance)
			{
				this.appearanceTabActive.Reset( );
				this.NotifyPropChange( PropertyIds.ActiveTabAppearance, null );
			}
		}

		#endregion // ActiveTabAppearance

		#region CaptionAppearance

		/// <summary>
		/// Alters the appearance of the pane when it is not a part of the active pane and in the caption area.
		/// </summary>
		/// <remarks>
		/// <p class="body">If any Appearance in the AppearancesCollection of the <see cref="UltraDockManager.Appearances"/> have its Type property set to 
		/// <see cref="AppearanceType.Caption"/> and an ImageBackground that is not set to Nothing, the ImageBackground will have precedence over any 
		/// setting for the Image Property within this object.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_CaptionAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase CaptionAppearance 
		{
			// Backs the caption appearance for panes that are not active. Creation and binding
			// work as in the active variant.
			get 
			{
				if (this.appearanceCaption == null)
				{
					this.appearanceCaption = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceCaption.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearanceCaption.Collection = this.manager.Appearances;	
				
				return this.appearanceCaption.Appearance;
			}

			set 
			{
				// An assignment to an unused or empty holder always stores the value and notifies,
				// even if the value is the same object.
				if (this.appearanceCaption == null ||
					!this.appearanceCaption.HasAppearance ||
					value != this.appearanceCaption.Appearance)
				{
					if (this.appearanceCaption == null)
					{
                        // Created on assignment when no earlier read has created it.
                        this.appearanceCaption = new AppearanceHolder();
						if (this.manager != null)
                            this.appearanceCaption.SubObjectPropChanged += new SubObjectPropChangeEventHandler(this.SubObjectPropChangeHandler);
					}
					if (this.manager != null)
                        this.appearanceCaption.Collection = this.manager.Appearances;	
					
					this.appearanceCaption.Appearance = value;					

					this.NotifyPropChange( PropertyIds.CaptionAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasCaptionAppearance
		{
			get
			{
				// Tests the field so that the check itself never creates a holder.
				return this.appearanceCaption != null &&
                    this.appearanceCaption.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeCaptionAppearance()
		{
			return this.HasCaptionAppearance && this.appearanceCaption.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the CaptionAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCaptionAppearance()
		{
			// Clears content only when present, and leaves the holder subscribed.
			if (this.HasCaptionAppearance)
			{
                this.appearanceCaption.Reset();
				this.NotifyPropChange( PropertyIds.CaptionAppearance, null );
			}
		}

		#endregion // CaptionAppearance

		#region HotTrackingCaptionAppearance

		/// <summary>
		/// Alters the appearance of the pane when it is not a part of the active pane, in the caption area and <see cref="Control.MouseHover"/> occurs.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If any Appearance in the AppearancesCollection of the <see cref="UltraDockManager.Appearances"/> have its Type property set to 
		/// <see cref="AppearanceType.Caption"/> and an ImageBackground that is not set to Nothing, the ImageBackground will have precedence over any 
		/// setting for the Image Property within this object.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_HotTrackingCaptionAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase HotTrackingCaptionAppearance 
		{
			// Hot-tracking caption holder, created lazily and subscribed only once a manager is
			// attached.
			get 
            {
				if (this.appearanceCaptionHotTracking == null)
				{
					this.appearanceCaptionHotTracking = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceCaptionHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearanceCaptionHotTracking.Collection = this.manager.Appearances;	
				
				return this.appearanceCaptionHotTracking.Appearance;
			}

			set 
            {
				// Skips the store and notification when the same appearance is already held.
				if (this.appearanceCaptionHotTracking == null ||
					!this.appearanceCaptionHotTracking.HasAppearance ||
					value != this.appearanceCaptionHotTracking.Appearance)
				{
					if (this.appearanceCaptionHotTracking == null)
					{
						this.appearanceCaptionHotTracking = new AppearanceHolder();
						if (this.manager != null)
							this.appearanceCaptionHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearanceCaptionHotTracking.Collection = this.manager.Appearances;	
					
					this.appearanceCaptionHotTracking.Appearance = value;					

					// Notification id matching the forwarding branch in OnSubObjectPropChanged.
					this.NotifyPropChange( PropertyIds.HotTrackingCaptionAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasHotTrackingCaptionAppearance
		{
			get
			{
				return this.appearanceCaptionHotTracking != null &&
					this.appearanceCaptionHotTracking.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeHotTrackingCaptionAppearance()
		{
			// False whenever the holder is missing or empty.
			return this.HasHotTrackingCaptionAppearance && this.appearanceCaptionHotTracking.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the HotTrackingCaptionAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetHotTrackingCaptionAppearance() 
		{
			// Resets only existing content, so an untouched property stays silent.
			if (this.HasHotTrackingCaptionAppearance)
			{
				this.appearanceCaptionHotTracking.Reset( );
				this.NotifyPropChange( PropertyIds.HotTrackingCaptionAppearance, null );
			}
		}

		#endregion // HotTrackingCaptionAppearance

		#region HotTrackingTabAppearance

		/// <summary>
		/// Alters the appearance of the pane when it is not a part of the active pane and is in Tab Mode and <see cref="Control.MouseHover"/> occurs.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If any Appearance in the AppearancesCollection of the <see cref="UltraDockManager.Appearances"/> have its Type property set to 
		/// <see cref="AppearanceType.Tab"/> and an ImageBackground that is not set to Nothing, the ImageBackground will have precedence over any 
		/// setting for the Image Property within this object.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_HotTrackingTabAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase HotTrackingTabAppearance 
		{
			// Hot-tracking tab holder. It follows the same lazy getter pattern.
			get 
            {
				if (this.appearanceTabHotTracking == null)
				{
					this.appearanceTabHotTracking = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceTabHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearanceTabHotTracking.Collection = this.manager.Appearances;	
				
				return this.appearanceTabHotTracking.Appearance;
			}

			set 
            {
				// Same guard as the other setters.
				if (this.appearanceTabHotTracking == null ||
					!this.appearanceTabHotTracking.HasAppearance ||
					value != this.appearanceTabHotTracking.Appearance)
				{
					if (this.appearanceTabHotTracking == null)
					{
						this.appearanceTabHotTracking = new AppearanceHolder();
						if (this.manager != null)
							this.appearanceTabHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearanceTabHotTracking.Collection = this.manager.Appearances;	
					
					this.appearanceTabHotTracking.Appearance = value;					

					// Notification id used for both direct assignment and forwarded edits.
					this.NotifyPropChange( PropertyIds.HotTrackingTabAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasHotTrackingTabAppearance
		{
			get
			{
				return this.appearanceTabHotTracking != null &&
					this.appearanceTabHotTracking.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeHotTrackingTabAppearance()
		{
			// Included in GetObjectData and in the aggregate ShouldSerialize.
			return this.HasHotTrackingTabAppearance && this.appearanceTabHotTracking.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the HotTrackingTabAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetHotTrackingTabAppearance() 
		{
			// No notification is raised when there is nothing to reset.
			if (this.HasHotTrackingTabAppearance )
			{
				this.appearanceTabHotTracking.Reset( );
				this.NotifyPropChange( PropertyIds.HotTrackingTabAppearance, null );
			}
		}

		#endregion // HotTrackingTabAppearance

		#region PaneAppearance

		/// <summary>
		/// Alters the appearance of the pane when it is not a part of the active pane and in the body area of a pane.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If HotTrackingPaneAppearance is empty and this Appearance is set, it will be the same color as the background for HotTrackingPaneAppearance. 
		/// If Appearance has its ColorsPane and Image properties left blank and the HotTrackingPaneAppearance's ColorsPane and Image properties are set, the colors and image in 
		/// HotTrackingPaneAppearance will be the same as that in Appearance. If an Image has been associated with the Appearance object, this shows up as a tiled background across 
		/// the body of the pane.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_PaneAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase PaneAppearance 
		{
			// Pane body holder for panes that are not active, created on first read.
			get 
			{
				if (this.appearancePane == null)
				{
					this.appearancePane = new AppearanceHolder();

					if (this.manager != null)
						this.appearancePane.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearancePane.Collection = this.manager.Appearances;	
				
				return this.appearancePane.Appearance;
			}

			set 
			{
				// An assignment stores and notifies unless the identical appearance is already
				// held.
				if (this.appearancePane == null ||
					!this.appearancePane.HasAppearance ||
					value != this.appearancePane.Appearance)
				{
					if (this.appearancePane == null)
					{
						this.appearancePane = new AppearanceHolder();
						if (this.manager != null)
							this.appearancePane.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearancePane.Collection = this.manager.Appearances;	
					
					this.appearancePane.Appearance = value;					

					// Reported under PaneAppearance.
					this.NotifyPropChange( PropertyIds.PaneAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasPaneAppearance
		{
			get
			{
				return this.appearancePane != null &&
                    this.appearancePane.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializePaneAppearance()
		{
			// Requires an existing holder with content that reports ShouldSerialize.
			return this.HasPaneAppearance && this.appearancePane.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the PaneAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetPaneAppearance() 
		{
			// Clears content and notifies only when something is set.
			if (this.HasPaneAppearance )
			{
				this.appearancePane.Reset( );
				this.NotifyPropChange( PropertyIds.PaneAppearance, null );
			}
		}

		#endregion // PaneAppearance

		#region TabAppearance

		/// <summary>
		/// Alters the appearance of the pane when it is not a part of the active pane and is in Tab Mode.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If any Appearance in the AppearancesCollection of the <see cref="UltraDockManager.Appearances"/> have its Type property set to 
		/// <see cref="AppearanceType.Tab"/> and an ImageBackground that is not set to Nothing, the ImageBackground will have precedence over any 
		/// setting for the Image Property within this object.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_TabAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase TabAppearance 
		{
			// Tab holder for panes that are not active, created lazily and bound to the manager's
			// collection on each read once attached.
			get 
			{
				if (this.appearanceTab == null)
				{
					this.appearanceTab = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceTab.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearanceTab.Collection = this.manager.Appearances;	
				
				return this.appearanceTab.Appearance;
			}

			set 
			{
				// Same guard as the other appearance setters.
				if (this.appearanceTab == null ||
					!this.appearanceTab.HasAppearance ||
					value != this.appearanceTab.Appearance)
				{
					if (this.appearanceTab == null)
					{
						this.appearanceTab = new AppearanceHolder();
						if (this.manager != null)
							this.appearanceTab.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearanceTab.Collection = this.manager.Appearances;	
					
					this.appearanceTab.Appearance = value;					

					// Reported under TabAppearance.
					this.NotifyPropChange( PropertyIds.TabAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasTabAppearance
		{
			get
			{
				return this.appearanceTab != null &&
					this.appearanceTab.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeTabAppearance()
		{
			// Never allocates a holder.
			return this.HasTabAppearance && this.appearanceTab.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the TabAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetTabAppearance() 
		{
			// Resets only when there is content.
			if (this.HasTabAppearance)
			{
				this.appearanceTab.Reset( );
				this.NotifyPropChange( PropertyIds.TabAppearance, null );
			}
		}

		#endregion // TabAppearance

		#region ActiveSlidingGroupAppearance

		/// <summary>
		/// Alters the appearance of the sliding panel when it is in sliding mode, the panes collection contains this pane and this pane is the active pane.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If this property is not set, the <see cref="Appearance"/> property will be used to draw 
		/// the appearance of the panes.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_ActiveSlidingGroupAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase ActiveSlidingGroupAppearance 
		{
			// Active sliding group holder. Per the remarks, Appearance is used when this holder is
			// not set.
			get 
			{
				if (this.appearanceSlidingGroupActive == null)
				{
					this.appearanceSlidingGroupActive = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceSlidingGroupActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearanceSlidingGroupActive.Collection = this.manager.Appearances;	
				
				return this.appearanceSlidingGroupActive.Appearance;
			}

			set 
            {
				// Skips only when the same appearance is already held.
				if (this.appearanceSlidingGroupActive == null ||
					!this.appearanceSlidingGroupActive.HasAppearance ||
					value != this.appearanceSlidingGroupActive.Appearance)
				{
					if (this.appearanceSlidingGroupActive == null)
					{
						this.appearanceSlidingGroupActive = new AppearanceHolder();
						if (this.manager != null)
							this.appearanceSlidingGroupActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearanceSlidingGroupActive.Collection = this.manager.Appearances;	
					
					this.appearanceSlidingGroupActive.Appearance = value;					

					// Notification id for the active sliding group appearance.
					this.NotifyPropChange( PropertyIds.ActiveSlidingGroupAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasActiveSlidingGroupAppearance
		{
			get
			{
				return this.appearanceSlidingGroupActive != null &&
					this.appearanceSlidingGroupActive.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeActiveSlidingGroupAppearance()
		{
			// False when the holder is missing or empty.
			return this.HasActiveSlidingGroupAppearance && this.appearanceSlidingGroupActive.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the ActiveSlidingGroupAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetActiveSlidingGroupAppearance() 
		{
			// Silent when there is nothing to clear.
			if (this.HasActiveSlidingGroupAppearance)
			{
				this.appearanceSlidingGroupActive.Reset( );
				this.NotifyPropChange( PropertyIds.ActiveSlidingGroupAppearance, null );
			}
		}

		#endregion // ActiveSlidingGroupAppearance

		#region HotTrackingSlidingGroupAppearance

		/// <summary>
		/// Alters the appearance of the sliding panel when it is in sliding mode, the panes collection contains this pane, this pane is not the active pane and <see cref="Control.MouseHover"/> occurs.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If this property is not set, the <see cref="Appearance"/> property will be used to draw 
		/// the appearance of the panes.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_HotTrackingSlidingGroupAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase HotTrackingSlidingGroupAppearance 
		{
			// Hot-tracking sliding group holder, created and bound like the others.
			get 
			{
				if (this.appearanceSlidingGroupHotTracking == null)
				{
					this.appearanceSlidingGroupHotTracking = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceSlidingGroupHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearanceSlidingGroupHotTracking.Collection = this.manager.Appearances;	
				
				return this.appearanceSlidingGroupHotTracking.Appearance;
			}

			set 
			{
				// Same guard as the other appearance setters.
				if (this.appearanceSlidingGroupHotTracking == null ||
					!this.appearanceSlidingGroupHotTracking.HasAppearance ||
					value != this.appearanceSlidingGroupHotTracking.Appearance)
				{
					if (this.appearanceSlidingGroupHotTracking == null)
					{
						this.appearanceSlidingGroupHotTracking = new AppearanceHolder();
						if (this.manager != null)
							this.appearanceSlidingGroupHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearanceSlidingGroupHotTracking.Collection = this.manager.Appearances;	
					
					this.appearanceSlidingGroupHotTracking.Appearance = value;					

					// Reported under HotTrackingSlidingGroupAppearance.
					this.NotifyPropChange( PropertyIds.HotTrackingSlidingGroupAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasHotTrackingSlidingGroupAppearance
		{
			get
			{
				return this.appearanceSlidingGroupHotTracking != null &&
					this.appearanceSlidingGroupHotTracking.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeHotTrackingSlidingGroupAppearance()
		{
			// Checked by GetObjectData before writing the HotTrackingSlidingGroupAppearance entry.
			return this.HasHotTrackingSlidingGroupAppearance && this.appearanceSlidingGroupHotTracking.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the HotTrackingSlidingGroupAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetHotTrackingSlidingGroupAppearance() 
		{
			// Resets only existing content.
			if (this.HasHotTrackingSlidingGroupAppearance)
			{
				this.appearanceSlidingGroupHotTracking.Reset( );
				this.NotifyPropChange( PropertyIds.HotTrackingSlidingGroupAppearance, null );
			}
		}

		#endregion // HotTrackingSlidingGroupAppearance

		#region SlidingGroupAppearance

		/// <summary>
		/// Alters the appearance of the sliding panel when it is in sliding mode and the panes collection contains this pane.  
		/// </summary>
		/// <remarks>
		/// <p class="body">If this property is not set, the <see cref="Appearance"/> property will be used to draw 
		/// the appearance of the panes.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_SlidingGroupAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase SlidingGroupAppearance 
		{
			// Plain sliding group holder. Per the remarks, Appearance is used when this holder is
			// not set.
			get 
            {
				if (this.appearanceSlidingGroup == null)
				{
					this.appearanceSlidingGroup = new AppearanceHolder();

					if (this.manager != null)
						this.appearanceSlidingGroup.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				if (this.manager != null)
					this.appearanceSlidingGroup.Collection = this.manager.Appearances;	
				
				return this.appearanceSlidingGroup.Appearance;
			}

			set 
            {
				// Same guard as the other appearance setters.
				if (this.appearanceSlidingGroup == null ||
					!this.appearanceSlidingGroup.HasAppearance ||
					value != this.appearanceSlidingGroup.Appearance)
				{
					if (this.appearanceSlidingGroup == null)
					{
						this.appearanceSlidingGroup = new AppearanceHolder();
						if (this.manager != null)
							this.appearanceSlidingGroup.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
					}
					if (this.manager != null)
						this.appearanceSlidingGroup.Collection = this.manager.Appearances;	
					
					this.appearanceSlidingGroup.Appearance = value;					

					// Reported under SlidingGroupAppearance.
					this.NotifyPropChange( PropertyIds.SlidingGroupAppearance, null );
				}
			}
		}

		/// <summary>
		/// Determines if an <see cref="Infragistics.Win.AppearanceBase"/> should be serialized or not.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasSlidingGroupAppearance
		{
			get
			{
				return this.appearanceSlidingGroup != null &&
					this.appearanceSlidingGroup.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if appearance properties should be serialized.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		protected bool ShouldSerializeSlidingGroupAppearance()
		{
			// Checked by GetObjectData before writing the SlidingGroupAppearance entry.
			return this.HasSlidingGroupAppearance && this.appearanceSlidingGroup.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the SlidingGroupAppearance to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetSlidingGroupAppearance() 
		{
			if (this.HasSlidingGroupAppearance)
			{
				// The holder is kept after the reset; only its content is cleared.
				this.appearanceSlidingGroup.Reset( );
				this.NotifyPropChange( PropertyIds.SlidingGroupAppearance, null );
			}
		}

		#endregion // SlidingGroupAppearance

		#endregion // Appearance Properties

		#region Other Public Properties

		#region AllowPin

		/// <summary>
		/// Returns or sets whether this pane can be pinned.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowPin")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowPin
		{
			get { return this.allowPin; }
			set 
			{
				// Comparing before validating means assigning the current value returns at once.
				// Only real changes are validated and notified.
				if (this.allowPin != value)
				{
					// Rejects values outside the enum, for example (DefaultableBoolean)99, before
					// the field is touched, so a throw leaves the old value in place.
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowPin = value;
					this.NotifyPropChange( PropertyIds.AllowPin, null ); 
				}
			}
		}

		#endregion // AllowPin

		#region AllowDragging

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be dragged.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowDragging")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowDragging
		{
			get { return this.allowDragging; }
			set 
			{
				// Re-assigning the current value does nothing and raises no notification.
				if (this.allowDragging != value)
				{
					// Undefined enum values throw before the field changes.
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowDragging = value;
					this.NotifyPropChange( PropertyIds.AllowDragging, null ); 
				}
			}
		}

		#endregion // AllowDragging

		#region AllowDockLeft

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be docked in the left drag area.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowDockLeft")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowDockLeft
		{
			get { return this.allowDockLeft; }
			set 
			{
				// An unchanged value returns without validation or notification.
				if (this.allowDockLeft != value)
				{
					// Validation runs only for an actual change, and a throw keeps the previous
					// value.
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowDockLeft = value;
					this.NotifyPropChange( PropertyIds.AllowDockLeft, null ); 
				}
			}
		}

		#endregion // AllowDockLeft

		#region AllowDockTop

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be docked in the top drag area.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowDockTop")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowDockTop
		{
			get { return this.allowDockTop; }
			set 
			{
				// Assigning the value already held is a no-op.
				if (this.allowDockTop != value)
				{
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowDockTop = value;
					this.NotifyPropChange( PropertyIds.AllowDockTop, null ); 
				}
			}
		}

		#endregion // AllowDockTop

		#region AllowDockRight

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be docked in the right drag area.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowDockRight")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowDockRight
		{
			get { return this.allowDockRight; }
			set 
			{
				// An unchanged value skips both validation and notification.
				if (this.allowDockRight != value)
				{
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowDockRight = value;
					this.NotifyPropChange( PropertyIds.AllowDockRight, null ); 
				}
			}
		}

		#endregion // AllowDockRight

		#region AllowDockBottom

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be docked in the bottom drag area.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowDockBottom")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowDockBottom
		{
			get { return this.allowDockBottom; }
			set 
			{
				// Only an actual change is validated and reported.
				if (this.allowDockBottom != value)
				{
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowDockBottom = value;
					this.NotifyPropChange( PropertyIds.AllowDockBottom, null ); 
				}
			}
		}

		#endregion // AllowDockBottom

		#region AllowClose

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be closed.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// <p class="note"><b>Note: </b>This property does not apply to a sliding group.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowClose")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowClose
		{
			get { return this.allowClose; }
			set 
			{
				// Same compare, validate, store and notify sequence as the other flags.
				if (this.allowClose != value)
				{
					// An out-of-range value throws InvalidEnumArgumentException naming "value" and
					// the enum type.
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowClose = value;
					this.NotifyPropChange( PropertyIds.AllowClose, null ); 
				}
			}
		}

		#endregion // AllowClose

		#region AllowFloating

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be undocked.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowFloating")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowFloating
		{
			get { return this.allowFloating; }
			set 
			{
				// Re-assigning the current value raises no notification.
				if (this.allowFloating != value)
				{
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowFloating = value;
					this.NotifyPropChange( PropertyIds.AllowFloating, null ); 
				}
			}
		}

		#endregion // AllowFloating

		#region AllowMaximize

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be maximized.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowMaximize")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowMaximize
		{
			get { return this.allowMaximize; }
			set 
			{
				// An unchanged value returns immediately.
				if (this.allowMaximize != value)
				{
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowMaximize = value;
					this.NotifyPropChange( PropertyIds.AllowMaximize, null ); 
				}
			}
		}

		#endregion // AllowMaximize

		#region AllowMinimize

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be minimized.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowMinimize")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowMinimize
		{
			get { return this.allowMinimize; }
			set 
			{
				// Only actual changes are validated and notified.
				if (this.allowMinimize != value)
				{
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowMinimize = value;
					this.NotifyPropChange( PropertyIds.AllowMinimize, null ); 
				}
			}
		}

		#endregion // AllowMinimize

		#region AllowResize

		/// <summary>
		/// Returns or sets whether this <see cref="Infragistics.Win.UltraWinDock.PaneSettings"/> can be resized.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_AllowResize")]
		[LocalizedCategory("LC_Behavior")]
		public DefaultableBoolean AllowResize
		{
			get { return this.allowResize; }
			set 
			{
				// Same sequence as the other flags: compare, validate, store, notify.
				if (this.allowResize != value)
				{
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.allowResize = value;
					this.NotifyPropChange( PropertyIds.AllowResize, null ); 
				}
			}
		}

		#endregion // AllowResize

		#region ShowCaption

		/// <summary>
		/// Returns or sets whether the caption for this pane will be shown.
		/// </summary>
		/// <remarks>
		/// <p class="body">If this property is set to False an <see cref="Control"/> will appear in the header area of the pane.
		/// This permits the docking functionality if the pane is embedded within another.</p>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.DefaultableBoolean"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(DefaultableBoolean.Default)]
		[LocalizedDescription("LD_PaneSettings_P_ShowCaption")]
		[LocalizedCategory("LC_Appearance")]
		public DefaultableBoolean ShowCaption
		{
			get { return this.showCaption; }
			set 
			{
				// Caption visibility follows the same validate-on-change rule as the behaviour
				// flags.
				if (this.showCaption != value)
				{
					if (!Enum.IsDefined(typeof(DefaultableBoolean), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

					this.showCaption = value;
					this.NotifyPropChange( PropertyIds.ShowCaption, null ); 
				}
			}
		}

		#endregion // ShowCaption

		#region BorderStylePane

		/// <summary>
		/// Returns or sets the border style for the body area of the pane.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.UIElementBorderStyle"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(UIElementBorderStyle.Default)]
		[LocalizedDescription("LD_PaneSettings_P_BorderStylePane")]
		[LocalizedCategory("LC_Appearance")]
		public UIElementBorderStyle BorderStylePane
		{
			get { return this.borderStylePane; }
			set 
			{
				// An unchanged border style returns at once.
				if (this.borderStylePane != value)
				{
					// Validated against UIElementBorderStyle, so an undefined numeric value throws
					// and leaves the field as it was.
					if (!Enum.IsDefined(typeof(UIElementBorderStyle), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(UIElementBorderStyle));

					this.borderStylePane = value;
					this.NotifyPropChange( PropertyIds.BorderStylePane, null ); 
				}
			}
		}

		#endregion // BorderStylePane

		#region BorderStyleCaption

		/// <summary>
		/// Returns or sets the border style for the caption area of the pane.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to Default, the same value in <see cref="UltraDockManager.Settings"/> will be utilized.</p>
		/// </remarks>
		/// <values>
		/// <p class="body">Any of the <see cref="Infragistics.Win.UIElementBorderStyle"/> values.  The default value is <b>Default</b>.</p>
		/// </values>
		[DefaultValue(UIElementBorderStyle.Default)]
		[LocalizedDescription("LD_PaneSettings_P_BorderStyleCaption")]
		[LocalizedCategory("LC_Appearance")]
		public UIElementBorderStyle BorderStyleCaption
		{
			get { return this.borderStyleCaption; }
			set 
			{
				// Same compare-then-validate order as BorderStylePane.
				if (this.borderStyleCaption != value)
				{
					if (!System.Enum.IsDefined(typeof(UIElementBorderStyle), value))
						throw new InvalidEnumArgumentException("value", (int)value, typeof(UIElementBorderStyle));

					this.borderStyleCaption = value;
					this.NotifyPropChange( PropertyIds.BorderStyleCaption, null ); 
				}
			}
		}

		#endregion // BorderStyleCaption

		#region PaddingLeft

		/// <summary>
		/// Gets/sets the padding on the left of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The value can be 0 or positive; the default value is -1.  Any value
		/// greater than zero represents an amount of padding.  A value of zero or -1 will result in no
		/// padding.  However, only a value of -1 will cause the padding of the containing object to be 
		/// honored.</p>
		/// </remarks>
		[DefaultValue( PaneSettings.NoPaddingLeft )]
		[LocalizedDescription("LD_PaneSettings_P_PaddingLeft")]
		[LocalizedCategory("LC_Appearance")]
		public int PaddingLeft
		{
			get { return this.paddingLeft; }

			set
			{
				// Equality is tested first, so re-assigning the current padding raises nothing.
				if ( this.paddingLeft != value )
				{
					// The lower bound is the sentinel itself. For example, -1 is accepted as
					// unset, 0 and above as padding, and -2 throws ArgumentOutOfRangeException
					// whose localized message is formatted with the bound.
					if ( value < PaneSettings.NoPaddingLeft )
						throw new ArgumentOutOfRangeException( string.Format(ResourceStrings.GetString("LE_V2_Exception_38"), PaneSettings.NoPaddingLeft));

					this.paddingLeft = value;
					this.NotifyPropChange( PropertyIds.PaddingLeft, null );
				}
			}
		}

		#endregion // PaddingLeft

		#region PaddingRight

		/// <summary>
		/// Gets/sets the padding on the right of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The value can be 0 or positive; the default value is -1.  Any value
		/// greater than zero represents an amount of padding.  A value of zero or -1 will result in no
		/// padding.  However, only a value of -1 will cause the padding of the containing object to be 
		/// honored.</p>
		/// </remarks>
		[DefaultValue( PaneSettings.UnsetDimension )]
		[LocalizedDescription("LD_PaneSettings_P_PaddingRight")]
		[LocalizedCategory("LC_Appearance")]
		public int PaddingRight
		{
			get { return this.paddingRight; }

			set
			{
				// An unchanged value returns without a check or a notification.
				if ( this.paddingRight != value )
				{
					// Bounded by UnsetDimension. For example, -5 throws and the field keeps its
					// old value.
					if ( value < PaneSettings.UnsetDimension )
						throw new ArgumentOutOfRangeException( string.Format(ResourceStrings.GetString("LE_V2_Exception_38"), PaneSettings.UnsetDimension));

					this.paddingRight = value;
					this.NotifyPropChange( PropertyIds.PaddingRight, null );
				}
			}
		}

		#endregion // PaddingRight

		#region PaddingTop

		/// <summary>
		/// Gets/sets the padding on the top of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The value can be 0 or positive; the default value is -1.  Any value
		/// greater than zero represents an amount of padding.  A value of zero or -1 will result in no
		/// padding.  However, only a value of -1 will cause the padding of the containing object to be 
		/// honored.</p>
		/// </remarks>
		[DefaultValue( PaneSettings.NoPaddingTop )]
		[LocalizedDescription("LD_PaneSettings_P_PaddingTop")]
		[LocalizedCategory("LC_Appearance")]
		public int PaddingTop
		{
			get { return this.paddingTop; }

			set
			{
				// Same compare, range-check, store and notify sequence as the other sides.
				if ( this.paddingTop != value )
				{
					// Values below NoPaddingTop throw. -1 itself is accepted as unset.
					if ( value < PaneSettings.NoPaddingTop )
						throw new ArgumentOutOfRangeException( string.Format(ResourceStrings.GetString("LE_V2_Exception_38"), PaneSettings.NoPaddingTop));

					this.paddingTop = value;
					this.NotifyPropChange( PropertyIds.PaddingTop, null );
				}
			}
		}

		#endregion // PaddingTop

		#region PaddingBottom

		/// <summary>
		/// Gets/sets the padding on the bottom of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The value can be 0 or positive; the default value is -1.  Any value
		/// greater than zero represents an amount of padding.  A value of zero or -1 will result in no
		/// padding.  However, only a value of -1 will cause the padding of the containing object to be 
		/// honored.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_PaddingBottom")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( PaneSettings.UnsetPaddingValue )]
		public int PaddingBottom
		{
			get { return this.paddingBottom; }

			set
			{
				if ( this.paddingBottom != value )
				{
					// Values below UnsetPaddingValue throw. For example, 0 is accepted and means
					// explicit zero padding.
					if ( value < PaneSettings.UnsetPaddingValue )
						throw new ArgumentOutOfRangeException( string.Format( ResourceStrings.GetString("LE_V2_Exception_38"), PaneSettings.UnsetPaddingValue ));

					this.paddingBottom = value;
					this.NotifyPropChange( PropertyIds.PaddingBottom, null );
				}
			}
		}

		#endregion // PaddingBottom

		#region TabWidth

		/// <summary>
		/// Returns or sets the width of a pane's tab.  
		/// </summary>
		/// <remarks>
		/// <p class="body">When this value is set to -1, the pane's tab will be automatically sized to accomodate the pane's text.</p>
		/// </remarks>
		[LocalizedDescription("LD_PaneSettings_P_TabWidth")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(PaneSettings.UnsetDimension)]
		public int TabWidth
		{
			get
			{
				return this.tabWidth;
			}

			set
			{
				// Re-assigning the current width raises nothing.
				if (this.tabWidth != value)
				{
					// Widths below -1 throw. -1 selects automatic sizing and any value of 0 or
					// more is stored as an explicit width.
					if (value < PaneSettings.UnsetDimension)
						throw new System.ArgumentOutOfRangeException( string.Format( ResourceStrings.GetString("LE_V2_Exception_38"), PaneSettings.UnsetDimension ));

					this.tabWidth = value;
					this.NotifyPropChange( PropertyIds.TabWidth, null );
				}
			}
		}

		#endregion // TabWidth

		#region DoubleClickAction

		/// <summary>
		/// Returns or sets the double click action.
		/// </summary>
		[LocalizedDescription("LD_PaneSettings_P_DoubleClickAction")]
		[LocalizedCategory("LC_Behavior")]
		[DefaultValue(PaneDoubleClickAction.Default)]
		public PaneDoubleClickAction DoubleClickAction
		{
			get 
			{
				return this.paneDblClickAction;
			}

			set
			{
				// An unchanged action returns at once.
				if (this.paneDblClickAction != value)
				{
					// Undefined actions throw before the field is updated.
					if (!System.Enum.IsDefined(typeof(PaneDoubleClickAction), value))
						throw new InvalidEnumArgumentException( "value", (int)value, typeof(PaneDoubleClickAction) );

					this.paneDblClickAction = value;
					this.NotifyPropChange( PropertyIds.DoubleClickAction, null );
				}
			}
		}

		#endregion // DoubleClickAction

		#endregion // Other Public Properties

		#region Base Class Overrides

		/// <summary>
		/// Returns true if some properties have been changed from the default value.
		/// </summary>
		/// <returns>True if properties should be serialized and false if otherwise.</returns>
		public bool ShouldSerialize()
		{
			// Returns true as soon as the tag, any flag, border style, padding, tab width,
			// double-click action or appearance differs from its default. The OR chain
			// short-circuits, and the appearance checks never create holders. It must cover every
			// value GetObjectData can write, or a change to that value alone would report false.
			return	this.ShouldSerializeTag( )						||
					this.allowClose					!= DefaultableBoolean.Default	||			
					this.allowDockBottom			!= DefaultableBoolean.Default	||			
					this.allowDockLeft				!= DefaultableBoolean.Default	||			
					this.allowDockRight				!= DefaultableBoolean.Default	||			
					this.allowDockTop				!= DefaultableBoolean.Default	||			
					this.allowDragging				!= DefaultableBoolean.Default	||	
					this.allowFloating				!= DefaultableBoolean.Default	||			
					this.allowMaximize				!= DefaultableBoolean.Default	||			
					this.allowMinimize				!= DefaultableBoolean.Default	||			
					this.allowResize				!= DefaultableBoolean.Default	||
					this.allowPin					!= DefaultableBoolean.Default	||
					this.borderStyleCaption			!= Infragistics.Win.UIElementBorderStyle.Default	||			
					this.borderStylePane			!= Infragistics.Win.UIElementBorderStyle.Default	||			
					this.PaddingBottom				!=  PaneSettings.UnsetPaddingValue					||
					this.PaddingLeft				!=  PaneSettings.NoPaddingLeft						||
					this.PaddingTop					!=  PaneSettings.NoPaddingTop						||
					this.PaddingRight				!=  PaneSettings.UnsetDimension						||
					this.TabWidth					!=  PaneSettings.UnsetDimension						||
					this.showCaption				!= DefaultableBoolean.Default	||
					this.DoubleClickAction			!= PaneDoubleClickAction.Default	||
					this.ShouldSerializeActiveCaptionAppearance()			||
					this.ShouldSerializeActivePaneAppearance()				||
					this.ShouldSerializeActiveTabAppearance()				||
					this.ShouldSerializeCaptionAppearance()					||
					this.ShouldSerializeHotTrackingCaptionAppearance()		||
					this.ShouldSerializeHotTrackingTabAppearance()			||
					this.ShouldSerializePaneAppearance()					||
					this.ShouldSerializeTabAppearance()						||
					this.ShouldSerializeActiveSlidingGroupAppearance()         ||
					this.ShouldSerializeHotTrackingSlidingGroupAppearance() ||
					this.ShouldSerializeSlidingGroupAppearance()			||
					this.ShouldSerializeAppearance();
		}

		/// <summary>
		/// Resets the properties.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void Reset()
		{

			// Appearance resets come first. Each one notifies only when its holder had content.
			this.ResetAppearance();
			this.ResetActiveCaptionAppearance();
			this.ResetActivePaneAppearance();
			this.ResetActiveTabAppearance();
			this.ResetCaptionAppearance();
			this.ResetHotTrackingCaptionAppearance();
			this.ResetHotTrackingTabAppearance();
			this.ResetPaneAppearance();
			this.ResetTabAppearance();
			this.ResetActiveSlidingGroupAppearance();
			this.ResetHotTrackingSlidingGroupAppearance();
			this.ResetSlidingGroupAppearance();
			
			// The tag is cleared through the base class.
			this.ResetTag();
			
			// Going through the setters means each value raises its own notification, but only
			// where it differed from Default. Values already at default stay silent.
			this.AllowClose					= DefaultableBoolean.Default;
			this.AllowDockBottom			= DefaultableBoolean.Default;
			this.AllowDockLeft				= DefaultableBoolean.Default;
			this.AllowDockRight				= DefaultableBoolean.Default;
			this.AllowDockTop				= DefaultableBoolean.Default;
			this.AllowDragging				= DefaultableBoolean.Default;
			this.AllowFloating				= DefaultableBoolean.Default;
			this.AllowMaximize				= DefaultableBoolean.Default;
			this.AllowMinimize				= DefaultableBoolean.Default;
			this.AllowPin					= DefaultableBoolean.Default;
			this.AllowResize				= DefaultableBoolean.Default;
			this.ShowCaption				= DefaultableBoolean.Default;
			// Border styles return to Default through their setters, which pass validation because
			// Default is a defined member.
			this.BorderStyleCaption			= Infragistics.Win.UIElementBorderStyle.Default;
			this.BorderStylePane			= Infragistics.Win.UIElementBorderStyle.Default;
			// Padding and tab width return to their sentinels, which sit exactly on the setters'
			// lower bounds and so pass the range checks.
			this.PaddingBottom				= PaneSettings.UnsetPaddingValue;
			this.PaddingTop					= PaneSettings.NoPaddingTop;
			this.PaddingLeft				= PaneSettings.NoPaddingLeft;
			this.PaddingRight				= PaneSettings.UnsetDimension;
			this.TabWidth					= PaneSettings.UnsetDimension;
			this.DoubleClickAction			= PaneDoubleClickAction.Default;
        }

		/// <summary>
		/// Sets the ultraDockManager.  
		/// </summary>
		internal void AttachToDockManager(UltraDockManager value)
		{
			// If we've already set it, do nothing.
			if (value == this.manager)
				return;

			// moving to a different manager is not supported
			if ( this.manager != null)
                throw new NotSupportedException( ResourceStrings.GetString("LE_V2_Exception_3") );

			// set the locally stored manager
            this.manager = value;
			
			// Add the event handler _after_ setting the manager
			
			// Holders
			if (this.appearanceCaptionActive != null)
				this.appearanceCaptionActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			// Holders created before attachment were made while the manager was null and were
			// never subscribed, so each existing one is subscribed exactly once here. Holders
			// created afterwards subscribe themselves in their getters or setters.
			if (this.appearancePaneActive != null)
				this.appearancePaneActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			if (this.appearanceTabActive != null)
				this.appearanceTabActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			if (this.appearanceCaption != null)
				this.appearanceCaption.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			if (this.appearanceCaptionHotTracking != null)
				this.appearanceCaptionHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			if (this.appearanceTabHotTracking != null)
				this.appearanceTabHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			if (this.appearancePane != null)
				this.appearancePane.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			if (this.appearanceTab != null)
				this.appearanceTab.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			// The sliding group holders get the same one-time subscription.
			if (this.appearanceSlidingGroup != null)
				this.appearanceSlidingGroup.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			if (this.appearanceSlidingGroupActive != null)
				this.appearanceSlidingGroupActive.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			if (this.appearanceSlidingGroupHotTracking != null)
				this.appearanceSlidingGroupHotTracking.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );

			// The base holder is subscribed last. All holders use the same handler, so the order
			// has no effect. Collection binding is not done here and waits until each property is
			// next read or assigned.
			if (this.baseAppearance != null)
				this.baseAppearance.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
		}

		/// <summary>
		/// Initializes the object with the specified settings.
		/// </summary>
		/// <param name="source">The source object to initialize from.</param>
		protected internal void InitializeFrom( PaneSettings source )
		{
			// reset the object.
			//
			this.Reset( );

			// Reset has already run, so a null source leaves this object at defaults, with
			// notifications raised for anything that had been set.
			if (source == null)
				return;

			// reading each appearance property makes sure its holder exists
			if (source.HasAppearance)
			{
				// The read is kept for its side effect: the getter creates the holder, subscribes
				// it when attached and binds the collection before the copy. The local variable is
				// otherwise unused.
				AppearanceBase appearance = this.Appearance;
				// Copies from the source's holder field directly. The source's HasAppearance
				// guarantees that this field is non-null.
				this.baseAppearance.InitializeFrom( source.baseAppearance );
			}
			else if (this.HasAppearance)
				this.baseAppearance.Reset();

			// Same pattern for every holder: make sure ours exists through the getter, then copy.
			// When the source has nothing, any content ours still holds is cleared.
			if (source.HasActiveCaptionAppearance)
			{
				AppearanceBase appearance = this.ActiveCaptionAppearance;
				this.appearanceCaptionActive.InitializeFrom( source.appearanceCaptionActive );
			}
			else if (this.HasActiveCaptionAppearance)
				this.appearanceCaptionActive.Reset();

			// Active pane body appearance, copied through the same ensure-then-copy step.
			if (source.HasActivePaneAppearance)
			{
				AppearanceBase appearance = this.ActivePaneAppearance;
				this.appearancePaneActive.InitializeFrom( source.appearancePaneActive );
			}
			else if (this.HasActivePaneAppearance)
				this.appearancePaneActive.Reset();

			// Sliding group holders are interleaved with the others here. Each copy is
			// independent, so the order has no effect.
			if (source.HasActiveSlidingGroupAppearance)
			{
				AppearanceBase appearance = this.ActiveSlidingGroupAppearance;
				this.appearanceSlidingGroupActive.InitializeFrom( source.appearanceSlidingGroupActive );
			}
			else if (this.HasActiveSlidingGroupAppearance)
				this.appearanceSlidingGroupActive.Reset();

			// Active tab appearance, copied only when the source holds one.
			if (source.HasActiveTabAppearance)
			{
				AppearanceBase appearance = this.ActiveTabAppearance;
				this.appearanceTabActive.InitializeFrom( source.appearanceTabActive );
			}
			else if (this.HasActiveTabAppearance)
				this.appearanceTabActive.Reset();

			// Plain caption appearance, using the same ensure-then-copy logic.
			if (source.HasCaptionAppearance)
			{
				AppearanceBase appearance = this.CaptionAppearance;
				this.appearanceCaption.InitializeFrom( source.appearanceCaption );
			}
			else if (this.HasCaptionAppearance)
				this.appearanceCaption.Reset();

			// Hot-tracking caption appearance.
			if (source.HasHotTrackingCaptionAppearance)
			{
				AppearanceBase appearance = this.HotTrackingCaptionAppearance;
				this.appearanceCaptionHotTracking.InitializeFrom( source.appearanceCaptionHotTracking );
			}
			else if (this.HasHotTrackingCaptionAppearance)
				this.appearanceCaptionHotTracking.Reset();

			// Hot-tracking sliding group appearance.
			if (source.HasHotTrackingSlidingGroupAppearance)
			{
				AppearanceBase appearance = this.HotTrackingSlidingGroupAppearance;
				this.appearanceSlidingGroupHotTracking.InitializeFrom( source.appearanceSlidingGroupHotTracking );
			}
			else if (this.HasHotTrackingSlidingGroupAppearance)
				this.appearanceSlidingGroupHotTracking.Reset();

			// Hot-tracking tab appearance.
			if (source.HasHotTrackingTabAppearance)
			{
				AppearanceBase appearance = this.HotTrackingTabAppearance;
				this.appearanceTabHotTracking.InitializeFrom( source.appearanceTabHotTracking );
			}
			else if (this.HasHotTrackingTabAppearance)
				this.appearanceTabHotTracking.Reset();

			// Plain pane body appearance.
			if (source.HasPaneAppearance)
			{
				AppearanceBase appearance = this.PaneAppearance;
				this.appearancePane.InitializeFrom( source.appearancePane );
			}
			else if (this.HasPaneAppearance)
				this.appearancePane.Reset();

			// Plain sliding group appearance.
			if (source.HasSlidingGroupAppearance)
			{
				AppearanceBase appearance = this.SlidingGroupAppearance;
				this.appearanceSlidingGroup.InitializeFrom( source.appearanceSlidingGroup );
			}
			else if (this.HasSlidingGroupAppearance)
				this.appearanceSlidingGroup.Reset();

			// Plain tab appearance, the last holder copied.
			if (source.HasTabAppearance)
			{
				AppearanceBase appearance = this.TabAppearance;
				this.appearanceTab.InitializeFrom( source.appearanceTab );
			}
			else if (this.HasTabAppearance)
				this.appearanceTab.Reset();

			// Scalar values are written to the fields, bypassing the setters. No IsDefined or
			// range check runs, and no per-property notification is raised for the copy.
			this.allowClose				= source.AllowClose;
			this.allowPin				= source.AllowPin;
			this.allowDragging			= source.AllowDragging;
			this.allowFloating			= source.AllowFloating;
			this.allowMaximize			= source.AllowMaximize;
			this.allowMinimize			= source.AllowMinimize;
			this.allowResize			= source.AllowResize;
			this.allowDockBottom		= source.AllowDockBottom;
			this.allowDockLeft			= source.AllowDockLeft;
			this.allowDockRight			= source.AllowDockRight;
			this.allowDockTop			= source.AllowDockTop;
			this.showCaption			= source.ShowCaption;
			this.borderStyleCaption		= source.BorderStyleCaption;
			this.borderStylePane		= source.BorderStylePane;
			// Padding and tab width are copied as they are. For example, a source PaddingLeft of
			// -1 leaves this one unset, and a TabWidth of 80 stays 80.
			this.paddingBottom			= source.PaddingBottom;
			this.paddingLeft			= source.PaddingLeft;
			this.paddingTop				= source.PaddingTop;
			this.paddingRight			= source.PaddingRight;
			this.tabWidth				= source.TabWidth;
			this.paneDblClickAction		= source.DoubleClickAction;
			// The tag is copied only when the source's tag would be serialized; otherwise the
			// value left by ResetTag remains. tagValue is a field inherited from the base class.
			if (source.ShouldSerializeTag())
				this.tagValue = source.Tag;
		}

        /// <summary>
        /// Invoked when a property on a sub object has changed.
        /// </summary>
        /// <param name="propChange"><see cref="Infragistics.Shared.PropChangeInfo"/></param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			// If the change came from one of our holders, raise the
			// notification for the matching property ourselves
			// 
			if (this.HasAppearance &&
				(object) propChange.Source == (object) this.baseAppearance.RootAppearance)
			{
				// Each branch matches the event source against one holder's RootAppearance by
				// reference and re-raises the change under that property's id, passing the
				// original info along. The Has test runs first, so a null holder is never
				// dereferenced and the first match wins.
				this.NotifyPropChange(PropertyIds.Appearance, propChange);
			}
			else if (this.HasActiveCaptionAppearance &&
				(object) propChange.Source == (object) this.appearanceCaptionActive.RootAppearance)
			{
				// Forwarded change from the active caption holder.
				this.NotifyPropChange(PropertyIds.ActiveCaptionAppearance, propChange);
			}
			else if (this.HasActivePaneAppearance &&
				(object) propChange.Source == (object) this.appearancePaneActive.RootAppearance)
			{
				// Forwarded change from the active pane holder.
				this.NotifyPropChange(PropertyIds.ActivePaneAppearance, propChange);
			}
			else if (this.HasActiveTabAppearance &&
				(object) propChange.Source == (object) this.appearanceTabActive.RootAppearance)
			{
				// Forwarded change from the active tab holder.
				this.NotifyPropChange(PropertyIds.ActiveTabAppearance, propChange);
			}
			else if (this.HasCaptionAppearance &&
				(object) propChange.Source == (object) this.appearanceCaption.RootAppearance)
			{
				// Forwarded change from the plain caption holder.
				this.NotifyPropChange(PropertyIds.CaptionAppearance, propChange);
			}
			else if (this.HasHotTrackingCaptionAppearance &&
				(object) propChange.Source == (object) this.appearanceCaptionHotTracking.RootAppearance)
			{
				// Forwarded change from the hot-tracking caption holder.
				this.NotifyPropChange(PropertyIds.HotTrackingCaptionAppearance, propChange);
			}
			else if (this.HasHotTrackingTabAppearance &&
				(object) propChange.Source == (object) this.appearanceTabHotTracking.RootAppearance)
			{
				// Forwarded change from the hot-tracking tab holder.
				this.NotifyPropChange(PropertyIds.HotTrackingTabAppearance, propChange);
			}
			else if (this.HasTabAppearance &&
				(object) propChange.Source == (object) this.appearanceTab.RootAppearance)
			{
				// Forwarded change from the plain tab holder.
				this.NotifyPropChange(PropertyIds.TabAppearance, propChange);
			}
			else if (this.HasPaneAppearance &&
				(object) propChange.Source == (object) this.appearancePane.RootAppearance)
			{
				// Forwarded change from the plain pane holder.
				this.NotifyPropChange(PropertyIds.PaneAppearance, propChange);
			}
			else if (this.HasActiveSlidingGroupAppearance &&
				(object) propChange.Source == (object) this.appearanceSlidingGroupActive.RootAppearance)
			{
				// Forwarded change from the active sliding group holder.
				this.NotifyPropChange(PropertyIds.ActiveSlidingGroupAppearance, propChange);
			}
			else if (this.HasHotTrackingSlidingGroupAppearance &&
				(object) propChange.Source == (object) this.appearanceSlidingGroupHotTracking.RootAppearance)
			{
				// Forwarded change from the hot-tracking sliding group holder.
				this.NotifyPropChange(PropertyIds.HotTrackingSlidingGroupAppearance, propChange);
			}
			else if (this.HasSlidingGroupAppearance &&
				(object) propChange.Source == (object) this.appearanceSlidingGroup.RootAppearance)
			{
				// Forwarded change from the plain sliding group holder.
				this.NotifyPropChange(PropertyIds.SlidingGroupAppearance, propChange);
			}

			// The base handler always runs afterwards, whether or not a holder matched, including
			// changes whose source belongs to none of these holders.
			base.OnSubObjectPropChanged (propChange);
		}

		#region OnDispose

        /// <summary>
        /// Disposes of resources used by the object.
        /// </summary>
		protected override void OnDispose()
		{
			// Clearing the manager first means that any getter reached during teardown would not
			// subscribe a newly created holder.
			this.manager = null;

		
			// we have to null and unsubscribe the appearances so that
			// the manager will in turn be able to go away properly			
			if ( this.appearanceCaptionActive != null )
			{
				// Removal uses a new delegate over the same handler. Delegate removal matches by
				// target and method, so this detaches the subscription added at attachment.
				this.appearanceCaptionActive.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                // Content is reset before the reference is dropped.
                this.appearanceCaptionActive.Reset();
				// Nulling the field makes HasActiveCaptionAppearance false from here on.
				this.appearanceCaptionActive = null;
			}

			if ( this.appearancePaneActive != null )
			{
				// Same unsubscribe, reset and release sequence for the active pane holder.
				this.appearancePaneActive.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearancePaneActive.Reset();
				this.appearancePaneActive = null;
			}

			if ( this.appearanceTabActive != null )
			{
				// Active tab holder, released the same way.
				this.appearanceTabActive.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearanceTabActive.Reset();
				this.appearanceTabActive = null;
			}

			if ( this.appearanceCaption != null )
			{
				// Plain caption holder, released the same way.
				this.appearanceCaption.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearanceCaption.Reset();
				this.appearanceCaption = null;
			}

			if ( this.appearanceCaptionHotTracking != null )
			{
				// Hot-tracking caption holder, released the same way.
				this.appearanceCaptionHotTracking.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearanceCaptionHotTracking.Reset();
				this.appearanceCaptionHotTracking = null;
			}

			if ( this.appearanceTabHotTracking != null )
			{
				// Hot-tracking tab holder, released the same way.
				this.appearanceTabHotTracking.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearanceTabHotTracking.Reset();
				this.appearanceTabHotTracking = null;
			}

			if ( this.appearancePane != null )
			{
				// Plain pane holder, released the same way.
				this.appearancePane.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearancePane.Reset();
				this.appearancePane = null;
			}

			if ( this.appearanceTab != null )
			{
				// Plain tab holder, released the same way.
				this.appearanceTab.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearanceTab.Reset();
				this.appearanceTab = null;
			}

			if ( this.appearanceSlidingGroup != null )
			{
				// Plain sliding group holder, released the same way.
				this.appearanceSlidingGroup.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearanceSlidingGroup.Reset();
				this.appearanceSlidingGroup = null;
			}

			if ( this.appearanceSlidingGroupActive != null )
			{
				// Active sliding group holder, released the same way.
				this.appearanceSlidingGroupActive.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearanceSlidingGroupActive.Reset();
				this.appearanceSlidingGroupActive = null;
			}

			if ( this.appearanceSlidingGroupHotTracking != null )
			{
				// Hot-tracking sliding group holder, released the same way.
				this.appearanceSlidingGroupHotTracking.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.appearanceSlidingGroupHotTracking.Reset();
				this.appearanceSlidingGroupHotTracking = null;
			}

			if ( this.baseAppearance != null )
			{
				// The base appearance holder is released last. After this every Has property
				// returns false.
				this.baseAppearance.SubObjectPropChanged -= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
                this.baseAppearance.Reset();
				this.baseAppearance = null;
			}

			base.Dispose();
		}

		#endregion //OnDispose

		#endregion // Base Class Overrides

	}
}
