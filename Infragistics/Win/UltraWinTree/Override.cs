/*
 * Holds node settings for a tree control: five node appearances plus height, image size, border,
 * selection, sorting, label editing, deletion, drag-expand, tips and double-click action. Each
 * setter stores its value and calls NotifyPropChange only when the value differs, and
 * ShouldSerialize and Reset partners let the designer and GetObjectData skip defaults. Appearances
 * live in a lazily built five-slot holder array indexed by AppearanceSlot and matched to the apIds
 * table. Each holder feeds SubObjectPropChangeHandler, so nested edits come back through
 * OnSubObjectPropChanged under that slot's id. SetOwnerTree or AttachTree must supply the owner
 * before holders can use its Appearances collection or strategies receive a control.
 */
namespace Infragistics.Win.UltraWinTree
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel.Design.Serialization;
	using System.Runtime.Serialization;
	using System.Security.Permissions;
	using Infragistics.Shared;
	using Infragistics.Shared.Serialization;
	using Infragistics.Win;

	/// <summary>
	/// Holds the set of Appearance, Width, and Height setting that can be applied to tree
	/// </summary>
	[TypeConverter(typeof(Override.OverrideTypeConverter))]
	[Serializable()]
	public partial class Override : 
		SubObjectBase,
		ISerializable,
		IDeserializationCallback
	{
		// Associated property IDs for the various appearance settings
		//
		static private readonly Infragistics.Win.UltraWinTree.PropertyIds[] apIds = { 
			Infragistics.Win.UltraWinTree.PropertyIds.ActiveNodeAppearance,
			Infragistics.Win.UltraWinTree.PropertyIds.ExpandedNodeAppearance,
			Infragistics.Win.UltraWinTree.PropertyIds.HotTrackingNodeAppearance,
			Infragistics.Win.UltraWinTree.PropertyIds.NodeAppearance,
			Infragistics.Win.UltraWinTree.PropertyIds.SelectedNodeAppearance
		};

		/// <summary>
		/// Stays null until the AppearanceHolders getter first runs through GetAppearance or
		/// SetAppearance, and then holds five slots indexed by AppearanceSlot. Each slot is itself
		/// null until that appearance is read or assigned. Read-only paths such as
		/// IsAppearanceCreated, ResetAppearanceAt, OnSubObjectPropChanged and the serialization
		/// checks test this field directly, so they never create the array.
		/// </summary>
		private AppearanceHolder[] appearanceHolders = null;

		/// <summary>
		/// The control to which this object belongs
		/// </summary>
		private UltraTree control;

		/// <summary>
		/// Values reach this field only through BorderStyleNode, which passes them through
		/// Enum.IsDefined. Default means no override is set, and the style is then neither
		/// serialized nor written by GetObjectData.
		/// </summary>
		UIElementBorderStyle borderStyle = UIElementBorderStyle.Default; 
		

		/// <summary>
		/// The height of the node
		/// </summary>
		private int itemHeight = -1;

		/// <summary>
		/// These three flags have no initializer, so they start at DefaultableBoolean's zero value.
		/// Each counts as set for serialization whenever it differs from
		/// DefaultableBoolean.Default, and its Reset method writes Default back.
		/// </summary>
		private DefaultableBoolean labelEdit;
		private DefaultableBoolean reserveCheckBoxSpace;
		private DefaultableBoolean reserveImageSpace;
		private SortType sortStyle = SortType.Default;
		private NodeStyle nodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Default;
		private SelectType selectType = SelectType.Default;
		/// <summary>
		/// This is a cache filled by the SelectionStrategy getter. Null means the strategy will be
		/// built from selectType on the next read. The SelectionType setter clears it whenever the
		/// select type changes.
		/// </summary>
		private SelectionStrategyBase selectionStrategy = null;
		private System.Drawing.Size imageSize;
		/// <summary>
		/// Null means no comparer is set. ShouldSerializeSortComparer treats any non-null instance
		/// as set.
		/// </summary>
		private IComparer sortComparer = null;
		private ShowExpansionIndicator showExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.Default;
		private DefaultableBoolean hotTracking = DefaultableBoolean.Default;
		private NodeDoubleClickAction nodeDoubleClickAction = 
			Infragistics.Win.UltraWinTree.NodeDoubleClickAction.Default;
		private DefaultableBoolean allowDelete = DefaultableBoolean.Default;
		private AllowAutoDragExpand autoDragExpand = AllowAutoDragExpand.Default;
		private TipStyleNode tipStyleNode = TipStyleNode.Default;
		private DefaultableBoolean drawImageBackground = DefaultableBoolean.Default;

		/// <summary>
		/// Gets or sets the border style, for <see cref="BorderStyleNode"/>
		/// </summary>
		[Description("Gets/sets BorderStyle of the node")]
		[Category("Appearance")]
		public UIElementBorderStyle BorderStyleNode
		{
			get 
			{ 
				return this.borderStyle; 
			}
			set 
			{ 
				// The equality test comes first, so assigning the current value raises no notice
				// and skips validation. An undefined enum value throws ArgumentException before
				// the field changes, which leaves the old style in place.
				if ( this.borderStyle != value )
				{
					if ( !Enum.IsDefined( typeof( UIElementBorderStyle ), value) )
						throw new ArgumentException(ResourceStringManager.GetString("LE_ArgumentException_9"));

					this.borderStyle = value;

					this.NotifyPropChange( PropertyIds.BorderStyleNode );
				}
			}
		}

		/// <summary>
		/// Returns True if a BorderStyle property needs to be serialized. This is part of the designer support
		/// </summary>
		/// <returns>True if a BoderStyle should be serialized</returns>
		public bool ShouldSerializeBorderStyleNode()
		{
			return this.borderStyle != UIElementBorderStyle.Default;
		}

		/// <summary>
		/// Resets the BorderStyle to its default value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetBorderStyleNode()
		{
			// This goes through the property setter rather than the field, so resetting a
			// non-default style raises a BorderStyleNode notice. Most other Reset methods in this
			// class write their field directly and raise none.
			this.BorderStyleNode = UIElementBorderStyle.Default;
		}

		/// <summary>
		/// Gets or sets the height of a node.
		/// </summary>
		[Category("Appearance")]
		[Description("Gets/sets the height of a node.")]
		public int ItemHeight
		{
			get { return this.itemHeight; }
			set 
			{
				if ( this.itemHeight != value )
				{
					this.itemHeight = value;

					// After the value is stored, an odd height above 1 is rounded down to the even
					// number below it: 7 becomes 6 and 3 becomes 2. The value 1 is kept. The unset
					// marker -1 also survives, because -1 % 2 is -1 in C#, which is not greater
					// than 0. The notice still fires when rounding lands on the old value, for
					// example when 7 is assigned while the height is 6.
					if (itemHeight % 2 > 0 && itemHeight > 1)
						--itemHeight;
                    
					this.NotifyPropChange( PropertyIds.ItemHeight );
				}
			}
		}


		/// <summary>
		/// Returns a boolean indicating if any property within Override needs to be serialized.
		/// </summary>
		public bool ShouldSerialize()
		{
			// Returns true as soon as any one setting reports a non-default value, and the
			// remaining checks are skipped. An object with every listed setting at its default
			// returns false. The appearance checks here go through IsAppearanceCreated first, so
			// asking never creates holders.
			if ( this.ShouldSerializeActiveNodeAppearance() ) return true;
			if ( this.ShouldSerializeAllowAutoDragExpand() ) return true;
			if ( this.ShouldSerializeAllowDelete() ) return true;
			if ( this.ShouldSerializeBorderStyleNode() ) return true;
			if ( this.ShouldSerializeExpandedNodeAppearance() ) return true;
			if ( this.ShouldSerializeHotTracking() ) return true;
			if ( this.ShouldSerializeHotTrackingNodeAppearance() ) return true;
			if ( this.ShouldSerializeImageSize() ) return true;
			if ( this.ShouldSerializeItemHeight() ) return true;
			if ( this.ShouldSerializeLabelEdit() ) return true;
			if ( this.ShouldSerializeNodeAppearance() ) return true;
			if ( this.ShouldSerializeNodeDoubleClickAction() ) return true;
			if ( this.ShouldSerializeNodeStyle() ) return true;
			if ( this.ShouldSerializeReserveCheckBoxSpace() ) return true;
			if ( this.ShouldSerializeReserveImageSpace() ) return true;
			if ( this.ShouldSerializeSelectedNodeAppearance() ) return true;
			if ( this.ShouldSerializeSelectionType() ) return true;
			if ( this.ShouldSerializeShowExpansionIndicator() ) return true;
			if ( this.ShouldSerializeSort() ) return true;
			if ( this.ShouldSerializeSortComparer() ) return true;
			if ( this.ShouldSerializeTag() ) return true;
			if ( this.ShouldSerializeTipStyleNode() ) return true;
			if ( this.ShouldSerializeDrawImageBackground() ) return true;

			return false;
		}

		/// <summary>
		/// Resets the data in the Override object.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void Reset()
		{
			// ResetItemHeight and ResetBorderStyleNode go through their setters and can raise
			// notices. Each appearance reset raises an Appearance notice for every holder that
			// exists. The remaining calls write fields directly. None of these steps nulls the
			// holder array or its slots, so the holder objects stay in place after a reset.
			this.ResetItemHeight();
			this.ResetActiveNodeAppearance();
			this.ResetExpandedNodeAppearance();
			this.ResetHotTrackingNodeAppearance();
			this.ResetNodeAppearance();
			this.ResetSelectedNodeAppearance();
			this.ResetAppearances();
			this.ResetAppearanceHolders();
			this.ResetSelectionType();
			this.ResetNodeStyle();
			this.ResetBorderStyleNode();
			this.ResetImageSize();
			this.ResetLabelEdit();
			this.ResetReserveCheckBoxSpace();
			this.ResetReserveImageSpace();
			this.ResetSortComparer();
			this.ResetShowExpansionIndicator();
			this.ResetHotTracking();
			this.ResetNodeDoubleClickAction();
			this.ResetSort();
			this.ResetAllowAutoDragExpand();
			this.ResetTipStyleNode();
			this.ResetDrawImageBackground();
			this.ResetAllowDelete();
		}

		/// <summary>
		/// Releases all resources used by this object
		/// </summary>
		protected override void OnDispose()
		{
			// Each holder is unhooked from SubObjectPropChangeHandler before it is reset, so any
			// notice the reset raises no longer reaches this object while it is being disposed.
			// The slot is then nulled. The array itself is kept, now with only null slots, and the
			// base disposal runs last.
			if ( this.appearanceHolders != null )
			{
				for ( int i = 0; i < this.appearanceHolders.Length; i++ )
				{	
					if ( this.appearanceHolders[i] != null )
					{
						this.appearanceHolders[i].SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.appearanceHolders[i].Reset();
						this.appearanceHolders[i] = null;
					}
				}
			}

			base.OnDispose();
		}

	    /// ---------------------------------------------------------------------
		/// <summary>
		///     Returns a string corresponding to the Override
		/// </summary>
		/// ---------------------------------------------------------------------
		/// <returns>Empty string</returns>
		/// <remarks>
		///     <para class="body">
		///         This method has been overriden to return an empty string. It 
		///         is being used by the PropertyGrid control of MS VisualStudio
		///         to show the type name when the controls's property is
		///         expandable and is in the collapsed state (a + is being 
		///         displayed). If you try to expand the property though (by 
		///         clicking on +), expanded state (a - is being displayed) will 
		///         hide the value and display the property of Override itself.
		///     </para>
		/// </remarks>
		public override string ToString()
		{
			return "";
		}

		/// <summary>
		/// Returns True if any property within the AppearenceHolders needs to be serialized
		/// </summary>
		protected bool ShouldSerializeAppearanceHolders()
		{
			// Scans only the holders that already exist, without creating any, and returns true at
			// the first one that has something to save. A null array, or one with only empty
			// slots, gives false.
			if ( this.appearanceHolders != null )
			{
				for ( int i = 0; i < this.appearanceHolders.Length; i++ )
				{
					if ( this.appearanceHolders[i] != null && this.appearanceHolders[i].ShouldSerialize() )
						return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Resets all the AppearanceHolders.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetAppearanceHolders()
		{
			// Resets each existing holder in place and raises no notice of its own.
			// ResetAppearanceAt, by contrast, follows every holder reset with an Appearance
			// notice.
			if ( this.appearanceHolders != null )
			{
				for ( int i = 0; i < this.appearanceHolders.Length; i++ )
				{
					if ( this.appearanceHolders[i] != null )
						this.appearanceHolders[i].Reset();
				}
			}
		}

		/// <summary>
		/// Resets all Appearance objects belonging to the Override.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetAppearances()
		{
			if ( this.appearanceHolders != null )
			{
				for ( int i = 0; i < this.appearanceHolders.Length; i++ )
				{
					// The loop index is cast straight to AppearanceSlot. This works because the
					// enum members run 0 to 4 in array order. Each existing holder produces one
					// Appearance notice through ResetAppearanceAt.
					if ( this.appearanceHolders[i] != null )
						this.ResetAppearanceAt( (Override.AppearanceSlot)i );
				}
			}
		}

		/// <summary>
		/// Returns or sets the appearance holders
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		private AppearanceHolder[] AppearanceHolders
		{
			get 
			{
				// This is the only place the array is created. Its length of 5 must match
				// NumOfAppearances, the AppearanceSlot members and the apIds table, because every
				// slot index is used against all of them.
				if( this.appearanceHolders == null )
					this.appearanceHolders = new AppearanceHolder[5];
				
				return this.appearanceHolders; 
			}		
		}

		/// <summary>
		/// Creates a clone of this Override instance
		/// </summary>
		/// <returns>A clone of this Override</returns>
		internal Override Clone2()
		{
			// MemberwiseClone copies every field, so the clone shares the owner control, the
			// cached selection strategy and the sort comparer with this instance. Only the holder
			// array is rebuilt below.
			Override or = (Override)this.MemberwiseClone();

			or.itemHeight = this.itemHeight;
			or.selectType = this.selectType;

			// Clone each appearance holder
			//
			if ( this.appearanceHolders != null )
			{
				// A fresh array filled by per-slot Clone calls gives the copy its own holder
				// objects, so the two instances never share a holder. Slots that are empty here
				// stay null in the copy.
				or.appearanceHolders = new AppearanceHolder[this.appearanceHolders.Length];

				for( int i=0; i<this.appearanceHolders.Length; i++ )
				{
					if ( this.appearanceHolders[i] != null )
						or.appearanceHolders[i] = this.appearanceHolders[i].Clone();
					else
						or.appearanceHolders[i] = null;
				}
			}

			return or;
		}

		/// <summary>
		/// Copy the value type properties; floats, booleans, enums, ...
		/// </summary>
		/// <param name="source">The object we are copying from</param>
		internal void CopyFrom( Override source )
		{
			// Value properties 
			//
			this.AllowDelete = source.AllowDelete;
			// Values are copied through the public setters. Each value that differs therefore
			// raises its own change notice, and the Enum.IsDefined checks in BorderStyleNode,
			// SelectionType and TipStyleNode apply again. Copying onto an object whose values
			// already match raises no notices.
			this.BorderStyleNode = source.BorderStyleNode;
			this.HotTracking = source.HotTracking;
			this.ImageSize = source.ImageSize;
			this.ItemHeight = source.ItemHeight;
			this.LabelEdit = source.LabelEdit;
			this.NodeDoubleClickAction = source.NodeDoubleClickAction;
			this.NodeStyle = source.NodeStyle;
			this.ReserveCheckBoxSpace = source.ReserveCheckBoxSpace;
			this.ReserveImageSpace = source.ReserveImageSpace;
			// The cached strategy is copied before SelectionType is set. If the two select types
			// differ, the SelectionType setter clears the cache, so the strategy is rebuilt for
			// the new type on next use. If they match, the setter does nothing, and the source's
			// strategy object stays shared by both instances.
			this.selectionStrategy = source.SelectionStrategy;
			this.SelectionType = source.SelectionType;
			this.ShowExpansionIndicator = source.ShowExpansionIndicator;
			this.Sort = source.Sort;
			base.Tag = source.Tag;
			this.AllowAutoDragExpand = source.AllowAutoDragExpand;
			this.DrawImageBackground = source.DrawImageBackground;
			this.TipStyleNode = source.TipStyleNode;
			
			// AppearanceHolders
			//
			if ( source.appearanceHolders != null )
			{
				// Any holders this object had are replaced with clones of the source's holders.
				// When the source's array is null, the whole block is skipped and this object's
				// existing holders are left exactly as they were.
				this.appearanceHolders = new AppearanceHolder[source.appearanceHolders.Length];

				for ( int i = 0; i < source.appearanceHolders.Length; i++ )
				{
					if ( source.appearanceHolders[i] != null )
					{
						this.appearanceHolders[i] = source.appearanceHolders[i].Clone();
						this.appearanceHolders[i].SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
					else
						this.appearanceHolders[i] = null;
				}
			}
		}

		/// <summary>
		/// Checks if the Appearance object at a specified index exists (not null).
		/// </summary>
		/// <param name="index">The index to check.</param>
		/// <returns>True if an Appearance object exists at the indexed location.</returns>
		internal bool IsAppearanceCreated( AppearanceSlot index )
		{
			// This reads the field rather than the AppearanceHolders property, so asking never
			// allocates the array or a holder. A holder that exists but has no appearance yet
			// still counts as not created.
			return this.appearanceHolders != null &&
				this.appearanceHolders[(int)index] != null && 
				this.appearanceHolders[(int)index].HasAppearance;
		}

		/// <summary>
		/// Checks if the Appearance object at a specified index exists and
		/// should be serialized.
		/// </summary>
		/// <param name="index">The index to check.</param>
		/// <returns>True if an Appearance object exists at the indexed location
		/// and needs to be serialized.</returns>
		internal bool ShouldSerializeAppearance( AppearanceSlot index )
		{
			// The order of the && matters. GetAppearance would create a missing holder, so it is
			// reached only after IsAppearanceCreated has confirmed that one already exists with an
			// appearance.
			return this.IsAppearanceCreated( index ) && this.GetAppearance( index ).ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance object within the pool at the specified index.
		/// </summary>
		/// <param name="index">The index whose content are to be reset.</param>
		internal void ResetAppearanceAt( AppearanceSlot index )
		{
			// Does nothing and raises no notice when the slot is empty or the array was never
			// built. The notice that follows a reset uses the general Appearance id, not the
			// slot's own id from apIds.
			if ( this.appearanceHolders != null && this.appearanceHolders[(int)index] != null )
			{
				this.appearanceHolders[(int)index].Reset();
				this.NotifyPropChange( PropertyIds.Appearance );
			}
		}

		/// <summary>
		/// Returns a reference to the Appearance object at the specified index
		/// of the private <see cref="AppearanceHolders"/> array. Creates that object 
		/// if it does not exist.
		/// </summary>
		/// <param name="index">The index of the AppearanceHolder object whose
		/// Appearance object is to be returned.</param>
		/// <returns>A reference to the Appearance object at the specified index</returns>
		internal AppearanceBase GetAppearance( AppearanceSlot index )
		{
			// Every read of the five appearance properties comes through here. A plain read
			// therefore creates the holder and subscribes this object to its changes. Callers that
			// only need to know whether an appearance exists should use the matching Has property
			// instead.
			if ( this.AppearanceHolders[(int)index] == null )
			{
				this.AppearanceHolders[(int)index] = new AppearanceHolder( );
				this.appearanceHolders[(int)index].SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}

			// While a control is attached, the holder's Collection is pointed at the owner's
			// Appearances on every call. This also brings a holder that was created before
			// attachment into step with the tree.
			if ( this.control != null )
				this.appearanceHolders[(int)index].Collection = this.control.Appearances;

			return this.AppearanceHolders[(int)index].Appearance;
		}

		/// <summary>
		/// Stores an Appearance object at the specified index in the
		/// <see cref="AppearanceHolders"/> array.
		/// </summary>
		/// <param name="index">The index of the array where the Appearance object must be
		/// stored.</param>
		/// <param name="appearance">The Appearance object to be stored.</param>
		private void SetAppearance( Override.AppearanceSlot index, Infragistics.Win.AppearanceBase appearance )
		{
			// The body runs when the slot has no holder, when the holder has no appearance yet, or
			// when a different appearance object is assigned. Assigning the appearance that is
			// already held skips the body and raises no notice.
			if ( this.AppearanceHolders[(int)index] == null ||
				!this.AppearanceHolders[(int)index].HasAppearance ||
				appearance != this.AppearanceHolders[(int)index].Appearance )
			{
				// Create the AppearanceHolder on demand
				// 
				if( this.AppearanceHolders[(int)index] == null)
				{	
					this.AppearanceHolders[(int)index] = new AppearanceHolder( );
					this.appearanceHolders[(int)index].SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				if ( this.control != null )
					this.appearanceHolders[(int)index].Collection = this.control.Appearances;


				// Set the appearance
				this.AppearanceHolders[(int)index].Appearance = appearance;

				// apIds maps each slot to its own property id, so its entries must stay in
				// AppearanceSlot order: Active 0, Expanded 1, HotTracking2 2, Node 3, Selected 4.
				// For example, assigning NodeAppearance uses slot 3, looks up apIds[3] and raises
				// NodeAppearance.
				this.NotifyPropChange( Override.apIds[(int)index] );
			}
		}


		/// <summary>
		/// Returns or sets the Appearance object to be applied to a currently active node.
		/// </summary>
		[Description("Gets/sets the appearance that is applied to the currently active node.")]
		[Category("Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase ActiveNodeAppearance
		{
			// Both accessors route through slot Active. A designer reading this property to
			// display it creates the Active holder as a side effect.
			get { return this.GetAppearance( Override.AppearanceSlot.Active ); }
			set { this.SetAppearance( Override.AppearanceSlot.Active, value ); }
		}

		// We need to be aware of appearances that don't exist.
		//
		/// <summary>
		/// Returns true if an ActiveNodeAppearance object has been created.
		/// </summary>
		[Description("Returns true if an ActiveNodeAppearance object has been created.")]
		[Category("Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasActiveNodeAppearance
		{
			// Unlike the ActiveNodeAppearance getter, this check creates nothing, so the property
			// grid and the serialization code can query it without allocating a holder.
			get { return this.IsAppearanceCreated( Override.AppearanceSlot.Active ); }
		}


		/// <summary>
		/// Returns true if an ActiveNodeAppearance object has been created and
		/// needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>True if an ActiveNodeAppearance needs to be serialized.</returns>
		public bool ShouldSerializeActiveNodeAppearance()
		{
			return this.ShouldSerializeAppearance( Override.AppearanceSlot.Active );
		}

		/// <summary>
		/// Resets ActiveNodeAppearance
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetActiveNodeAppearance() 
		{ 
			this.ResetAppearanceAt( Override.AppearanceSlot.Active );
		}


		/// <summary>
		/// Returns or sets the Appearance object to be applied to an expanded nodes.
		/// </summary>
		[Description("Gets/sets the appearance that is applied to expanded nodes.")]
		[Category("Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase ExpandedNodeAppearance
		{
			// Both accessors use slot Expanded, index 1, whose apIds entry is
			// ExpandedNodeAppearance.
			get { return this.GetAppearance( Override.AppearanceSlot.Expanded ); }
			set { this.SetAppearance( Override.AppearanceSlot.Expanded, value ); }
		}

		// We need to be aware of appearances that don't exist.
		//
		/// <summary>
		/// Returns true if an ExpandedNodeAppearance object has been created.
		/// </summary>
		[Description("Returns true if an ExpandedNodeAppearance object has been created.")]
		[Category("Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasExpandedNodeAppearance
		{
			get { return this.IsAppearanceCreated( Override.AppearanceSlot.Expanded ); }
		}


		/// <summary>
		/// Returns true if an ExpandedNodeAppearance object has been created and
		/// needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>True if an ExpandedNodeAppearance needs to be serialized.</returns>
		public bool ShouldSerializeExpandedNodeAppearance()
		{
			return this.ShouldSerializeAppearance( Override.AppearanceSlot.Expanded );
		}

		/// <summary>
		/// Resets ExpandedNodeAppearance
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetExpandedNodeAppearance() 
		{
			this.ResetAppearanceAt( Override.AppearanceSlot.Expanded );
		}


		/// <summary>
		/// Returns or sets the Appearance object to be applied to a mouseover, hot tracked node.
		/// </summary>
		[Description("Gets/sets the appearance that is applied to the hot tracking node")]
		[Category("Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase HotTrackingNodeAppearance
		{
			// This property uses slot HotTracking2, index 2, whose apIds entry is
			// HotTrackingNodeAppearance. The HotTracking flag that turns tracking on is a separate
			// setting.
			get { return this.GetAppearance( Override.AppearanceSlot.HotTracking2 ); }
			set { this.SetAppearance( Override.AppearanceSlot.HotTracking2, value ); }
		}

		// We need to be aware of appearances that don't exist.
		//
		/// <summary>
		/// Returns true if a HotTrackingNodeAppearance object has been created.
		/// </summary>
		[Description("Returns true if a HotTrackingNodeAppearance object has been created.")]
		[Category("Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasHotTrackingNodeAppearance
		{
			get { return this.IsAppearanceCreated( Override.AppearanceSlot.HotTracking2 ); }
		}

		/// <summary>
		/// Returns true if a HotTrackingNodeAppearance object has been created and
		/// needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>True if a HotTrackingNodeAppearance needs to be serialized.</returns>
		public bool ShouldSerializeHotTrackingNodeAppearance()
		{
			return this.ShouldSerializeAppearance( Override.AppearanceSlot.HotTracking2 );
		}


		/// <summary>
		/// Resets HotTrackingNodeAppearance
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetHotTrackingNodeAppearance() 
		{
			this.ResetAppearanceAt( Override.AppearanceSlot.HotTracking2 );
		}


		/// <summary>
		/// Returns or sets the Appearance object to be applied to a selected node.
		/// </summary>
		[Category("Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		[Description("Gets/sets the appearance that is applied to a node.")]
		public AppearanceBase SelectedNodeAppearance
		{
			// Both accessors use slot Selected, index 4, which is also the key that GetObjectData
			// writes for this appearance.
			get { return this.GetAppearance( Override.AppearanceSlot.Selected ); }
			set { this.SetAppearance( Override.AppearanceSlot.Selected, value ); }
		}

		// We need to be aware of appearances that don't exist.
		//
		/// <summary>
		/// Returns true if a SelectedNodeAppearance object has been created.
		/// </summary>
		[Description("Returns true if a SelectedNodeAppearance object has been created.")]
		[Category("Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasSelectedNodeAppearance
		{
			get { return this.IsAppearanceCreated( Override.AppearanceSlot.Selected ); }
		}


		/// <summary>
		/// Returns true if a SelectedNodeAppearance object has been created and
		/// needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>True if a SelectedNodeAppearance needs to be serialized.</returns>
		public bool ShouldSerializeSelectedNodeAppearance()
		{
			return this.ShouldSerializeAppearance( Override.AppearanceSlot.Selected );
		}


		/// <summary>
		/// Resets SelectedNodeAppearance
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetSelectedNodeAppearance() 
		{
			this.ResetAppearanceAt( Override.AppearanceSlot.Selected );
		}

		/// <summary>
		/// Returns or sets the Appearance object to be applied to a node.
		/// </summary>
		[Description("Gets/sets the appearance that is applied to a node.")]
		[Category("Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase NodeAppearance
		{
			// Both accessors use slot Node, index 3, even though this property is declared after
			// SelectedNodeAppearance. Only the enum value decides the slot, not the order of
			// declaration.
			get { return this.GetAppearance( Override.AppearanceSlot.Node ); }
			set { this.SetAppearance( Override.AppearanceSlot.Node, value ); }
		}


		// We need to be aware of appearances that don't exist.
		//
		/// <summary>
		/// Returns true if a NodeAppearance object has been created.
		/// </summary>
		[Description("Returns true if a NodeAppearance object has been created.")]
		[Category("Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasNodeAppearance
		{
			get { return this.IsAppearanceCreated( Override.AppearanceSlot.Node ); }
		}


		/// <summary>
		/// Returns true if a NodeAppearance object has been created and
		/// needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>True if a NodeAppearance needs to be serialized.</returns>
		public bool ShouldSerializeNodeAppearance()
		{
			return this.ShouldSerializeAppearance( Override.AppearanceSlot.Node );
		}

		/// <summary>
		/// Resets NodeAppearance
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetNodeAppearance() 
		{
			this.ResetAppearanceAt( Override.AppearanceSlot.Node );
		}

		/// <summary>
		/// Returns True if a ItemHeight property needs to be serialized. This is part 
		/// of the designer support.
		/// </summary>
		/// <returns>>True if a ItemHeight property needs to be serialized.</returns>
		public bool ShouldSerializeItemHeight()
		{
			// -1 is the unset marker. Any other stored value, including 0, counts as set and is
			// written by GetObjectData.
			return this.itemHeight != -1;
		}

		/// <summary>
		/// Resets the ItemHeight property to its default value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetItemHeight()
		{
			// This goes through the setter, so a set height raises an ItemHeight notice. The -1
			// passes the rounding step unchanged.
			this.ItemHeight = -1;
		}

		/// <summary>
		/// Determines how nodes are selected.
		/// </summary>
		[Description("Gets/sets a value that determines how nodes are selected.")]
		[Category("Behavior")]
		public SelectType SelectionType
		{
			get {	return this.selectType; }
			set 
			{
				if (value != this.selectType)
				{
					if ( !Enum.IsDefined( typeof( SelectType ), value ) )
						throw new ArgumentException(ResourceStringManager.GetString("LE_ArgumentException_10"));

					// Clearing the cached strategy makes the next read of SelectionStrategy build
					// one that matches the new type. Without this step, the strategy built for the
					// old type would keep handling selection.
					this.selectType = value;
					this.selectionStrategy = null;
					this.NotifyPropChange( PropertyIds.SelectType );
				}
			}
		}

		/// <summary>
		/// Returns True if a SelectionType property needs to be serialized. This is part 
		/// of the designer support.
		/// </summary>
		/// <returns>>True if a SelectionType property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeSelectionType()
		{
			return this.selectType != SelectType.Default;
		}

		/// <summary>
		/// Resets the SelectionType property to its default value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetSelectionType()
		{
			this.selectType = SelectType.Default;
			this.selectionStrategy = null;
		}


		internal SelectionStrategyBase SelectionStrategy
		{
			get 
			{
				// Builds the strategy lazily from selectType and caches it. Each strategy receives
				// the owner control held at the moment it is built. For SelectType.Default, or any
				// value not listed here, no branch matches and the getter returns null, which
				// leaves the cache empty so the next read tries again.
				if ( this.selectionStrategy == null )
				{
					if ( this.selectType == SelectType.Extended )
					{
						this.selectionStrategy = new SelectionStrategyExtended( this.control );
					}
					else if ( this.selectType == SelectType.Single )
					{
						this.selectionStrategy = new SelectionStrategySingle( this.control );
					}
					else if ( this.selectType == SelectType.SingleAutoDrag )
					{
						this.selectionStrategy = new SelectionStrategySingleAutoDrag( this.control );
					}
					else if ( this.selectType == SelectType.ExtendedAutoDrag )
					{
						this.selectionStrategy = new SelectionStrategyExtendedAutoDrag( this.control );
					}
					else if ( this.selectType == SelectType.None )
					{
						this.selectionStrategy = new SelectionStrategyNone( this.control );
					}
				}

				return this.selectionStrategy;
			}
		}

		#region Application State Serialization

		/// <summary>
		/// ISerializable.GetObjectData 
		/// </summary>
		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Sets the serialization assembly name to the tree type's assembly, so the stream
			// records that assembly as the home of this type.
			info.AssemblyName = typeof(UltraTree).Assembly.FullName;

			// When the streaming context carries PropertyCategories, the caller chooses what is
			// saved. Any other context counts as All. If the OverrideCollection flag is absent,
			// the method returns before writing anything, and the override is saved with no
			// values.
			PropertyCategories categories = context.Context is PropertyCategories ? (PropertyCategories)context.Context : PropertyCategories.All;

			if (0 == (categories & PropertyCategories.OverrideCollection))
				return;

			// NOTE: Don't use NotifyPropertyChange in this method because that will in some 
			// cases fire an element invalidate in the UI which in turn could fire a sync expand
			// event and potentially modify the tree causing serialization
			// issues.

			if (this.ShouldSerializeBorderStyleNode())
				Utils.SerializeProperty(info, "BorderStyleNode", this.BorderStyleNode);

			// Each value is written only when its ShouldSerialize check reports a non-default. A
			// name that is missing from the stream therefore means that setting was at its default
			// when saved.
			if (this.ShouldSerializeImageSize())
				Utils.SerializeProperty(info, "ImageSize", this.ImageSize);

			if (this.ShouldSerializeItemHeight())
				Utils.SerializeProperty(info, "ItemHeight", this.itemHeight);

			if (this.ShouldSerializeLabelEdit())
				Utils.SerializeProperty(info, "LabelEdit", this.LabelEdit);

			if (this.ShouldSerializeNodeStyle())
				Utils.SerializeProperty(info, "NodeStyle", this.NodeStyle);

			if (this.ShouldSerializeReserveCheckBoxSpace())
				Utils.SerializeProperty(info, "ReserveCheckBoxSpace", this.ReserveCheckBoxSpace);

			if (this.ShouldSerializeReserveImageSpace())
				Utils.SerializeProperty(info, "ReserveImageSpace", this.ReserveImageSpace);

			if (this.ShouldSerializeSelectionType())
				Utils.SerializeProperty(info, "SelectionType", this.SelectionType);

			if (this.ShouldSerializeSort())
				Utils.SerializeProperty(info, "Sort", this.Sort);

			this.SerializeTag(info);

			if (this.ShouldSerializeHotTracking())
				Utils.SerializeProperty(info, "HotTracking", this.HotTracking);

			if (this.ShouldSerializeAllowDelete())
				Utils.SerializeProperty(info, "AllowDelete", this.AllowDelete);

			// AppearanceHolders
			//
			if (this.appearanceHolders != null)
			{
				for (int i = 0; i < this.appearanceHolders.Length; i++)
				{
					if (this.appearanceHolders[i] != null &&
						this.appearanceHolders[i].ShouldSerialize())
					{
						// Holders are keyed by their slot index as text, "0" to "4". The keys in a
						// saved stream are therefore tied to the AppearanceSlot numbering; for
						// example, a selected-node appearance is stored under "4".
						Utils.SerializeProperty(info, i.ToString(), this.appearanceHolders[i]);
					}
				}
			}

			if (this.ShouldSerializeAllowAutoDragExpand())
				Utils.SerializeProperty(info, "AllowAutoDragExpand", this.AllowAutoDragExpand);

			if (this.ShouldSerializeDrawImageBackground())
				Utils.SerializeProperty(info, "DrawImageBackground", this.DrawImageBackground);

			if (this.ShouldSerializeNodeDoubleClickAction())
				Utils.SerializeProperty(info, "NodeDoubleClickAction", this.NodeDoubleClickAction);

			if (this.ShouldSerializeShowExpansionIndicator())
				Utils.SerializeProperty(info, "ShowExpansionIndicator", this.ShowExpansionIndicator);

			if (this.ShouldSerializeTipStyleNode())
				Utils.SerializeProperty(info, "TipStyleNode", this.TipStyleNode);
		}
		#endregion // Application State Serialization


		/// <summary>
		/// Returns or sets a value which determines the type of the node.
		/// </summary>
		[Description("Gets/sets style of the node, which determines whether the node is a standard text node, checkbox, or option button.")]
		[Category("Behavior")]
		public NodeStyle NodeStyle
		{
			get
			{
				return this.nodeStyle;
			}
			set
			{
				if (this.nodeStyle != value)
				{
					this.nodeStyle = value;
					this.NotifyPropChange( PropertyIds.NodeStyle );
				}
			}
		}

		/// <summary>
		/// Returns True if a NodeStyle property needs to be serialized. This is part 
		/// of the designer support.
		/// </summary>
		/// <returns>>True if a NodeStyle property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeNodeStyle( )
		{
			return this.nodeStyle != Infragistics.Win.UltraWinTree.NodeStyle.Default;
		}

		/// <summary>
		/// Resets the NodeStyle property to its default value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetNodeStyle()
		{
			this.nodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Default;
		}

		/// <summary>
		/// Returns or sets the height and width of those treeitem images that are drawn from the control's ImageList. 
		/// </summary>
		[Description("Gets/sets the size of the images if no ImageList is supplied. ")]
		[Category("Appearance")]
		public System.Drawing.Size ImageSize
		{
			get
			{
				return this.imageSize;
			}
			set
			{
				if (this.imageSize != value)
				{
					this.imageSize = value;
					this.NotifyPropChange( PropertyIds.ImageSize );
				}
			}
		}

		/// <summary>
		/// Returns True if a ImageSize property needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>>True if a ImageSize property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeImageSize()
		{
			// Only the pair (-1, -1) counts as unset. If either dimension differs, the size is
			// serialized, so both (16, 16) and (-1, 16) are saved.
			return this.imageSize.Height != -1 || this.imageSize.Width != -1;
		}

		// Added LabelEdit on the override object since we previously had this on the
		// ultra tree itself.
		//
		/// <summary>
		/// Gets or sets a value indicating whether the text of a node 
		/// can be edited by the user.
		/// </summary>
		[ Description("Gets/sets a value indicating whether the text of a node can be edited by the user.") ]
		[ Category("Behavior") ]
		public DefaultableBoolean LabelEdit
		{
			get { return this.labelEdit; }
			set 
			{
				if (this.labelEdit != value)
				{
					this.labelEdit = value;
					this.NotifyPropChange( PropertyIds.LabelEdit );
				}
			}
		}

		/// <summary>
		/// Returns True if a LabelEdit property needs to be serialized. 
		/// This is part of the designer support.
		/// </summary>
		/// <returns>>True if a LabelEdit property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeLabelEdit()
		{
			return this.labelEdit != DefaultableBoolean.Default;
		}
 
		/// <summary>
		/// Resets LabelEdit.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetLabelEdit()
		{
			this.labelEdit = DefaultableBoolean.Default;
		}

		/// <summary>
		/// Returns or sets whether or not to reserve space for a checkbox for nodes that do not have a checkbox.
		/// </summary>
		[Description("Gets/sets whether or not to reserve space for a checkbox for nodes that do not have a checkbox.")]
		[Category("Appearance")]
		public DefaultableBoolean ReserveCheckBoxSpace
		{
			get
			{
				return this.reserveCheckBoxSpace;
			}
			set
			{
				if (this.reserveCheckBoxSpace != value)
				{
					this.reserveCheckBoxSpace = value;
					this.NotifyPropChange( PropertyIds.ReserveCheckBoxSpace );
				}
			}
		}

		/// <summary>
		/// Returns True if a ReserveCheckBoxSpace property needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>>True if a ReserveCheckBoxSpace property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeReserveCheckBoxSpace()
		{
			return this.reserveCheckBoxSpace != DefaultableBoolean.Default;
		}

 
		/// <summary>
		/// Resets ReserveCheckBoxSpace.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetReserveCheckBoxSpace()
		{
			this.reserveCheckBoxSpace = DefaultableBoolean.Default;
		}

		/// <summary>
		/// Returns or sets a value indicating if the images should draw 
		/// under the expansion indicator, lines or checkboxes
		/// </summary>
		public DefaultableBoolean DrawImageBackground
		{
			get
			{
				return this.drawImageBackground;
			}
			set
			{
				if (this.drawImageBackground != value)
				{
					this.drawImageBackground = value;
					this.NotifyPropChange( PropertyIds.DrawImageBackground );
				}
			}
		}

		/// <summary>
		/// Returns True if a DrawImageBackground property needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>>True if a DrawImageBackground property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeDrawImageBackground()
		{
			return this.drawImageBackground != DefaultableBoolean.Default;
		}

 
		/// <summary>
		/// Resets DrawImageBackground.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetDrawImageBackground()
		{
			this.drawImageBackground = DefaultableBoolean.Default;
		}
		
		/// <summary>
		/// Returns or sets whether or not to reserve space for an image for nodes that do not have an image.
		/// </summary>
		[Description("Gets/sets whether or not to reserve space for an image for nodes that do not have an image.")]
		[Category("Appearance")]
		public DefaultableBoolean ReserveImageSpace
		{
			get
			{
				return this.reserveImageSpace;
			}
			set
			{
				if (this.reserveImageSpace != value)
				{
					this.reserveImageSpace = value;
					this.NotifyPropChange( PropertyIds.ReserveImageSpace );
				}
			}
		}

		/// <summary>
		/// Returns True if a ReserveImageSpace property needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>>True if a ReserveImageSpace property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeReserveImageSpace()
		{
			return this.reserveImageSpace != DefaultableBoolean.Default;
		}
 
		/// <summary>
		/// Resets ReserveImageSpace.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetReserveImageSpace()
		{
			this.reserveImageSpace = DefaultableBoolean.Default;
		}

		/// <summary>
		/// Returns or sets a value indicating whether and how the tree nodes are sorted.
		/// </summary>
		[Description("Gets/sets a value indicating whether and how the tree nodes are sorted.")]
		[Category("Behavior")]
		public SortType Sort
		{
			get
			{
				return this.sortStyle;
			}
			set
			{
				if (this.sortStyle != value)
				{
					this.sortStyle = value;
					this.NotifyPropChange( PropertyIds.Sort );
				}
			}
		}

		/// <summary>
		/// Returns True if a Sort property needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>>True if a Sort property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeSort()
		{
			return this.Sort != SortType.Default;
		}
 
		/// <summary>
		/// Resets the control to its default Sort value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetSort()
		{
			this.sortStyle = SortType.Default;
		}

		/// <summary>
		/// Gets or sets the sort comparer that is used to determine how nodes are sorted. 
		/// </summary>
		[Description("Gets/sets the sort comparer that is used to determine how nodes are sorted.")]
		[Category("Behavior")]
		public IComparer SortComparer
		{
			get{ return this.sortComparer; }
			set
			{
				// The test compares comparer references, so assigning a new instance of the same
				// comparer type still stores it and raises SortComparer.
				if ( this.sortComparer != value )
				{
					this.sortComparer = value;
					this.NotifyPropChange( PropertyIds.SortComparer );
				}
			}
		}

		/// <summary>
		/// Returns True if a SortComparer property needs to be serialized. This is part of the designer support.
		/// </summary>
		/// <returns>>True if a SortComparer property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeSortComparer()
		{
			// Any non-null comparer counts as set here, which also makes the combined
			// ShouldSerialize return true.
			return this.sortComparer != null;
		}

		/// <summary>
		/// Resets the control to its default SortComparer value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetSortComparer()
		{
			this.sortComparer = null;
		}

		/// <summary>
		/// Only stores the owner. Holders that already exist keep their current Collection until
		/// the next GetAppearance or SetAppearance on that slot, whereas AttachTree re-points them
		/// at once. This stored control is also what SelectionStrategy hands to a newly built
		/// strategy; a strategy that is already cached is left as it is.
		/// </summary>
		internal void SetOwnerTree( UltraTree tree )
		{
			this.control = tree;
		}


		/// <summary>
		/// Called when [sub object prop changed].
		/// </summary>
		/// <param name="propChange">The prop change.</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			// Finds the slot that raised the change by comparing the notice's source with each
			// holder's RootAppearance, then re-raises the change under that slot's id from apIds
			// and passes the original notice along. It stops at the first match. A change from any
			// other source, or one that arrives while there are no holders, raises nothing here.
			if (null != this.appearanceHolders)
			{
				for(int i = 0; i < this.appearanceHolders.Length; i++ )
				{
					AppearanceHolder appearanceHolder = this.appearanceHolders[i];

					if (null != appearanceHolder &&
						appearanceHolder.HasAppearance &&
						propChange.Source == appearanceHolder.RootAppearance )
					{
						this.NotifyPropChange( Override.apIds[i], propChange);
						return;
					}
				}
			}
		}


		internal void AttachTree(UltraTree tree)
		{
			this.control = tree;
			// Refreshing right after storing the control matters for holders created while no
			// control was attached, because GetAppearance and SetAppearance assign a Collection
			// only when a control is present.
			this.RefreshCollections();
		}


		/// <summary>
		/// Touches only existing holders. Empty slots stay null and are not created. Calling this
		/// again while attached to the same control just assigns the same collection once more.
		/// </summary>
		internal void RefreshCollections()
		{
			// Set the collections to point to the control's Appearances collections
			//
			if (null != this.appearanceHolders && null != this.control)
				for (int i = 0; i < this.appearanceHolders.Length; ++i)
					if (null != this.appearanceHolders[i])
						this.appearanceHolders[i].Collection = this.control.Appearances;
		}


		/// <summary>
		/// Returns or sets a value indicating whether expansion indicators
		/// (plus-sign (+) and minus-sign (-) buttons) are displayed next to 
		/// tree nodes that contain child tree nodes.
		/// </summary>
		[Description("Gets/sets a value indicating whether expansion indicators (plus-sign (+) and minus-sign (-) buttons) are displayed next to tree nodes that contain child tree nodes.")]
		[Category("Behavior")]
		public ShowExpansionIndicator ShowExpansionIndicator
		{
			get
			{
				return this.showExpansionIndicator;
			}
			set
			{
				if ( this.showExpansionIndicator != value )
				{
					this.showExpansionIndicator = value;

					this.NotifyPropChange( PropertyIds.ShowExpansionIndicator );
				}
			}
		}

		/// <summary>
		/// Returns True if a ShowExpansionIndicator property needs to be serialized. 
		/// This is part of the designer support.
		/// </summary>
		/// <returns>>True if a ShowExpansionIndicator property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeShowExpansionIndicator()
		{
			return this.showExpansionIndicator != Infragistics.Win.UltraWinTree.ShowExpansionIndicator.Default;
		}
 
		/// <summary>
		/// Resets the ShowExpansionIndicator to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetShowExpansionIndicator()
		{
			this.showExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.Default;
		}

		/// <summary>
		/// Returns or sets a value indicating whether a node takes on the 
		/// HotTrackingNodeAppearance as the mouse pointer passes over it.
		/// </summary>
		[Description("Gets/sets a value indicating whether a node takes on the HotTrackingNodeAppearance as the mouse pointer passes over it.")]
		[Category("Behavior")]
		public DefaultableBoolean HotTracking
		{
			get
			{
				return this.hotTracking;
			}
			set
			{
				// Only stores the flag. The HotTrackingNodeAppearance slot is a separate setting
				// and is neither created nor changed here.
				if ( value != this.hotTracking )
				{
					this.hotTracking = value;

					this.NotifyPropChange( PropertyIds.HotTracking );
                }
			}
		}

		/// <summary>
		/// Returns True if a HotTracking property needs to be serialized. 
		/// This is part of the designer support.
		/// </summary>
		/// <returns>>True if a HotTracking property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeHotTracking()
		{
			return this.hotTracking != DefaultableBoolean.Default;
		}
 
		/// <summary>
		/// Resets the HotTracking to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetHotTracking()
		{
			this.hotTracking = DefaultableBoolean.Default;
		}


		/// <summary>
		/// Gets/sets a value which determine how a node responds to a Double-Click.
		/// </summary>
		[Description("Gets/sets a value which determine how a node responds to a Double-Click." )]
		[Category("Behavior")]
		public NodeDoubleClickAction NodeDoubleClickAction
		{
			get
			{
				return this.nodeDoubleClickAction;
			}
			set
			{
				if (this.nodeDoubleClickAction != value )
				{
					this.nodeDoubleClickAction = value;

					this.NotifyPropChange( PropertyIds.NodeDoubleClickAction );
                }
			}
		}

		/// <summary>
		/// Returns True if a NodeDoubleClickAction property needs to be serialized. 
		/// This is part of the designer support.
		/// </summary>
		/// <returns>>True if a NodeDoubleClickAction property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeNodeDoubleClickAction()
		{
			return this.nodeDoubleClickAction != 
				Infragistics.Win.UltraWinTree.NodeDoubleClickAction.Default;
		}
 
		/// <summary>
		/// Resets the NodeDoubleClickAction to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetNodeDoubleClickAction()
		{
			this.nodeDoubleClickAction = 
				Infragistics.Win.UltraWinTree.NodeDoubleClickAction.Default;
		}

		/// <summary>
		///  Determines if a user can delete the node using the 'Delete' key
		/// </summary>
		[Description("Gets/sets a value which determines if a user can delete the node using the 'Delete' key." )]
		[Category("Behavior")]
		public DefaultableBoolean AllowDelete
		{
			get
			{
				return this.allowDelete;
			}
			set
			{
				if (value != this.allowDelete )
				{
					this.allowDelete = value;

					this.NotifyPropChange( PropertyIds.AllowDelete );
                }
			}
		}

		/// <summary>
		/// Returns True if a AllowDelete property needs to be serialized. 
		/// This is part of the designer support.
		/// </summary>
		/// <returns>>True if a AllowDelete property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeAllowDelete()
		{
			return this.allowDelete != Infragistics.Win.DefaultableBoolean.Default;
		}
 
		/// <summary>
		/// Resets the AllowDelete to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetAllowDelete()
		{
			this.allowDelete = Infragistics.Win.DefaultableBoolean.Default;
		}


		/// <summary>
		///  Determines whether a node will automatically expand on a drag hover
		/// </summary>
		[Description("Gets/sets a value which determines whether a node will automatically expand on a drag hover." )]
		[Category("Behavior")]
		public AllowAutoDragExpand AllowAutoDragExpand
		{
			get
			{
				return this.autoDragExpand;
			}
			set
			{
				if (value != this.autoDragExpand )
				{
					this.autoDragExpand = value;

					this.NotifyPropChange( PropertyIds.AllowAutoDragExpand );
                }
			}
		}

		/// <summary>
		/// Returns True if a AllowAutoDragExpand property needs to be serialized. 
		/// This is part of the designer support.
		/// </summary>
		/// <returns>>True if a AllowAutoDragExpand property needs to be serialized.</returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool ShouldSerializeAllowAutoDragExpand()
		{
			return this.autoDragExpand != Infragistics.Win.UltraWinTree.AllowAutoDragExpand.Default;
		}
 
		/// <summary>
		/// Resets the AllowAutoDragExpand to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetAllowAutoDragExpand()
		{
			this.autoDragExpand = Infragistics.Win.UltraWinTree.AllowAutoDragExpand.Default;
		}

		/// <summary>
		/// Gets or sets a value which determines whether node tips will be displayed when
		/// a node's text is not fully visible.
		/// </summary>
		[Description("Gets/sets a value which determines whether node tips will be displayed when a node's text is not fully visible." )]
		[Category("Behavior")]
		public TipStyleNode TipStyleNode
		{
			get
			{
				return this.tipStyleNode;
			}
			set
			{
				if (value != this.tipStyleNode )
				{
					// Validated like BorderStyleNode: an undefined value throws ArgumentException
					// and the old style stays. The check is skipped when the value equals the
					// current one.
					if ( !Enum.IsDefined( typeof( TipStyleNode ), value ) )
						throw new ArgumentException(ResourceStringManager.GetString("LE_ArgumentException_11"));

					this.tipStyleNode = value;

					this.NotifyPropChange( PropertyIds.TipStyleNode );
                }
			}
		}

		/// <summary>
		/// Returns True if a TipStyleNode property needs to be serialized. 
		/// This is part of the designer support.
		/// </summary>
		/// <returns>>True if a TipStyleNode property needs to be serialized.</returns>
		public bool ShouldSerializeTipStyleNode()
		{
			return this.TipStyleNode != 
				Infragistics.Win.UltraWinTree.TipStyleNode.Default;
		}
 
		/// <summary>
		/// Resets the TipStyleNode to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetTipStyleNode()
		{
			this.tipStyleNode = 
				Infragistics.Win.UltraWinTree.TipStyleNode.Default;
		}

		// The actual number of private appearance holders this class uses
		//
		internal int NumOfAppearances
		{
			// Must agree with the array length created by AppearanceHolders, the five
			// AppearanceSlot members and the five apIds entries.
			get { return 5; }
		}

		#region IDeserializationCallback.OnDeserialization

		/// <summary>
		/// Runs once the whole object graph has been deserialized. It hooks each restored holder's
		/// SubObjectPropChanged to this object's handler, so later appearance edits flow through
		/// OnSubObjectPropChanged and raise slot notices. A null array and empty slots are skipped.
		/// </summary>
		void System.Runtime.Serialization.IDeserializationCallback.OnDeserialization(object sender)
		{
			// Appearances
			//
			if (this.appearanceHolders != null)
			{
				foreach (AppearanceHolder appearanceHolder in this.appearanceHolders)
				{
					if (null != appearanceHolder)
					{
						// Hook up the sub object prop changed.
						appearanceHolder.SubObjectPropChanged += base.SubObjectPropChangeHandler;
					}
				}
			}
		}

		#endregion // IDeserializationCallback.OnDeserialization

		/// <summary>
		/// Type converter for Override object.
		/// </summary>
		public sealed class OverrideTypeConverter : ExpandableObjectConverter 
		{
			/// <summary>
			/// Determines whether it can convert.
			/// </summary>
			/// <param name="context">The context.</param>
			/// <param name="destinationType">The type of the destination.</param>
			/// <returns></returns>
			public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) 
			{
				// Reporting support for InstanceDescriptor lets designer code generation ask this
				// converter how to describe an Override. Every other target type falls back to
				// ExpandableObjectConverter, which also supplies the expandable property-grid view
				// that the empty ToString pairs with.
				if (destinationType == typeof( System.ComponentModel.Design.Serialization.InstanceDescriptor ))
					return true;

				return base.CanConvertTo (context, destinationType);
			}
		}

		// Indexes into the appearance holders array
		//
		internal enum AppearanceSlot
		{
			/// <summary>
			/// These values serve as array indexes, as apIds positions and as the text keys written
			/// by GetObjectData, so they must stay 0 to 4 in this order.
			/// </summary>
			Active = 0,
			Expanded = 1,
			HotTracking2 = 2,
			Node = 3,
			Selected = 4,
		}
	}
}
