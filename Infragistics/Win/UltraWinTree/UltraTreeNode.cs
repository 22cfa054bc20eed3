namespace Infragistics.Win.UltraWinTree
{
    using System;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.ComponentModel.Design.Serialization;
    using System.Globalization;
    using System.Reflection;
    using System.Windows.Forms;
    using System.Drawing;
    using System.Drawing.Design;

    using Infragistics.Shared;
    using Infragistics.Shared.Serialization;

	/// <summary>
	/// Represents a node in a treeview control
	/// </summary>
    [ Serializable(), 
      TypeConverter( typeof( UltraTreeNode.UltraTreeNodeTypeConverter ) )
    ]	
	public partial class UltraTreeNode : Infragistics.Shared.KeyedSubObjectBase, System.Runtime.Serialization.ISerializable, 
		                           System.ICloneable, System.IComparable, ISelectableItem, System.Runtime.Serialization.IDeserializationCallback
	{
		#region Fields
		/// <summary>
		/// Default caption. ShouldSerializeText compares the text against it, so a caption equal to
		/// this value is never persisted, and ResetText restores it.
		/// </summary>
		private const string		strBase					= "Node";
		/// <summary>
		/// Holds the child nodes, whatever its name says. It stays null until the Nodes getter
		/// first runs, so code that must not create it (NeedsSerialization, LastVisibleNode,
		/// RightMostPosition, ExpandAll) tests this field directly instead of calling Nodes.
		/// </summary>
		private TreeNodesCollection	columnsCollection		= null;
		/// <summary>
		/// Owning tree, set only through AttachToControl. It is null for a detached node, and in
		/// that case the Resolved properties fall back to their built-in defaults.
		/// </summary>
		private UltraTree			treeControl				= null;
		private string				text					= strBase;
		/// <summary>
		/// Per-node override. The Override getter creates it on first read, so HasOverride tests
		/// this field to find out whether one exists without creating it.
		/// </summary>
		private Override			_override				= null;
		/// <summary>
		/// Cached layout rectangle. UpdateBounds supplies X and Y, and CalcItemSize supplies width
		/// and height. CalcItemSize returns this size unchanged whenever no re-measure is pending.
		/// </summary>
		private Rectangle			bounds					= new Rectangle();
		/// <summary>
		/// Check-box state. For option-button style nodes the CheckedState setter leaves this field
		/// alone and passes the change to the parent collection instead.
		/// </summary>
		private CheckState			checkedState			= CheckState.Unchecked;
		/// <summary>
		/// Identifier taken lazily from the tree's NextHandle counter on first read. It stays zero
		/// while the node has no tree.
		/// </summary>
		private IntPtr				handle					= IntPtr.Zero;
		private int					index					= -1;
		/// <summary>
		/// True from a successful BeginEditInternal until EndEdit or ClearEditing runs.
		/// </summary>
		private bool				editing					= false;
		private bool				selected				= false;
		/// <summary>
		/// Changed only inside SetExpandedInternal, so that every expand or collapse goes through
		/// the Before and After events.
		/// </summary>
		private bool				expanded				= false;

		private bool				visible					= true;
		private UltraTreeNode		parentNode				= null;
		private System.Drawing.Image   image					= null;
		/// <summary>
		/// Set by RetrieveImage. It is true when the resolved appearance image is not an Image
		/// object, and CalcItemSize then takes the image size from the tree's ImageList instead of
		/// from ImageSizeResolved.
		/// </summary>
		private bool				imageFromList			= false;
		/// <summary>
		/// Image height and width recorded by the last measuring pass of CalcItemSize and returned
		/// by ImageSize. Both are zero before the first measurement.
		/// </summary>
		private int					imageHeight;
		private int					imageWidth;
		/// <summary>
		/// Measured text width plus 2 pixels of padding, recorded by CalcItemSize and exposed
		/// through TextWidth.
		/// </summary>
		private int					textWidth;
		private ImagesCollection	leftImages				= null;
		private ImagesCollection	rightImages				= null;
		private VAlign				leftImagesAlignment		= VAlign.Bottom;
		private VAlign				rightImagesAlignment	= VAlign.Bottom;
		/// <summary>
		/// Height produced by the last CalcItemSize call. ItemHeightResolved falls back to it when
		/// no override and no tree supply a height.
		/// </summary>
		private int					itemHeight;
		private Rectangle			textRectangle;
		/// <summary>
		/// Depth below the root collection: 0 for a root node, 1 for its children, and so on. It is
		/// written by ComputeLevel, CopyFrom, ResetLevel and deserialization, but not by the Parent
		/// setter.
		/// </summary>
		private int					level					= 0;
		/// <summary>
		/// Option-button state, kept apart from checkedState. ToggleCheckState flips it without
		/// raising events, and GetObjectData persists it when it is not Unchecked.
		/// </summary>
		private CheckState			optionButtonState		= CheckState.Unchecked;
		/// <summary>
		/// Timer for a delayed label edit. StartEditTimer attaches LabelEditor to its Tick event
		/// with a 400 ms interval, and StopEditTimer detaches it.
		/// </summary>
		private Timer				LabelEditTimer			= null;
		/// <summary>
		/// Gate for the delayed edit, exposed as OKToStartTimer. StartEditTimer and LabelEditor
		/// both do nothing unless it is true, and StopEditTimer always clears it.
		/// </summary>
		private	bool				mouseMoveTimerAvailable = false;
		private	bool				enabled					= true;
		/// <summary>
		/// Arbitrary caller value. It is persisted with SerializeObjectProperty whenever it is not
		/// null.
		/// </summary>
		private object				dataKey					= null;
		/// <summary>
		/// While true, HasExpansionIndicator stops reporting an indicator in CheckOnExpand mode.
		/// SetExpandedInternal sets it when an expand or collapse finds the node still childless.
		/// </summary>
		private bool				forceSupofExpInd		= false;
		/// <summary>
		/// Pending re-measure flag shared by the setters and the layout code. Changes to text,
		/// images, appearance, selection and expansion set it. CalcItemSize measures only while it
		/// is set, and UpdateBounds clears it once the bounds are rebuilt.
		/// </summary>
		private bool				_recalcsize				= false;

		internal static readonly int ExpansionIndicatorSize	= 9;
		/// <summary>
		/// Width in pixels of the check-box or option-button glyph. CalcItemSize adds it, plus a
		/// 3-pixel gap, whenever the node shows or reserves a check box.
		/// </summary>
		internal static readonly int CheckBoxSize			= 13;
		
		#endregion Fields

		// Used for deserialization purposes.
		internal void AttachToControl( UltraTree tree, UltraTreeNode parentNode )
		{
			// The tree and parent are stored first. When a tree is given, PrimaryCollection is
			// pointed at the tree's root Nodes, and the tree is pushed into an existing child
			// collection and override. With a null tree only the tree and parent fields change.
			this.treeControl = tree;
			this.Parent = parentNode;

            if (this.treeControl != null)
            {
                // PrimaryCollection is the tree's root collection for every node here, even for
                // nested nodes whose siblings live in a parent's collection.
                this.PrimaryCollection = this.treeControl.Nodes;

                // Only an existing, non-empty child collection is bound to the tree here. A
                // missing one is left for the Nodes getter, which creates new collections bound to
                // the current Control.
                if (this.columnsCollection != null && this.columnsCollection.Count > 0)
                    this.columnsCollection.InitializeControl(tree, this);

                // HasOverride is tested so that attaching does not create an empty Override just
                // to give it an owner.
                if (this.HasOverride)
                    this._override.SetOwnerTree(tree);
            }
		}

		/// <summary>
		/// Compares by caption using string.CompareTo, which is culture-sensitive. Passing null or
		/// an object that is not a node throws, from the dereference or from the cast.
		/// </summary>
		int IComparable.CompareTo(object obj)
		{
			return this.text.CompareTo( ( ( UltraTreeNode ) obj ).text );
		}

		void System.Runtime.Serialization.ISerializable.GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			// A fixed assembly name is written into the info so that the stream names that
			// assembly rather than the full identity of the defining one.
			info.AssemblyName = "Infragistics.Win.UltraWinTree";
			
			// Every entry below is written only when it differs from its default. A reader must
			// therefore treat any missing entry as that property's default value.
			if (this.ShouldSerializeCheckedState())
				Utils.SerializeProperty(info, "CheckedState", this.CheckedState);

            if ( this.ShouldSerializeEnabled( ) )
				Utils.SerializeProperty( info, "Enabled", this.Enabled );

			if (this.ShouldSerializeLeftImages())
				Utils.SerializeProperty(info, "LeftImages", this.LeftImages);

			if (this.ShouldSerializeLeftImagesAlignment())
				Utils.SerializeProperty(info, "LeftImagesAlignment", this.LeftImagesAlignment);

			if (this.ShouldSerializeRightImages())
				Utils.SerializeProperty(info, "RightImages", this.RightImages);

			if (this.ShouldSerializeRightImagesAlignment())
				Utils.SerializeProperty(info, "RightImagesAlignment", this.RightImagesAlignment);

			// The whole child collection is written as a single entry, so nested nodes travel
			// inside their parent's entry rather than as separate items.
			if (this.ShouldSerializeNodes())
				Utils.SerializeProperty(info, "Nodes", this.Nodes);

			if (this.ShouldSerializeKey())
				Utils.SerializeProperty(info, "Key", this.Key);
	            			
			if (this.ShouldSerializeOverride())
				Utils.SerializeProperty(info, "Override", this.Override);

			if (this.ShouldSerializeTag())
				this.SerializeTag(info);

			if (this.ShouldSerializeDataKey() )
				Utils.SerializeObjectProperty( info, "DataKey", this.DataKey );

			if (this.ShouldSerializeText())
				Utils.SerializeProperty(info, "Text", this.Text);

			// Level is stored directly, so a deserialized node keeps its depth even before any
			// parent relationship is restored.
			if ( this.ShouldSerializeLevel( ) )
				Utils.SerializeProperty( info, "Level", this.Level );
			
			// Expanded is written only when true, and Visible further down only when false. Each
			// matches the default of its field.
			if ( this.Expanded )
				Utils.SerializeProperty( info, "Expanded", this.Expanded );

			if ( this.forceSupofExpInd )
				Utils.SerializeProperty( info, "ForceSuppressionOfExpansionIndicator", this.forceSupofExpInd );

			// The option-button state is written whenever it differs from Unchecked, independently
			// of CheckedState.
			if ( CheckState.Unchecked != this.OptionButtonCheckState )
				Utils.SerializeProperty( info, "OptionButtonCheckState", this.OptionButtonCheckState );

			if ( !this.Visible )
				Utils.SerializeProperty( info, "Visible", this.Visible );
		}

		// Does not call the Nodes property so that the child nodes collection isn't
		// created just by checking whether it needs to be serialized.
		internal bool NeedsSerialization()
		{
			// Reports whether any persisted property is non-default. The set tested here is not
			// identical to the one GetObjectData writes: Selected is included, while Expanded,
			// Visible and the option state are not.
			return this.ShouldSerializeKey()  ||
				this.ShouldSerializeText() ||
				this.ShouldSerializeNodes() ||
				this.ShouldSerializeCheckedState() ||
				this.ShouldSerializeEnabled() ||
				this.ShouldSerializeSelected() ||
				this.ShouldSerializeTag() ||
				this.ShouldSerializeDataKey() ||
				this.ShouldSerializeLeftImages() ||
				this.ShouldSerializeRightImages() ||
				this.ShouldSerializeOverride() ||
				this.ShouldSerializeLevel() ||
				this.ShouldSerializeLeftImagesAlignment() ||
				this.ShouldSerializeRightImagesAlignment( );
		}

		private bool ShouldSerializeText()
		{
			// If Text is null, Equals returns false, so a null caption counts as non-default and
			// is persisted.
			return !UltraTreeNode.strBase.Equals(this.Text);
		}

        private void ResetText()
        {
            // Writes the field directly, so none of the Text setter's side effects run: no
            // re-sort, no re-measure flag and no active-node text event. Only the notification is
            // raised.
            this.text = UltraTreeNode.strBase;
            this.NotifyPropChange( PropertyIds.Text );
        }

        /// <summary>
        /// Returns the text of the node.
        /// </summary>
        /// <returns>The node's Text.</returns>
        public override string ToString()
        {
            return this.Text;
        }

        private bool ShouldSerializeNodes()
        {
            // Tests the field rather than Nodes, so asking whether to persist children never
            // creates an empty collection.
            return ( null != this.columnsCollection && this.columnsCollection.Count > 0 );
        }

        private void ResetNodes()
        {
            // Discards the whole child collection. The next read of Nodes creates a fresh, empty
            // one.
            this.columnsCollection = null;
            this.NotifyPropChange( PropertyIds.Nodes );
        }

        internal void ResetAll()
		{
			// Restores every persisted property to its default. Only text, child nodes and data
			// key raise notifications here, the override is reset in place, and the remaining
			// resets write fields quietly.
			this.ResetText( );
			this.ResetCheckedState( );
			this.ResetEnabled( );
			this.ResetSelected( );
			this.ResetTag( );
			this.ResetDataKey( );
			this.ResetLeftImages( );
			this.ResetLeftImagesAlignment();
			this.ResetRightImages( );
			this.ResetRightImagesAlignment();
			this.ResetNodes( );
			this.ResetOverride( );
			this.ResetKey( );
			this.ResetLevel();
		}

		/// <summary>
		/// Called before object is disposed.
		/// </summary>
		protected override void OnDispose()
		{
			// The handler is removed before disposing, so the collection's events raised during
			// disposal no longer reach this node. Setting the field to null means a later Nodes
			// read would build a new collection.
			if ( null != this.columnsCollection )
			{
				this.columnsCollection.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

				this.columnsCollection.Dispose( );
				this.columnsCollection = null;
			}
		}

		/// <summary>
		/// Returns the ordinal position of the node in its nodes collection
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false),
      Description("Returns the ordinal position of the node in its nodes collection")
    ]
		public int Index
		{
			get
			{
				// Position in the parent's collection, or in the tree's root collection for a root
				// node. A node with neither parent nor tree reports 0. IndexOf scans the siblings,
				// so each read costs time in proportion to the sibling count.
				if ( this.Parent != null )
					return this.Parent.Nodes.IndexOf( this );
				else if( this.Control != null )
					return this.Control.Nodes.IndexOf( (UltraTreeNode)this);
				else 
					return 0;
			}
		}

		/// <summary>
		/// Returns the node's collection of child nodes.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
      Browsable(false), 
      Category("Data"),
      Description("Returns the node's collection of child nodes.")
    ]
		public TreeNodesCollection Nodes
		{
			get
			{
				// Creates the child collection on first access, bound to the current Control and
				// to this node as parent. It subscribes exactly once here, so child changes bubble
				// up through OnSubObjectPropChanged.
				if ( null == this.columnsCollection )
				{
					this.columnsCollection = new TreeNodesCollection( this.Control, this );
					this.columnsCollection.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Force sync with the tree when the parent node has changed through
				// other than the Parent property, e.g. when the node was removed/added
				// through the parent's nodes collection.
				if ( null !=  this.Parent && this.treeControl != this.Parent.Control )
					this.AttachToControl( this.Parent.Control, this.Parent );

				return this.columnsCollection;
			}
		}

        /// <summary>
        /// Called when a property of a sub object changes.
        /// </summary>
        /// <param name="propChangeInfo">Information about the property change.</param>
        protected override void OnSubObjectPropChanged(Infragistics.Shared.PropChangeInfo propChangeInfo)
		{
			// Any change from the child collection is re-raised as a Nodes change, with the
			// original info chained. Reading Nodes here creates the collection if it did not exist
			// yet.
			if ( propChangeInfo.Source == this.Nodes )
				this.NotifyPropChange( PropertyIds.Nodes, propChangeInfo );
			else if ( propChangeInfo.PropId is PropertyIds )
			{
				// Only changes whose id is a PropertyIds value are handled. Any other change from
				// the override or the image collections is not passed on.
				PropertyIds propId = (PropertyIds)propChangeInfo.PropId;

				// A change coming from the node's own override. It triggers sorting and size
				// invalidation, and it is always re-raised as an Override change, whether or not
				// it affects size.
				if ( this.HasOverride && propChangeInfo.Source == this.Override )
				{
					// Re-order the child nodes if the sort changed.
					if (propId == PropertyIds.Sort)
						this.columnsCollection.EnsureSortProcessed();

					// If a size related override property changes, then set to recalc the sizes.
					//
					if ( propId == PropertyIds.ImageSize || propId == PropertyIds.ItemHeight ||
						propId == PropertyIds.ReserveCheckBoxSpace || propId == PropertyIds.ReserveImageSpace ||
						propId == PropertyIds.NodeStyle 
						|| propId == PropertyIds.NodeAppearance || propId == PropertyIds.SelectedNodeAppearance 
						|| propId == PropertyIds.ExpandedNodeAppearance || propId == PropertyIds.HotTrackingNodeAppearance
						|| propId == PropertyIds.ActiveNodeAppearance )
					{
						this._recalcsize = true;
					}

					// Re-raised even for override properties that do not affect layout, so
					// listeners see every override edit.
					this.NotifyPropChange( PropertyIds.Override, propChangeInfo );
				}
				// If the images or the text change, we have to re-calc. size and reposition
				// the node.
				//
				else if ( propId == PropertyIds.LeftImages
					|| propId == PropertyIds.RightImages
					|| propId == PropertyIds.Text )
				{
					this._recalcsize = true;
					this.NotifyPropChange( propId, propChangeInfo );
				}
			}
		}
		
		
		/// <summary>
		/// Returns the control that the node is owned by (read-only).
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns the control that the node is owned by (read-only).")
    ]
		public UltraTree Control
		{
			get
			{
				return this.treeControl;
			}
		}

		/// <summary>
		/// Gets/sets the caption text for this node.
		/// </summary>
        [ Category("Data"),
      Description("Gets/sets the caption text for this node."),
      Localizable(true)
    ]        
        public string Text
		{
			get
			{
				return this.text;
			}
			set
			{
				// The setter has no equality check, so assigning the current text still notifies,
				// re-sorts the siblings and marks the node for re-measure. The order is store,
				// notify, raise the active-node event, sort, flag, then FitColumns.
				this.text = value;
				this.NotifyPropChange( PropertyIds.Text );
                // Only the active node raises the tree's active-node text event.
                if ( null != this.Control && this.IsActive )
					this.Control.RaiseActiveNodeTextChange( );
				// Reorder siblings due to text change
				//
				if ( null !=  this.parentNode )
					this.Parent.Nodes.EnsureSortProcessed( );
				else if ( null != this.Control )
					this.Control.Nodes.EnsureSortProcessed( );

				// Set the flag so the size of the node gets recalculated.
				//
				this._recalcsize = true;
				// Re-lays out immediately only when the horizontal scrollbar is shown. Otherwise
				// the new size waits for the next layout pass, which reads the flag set just
				// above.
				this.FitColumns();
			}
		}

		private void FitColumns()
		{
			if ( null == this.Control)
				return;

			// Re-measures at the current location first and refreshes the scrollbar metrics
			// afterwards, so the metrics update follows the updated bounds.
			if ( Control.IsHorizontalScrollShown )
			{
				this._recalcsize = true;
				this.UpdateBounds( this.Bounds.Left, this.Bounds.Top );
				this.Control.ScrollbarControl._setmetrics();
			}
		}

		/// <summary>
		/// Returns the cached bounding rectangle of the node.
		/// </summary>
		[ Category("Appearance"),
          Description("Returns the bounding rectangle of the node.")
        ]
		public Rectangle Bounds
		{
			get
			{
				// Rectangle is a struct, so callers receive a copy and cannot move the node
				// through it. Only UpdateBounds and CopyFrom change the stored value.
				return this.bounds;
			}
		}
	
		/// <summary>
		/// Places the node at the given point and then sizes it. Example: with a re-measure
		/// pending, CalcItemSize measures 172×18, the width becomes 172, and the height becomes
		/// ItemHeightResolved, which may be an override's 24 or, failing that, the measured 18.
		/// With nothing pending, the cached size is written back unchanged.
		/// </summary>
		internal void UpdateBounds( int left, int top )
		{
			// Set the node location
			//
			this.bounds.Y = top;
			this.bounds.X = left;
                
			// Get the node Width
			//
			int itemHeight;
			int itemWidth;
			this.CalcItemSize( out itemHeight, out itemWidth );
			this.bounds.Width = itemWidth;

            // Stored before ItemHeightResolved is read below, so the last fallback of that
            // property is the measurement just taken. When nothing was pending, this simply
            // receives the previous bounds height.
            this.itemHeight = itemHeight;

			if ( _recalcsize )
			{
				// The explicit or tree-wide item height wins over the measured one, but only on a
				// re-measure pass. Between re-measures the height stays whatever was last set.
				this.bounds.Height = this.ItemHeightResolved;
				// The flag is cleared only here and through the RecalcSize setter. Calling
				// CalcItemSize on its own, as RightMostPosition does, leaves it set, so the node
				// is measured again until UpdateBounds runs.
				this._recalcsize = false;
			}
			else
			{
				this.bounds.Height = itemHeight;
			}
		}

		/// <summary>
		/// Returns the resolved value of the node's ItemHeight property
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns the resolved value of the node's ItemHeight property")
    ]
		public int ItemHeightResolved
		{
			// The first level that holds an explicit ItemHeight wins: node override, then
			// collection override, then level override. After those comes the tree's resolved
			// value, where -1 means unset. Example: no overrides and a tree value of -1 give the
			// height from the last measurement.
			get
			{
				if ( this.HasOverride && this.Override.ShouldSerializeItemHeight( ) )
					return this.Override.ItemHeight;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeItemHeight( ) )
					return ovrd.ItemHeight;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level  ].ShouldSerializeItemHeight( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].ItemHeight;

				int temp = -1;
				if ( null != this.Control )
					temp = this.Control.ItemHeightResolved;
				
				if ( -1 == temp )
					temp = this.itemHeight;

				return temp;
			}
		}

        /// <summary>
        /// Calculates the height and width of the node.
        /// </summary>
        /// <param name="height">Receives the height of the node.</param>
        /// <param name="width">Receives the width of the node.</param>
        public void CalcItemSize(out int height, out int width)
		{
			// Shortcut path. With no pending re-measure, or no tree to draw on, the cached bounds
			// size is returned. A new detached node therefore reports 0×0.
			if ( !_recalcsize || null == this.Control )
			{
				height	= this.bounds.Height;
				width	= this.bounds.Width;
				return;
			}

			// Measuring needs a Graphics object from the tree's window. It is disposed as soon as
			// the text has been measured.
			System.Drawing.Graphics g = this.Control.CreateGraphics();

			AppearanceData appData = new AppearanceData();
			// Only font properties are requested, so the resolve picks up the font that the node's
			// current state (hot, active, selected or expanded) would draw with.
			AppearancePropFlags	requestedProps = Infragistics.Win.AppearancePropFlags.FontData | 
				Infragistics.Win.AppearancePropFlags.FontName | 
				Infragistics.Win.AppearancePropFlags.FontSize | 
				Infragistics.Win.AppearancePropFlags.FontBold | 
				Infragistics.Win.AppearancePropFlags.FontItalic;
			this.ResolveAppearance( ref appData, ref requestedProps );	

			Font font = Control.Font;
			Font tempFont = null;
			// A font built from appearance data is derived from the control's font. This method
			// owns that new font and disposes it, while the control's own font is left alone.
			if ( appData.HasFontData )
			{
				tempFont = appData.CreateFont( font );
                if ( null != tempFont )
                    font = tempFont;
			}

			// A null or empty caption is given a fixed 4×16 size, so a blank node still has width
			// and height for the steps below.
			SizeF sizeText = g.MeasureString( this.Text, font );
			if( this.Text == null || (this.Text != null && this.Text.Length == 0))
				sizeText = new Size( 4, 16 );

			// The Graphics object is released before the arithmetic below, which needs no drawing
			// surface.
			g.Dispose( );

			// Dispose the font
			//
			if ( null != tempFont )
				tempFont.Dispose( );

			// Truncates the measurement and adds 2 pixels to each side. Example: 80.6×15.2 becomes
			// a text width of 82 and a height of 17. This text width is what TextWidth returns.
			this.textWidth = (int)sizeText.Width + 2;
			width = this.textWidth;
			height = (int)sizeText.Height + 2;

			this.imageHeight = 0;
			this.imageWidth = 0;
			// The non-short-circuit | evaluates all three resolutions. Any one of them adds the
			// 13-pixel glyph plus a 3-pixel gap, for example 82 + 16 = 98.
			if ( this.IsStyleCheckBox | this.ReserveCheckBoxSpaceResolved | this.IsStyleOptionButton )
				width += (UltraTreeNode.CheckBoxSize + 3);

			// An image from the image list takes its size from the list. Otherwise
			// ImageSizeResolved decides. imageFromList here still holds the value from the most
			// recent earlier RetrieveImage call.
			if ( null != this.Control.ImageList && this.imageFromList )
			{
				this.imageHeight = this.Control.ImageList.ImageSize.Height;
				this.imageWidth =  this.Control.ImageList.ImageSize.Width;
			}
			else
			{
				this.imageHeight = this.ImageSizeResolved.Height;
				this.imageWidth = this.ImageSizeResolved.Width;
			}
			
			// The 3-pixel gap is added even when the image width is 0. Example: 98 + 16 + 3 = 117
			// with a 16-pixel image.
			width += ( this.imageWidth + 3 );
			
			// The row height is the taller of the padded text and the image, for example max(17,
			// 16) = 17.
			if ( this.imageHeight > height )
				height = this.imageHeight;

			// Each side image adds the tree's per-image width plus ImagePadding, and the height
			// grows only if the tree's image height is taller. Example: two images 16 wide with
			// padding 2 add 36, giving 153. Reading LeftImages here creates the collection if
			// needed.
			if( this.LeftImages != null && this.LeftImages.Count > 0 )
			{
				if ( this.Control.LeftImagesSize.Height > height )
					height = this.Control.LeftImagesSize.Height;
				width += (this.Control.LeftImagesSize.Width + this.Control.ImagePadding) * this.LeftImages.Count;
			}

			if( this.RightImages != null && this.RightImages.Count > 0 )
			{
				if ( this.Control.RightImagesSize.Height > height )
					height = this.Control.RightImagesSize.Height;
				width += (this.Control.RightImagesSize.Width + this.Control.ImagePadding) * this.RightImages.Count;
			}
			
			// Odd heights are rounded up to even, for example 17 becomes 18.
			if ( height % 2 > 0 )
				height = height + 1;

			// The tree's Indent is added for every child node, and for root nodes only when root
			// indenting is on. Example: Indent 19 turns 153 into a final width of 172.
			if ( this.IsRootLevelNode == false || this.Control.ShouldIndentRootLevel == true )
			{
				width += this.Control.Indent;
			}
		}

		/// <summary>
		/// Returns the resolved value of the override's ReserveCheckBoxSpace property.
		/// </summary>
        [ Category("Data"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the resolved value of the override's ReserveCheckBoxSpace property.")
    ]
		public bool ReserveCheckBoxSpaceResolved
		{
			get
			{
				// Each layer is consulted only when its ShouldSerialize method reports an explicit
				// value. At any layer, a DefaultableBoolean other than True counts as false. The
				// tree's resolved value comes last, and a detached node gets false.
				if ( this.HasOverride && this.Override.ShouldSerializeReserveCheckBoxSpace( ) )
					return DefaultableBoolean.True == this.Override.ReserveCheckBoxSpace ? true : false;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeReserveCheckBoxSpace( ) )
					return DefaultableBoolean.True == ovrd.ReserveCheckBoxSpace ? true : false;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeReserveCheckBoxSpace( ) )
					return DefaultableBoolean.True == this.Control.NodeLevelOverrides[ this.Level ].ReserveCheckBoxSpace ? true : false;

				if ( null != this.Control )
					return this.Control.ReserveCheckBoxSpaceResolved;

				return false;
			}
		}

		/// <summary>
		/// Returns the resolved value of the override's ReserveImageSpace property.
		/// </summary>
        [ Category("Data"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the resolved value of the override's ReserveImageSpace property.")
    ]
		public bool ReserveImageSpaceResolved
		{
			get
			{
				// Same chain as ReserveCheckBoxSpaceResolved. ImageSizeResolved reads it to keep a
				// 16×16 slot when the node has no image.
				if ( this.HasOverride && this.Override.ShouldSerializeReserveImageSpace( ) )
					return DefaultableBoolean.True == this.Override.ReserveImageSpace ? true : false;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeReserveImageSpace( ) )
					return DefaultableBoolean.True == ovrd.ReserveImageSpace ? true : false;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeReserveImageSpace( ) )
					return DefaultableBoolean.True == this.Control.NodeLevelOverrides[ this.Level ].ReserveImageSpace ? true : false;

				if ( null != this.Control )
					return this.Control.ReserveImageSpaceResolved;

				return false;
			}
		}

		/// <summary>
		/// Returns a string describing the path from the root node to the current node.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns a string describing the path from the root node to the current node.")
    ]
        public string FullPath
		{
			get
			{
				return this.BuildFullPath();
			}
		}

        /// <summary>
		/// Returns the handle of a node.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns the handle of a node.")
    ]
		public IntPtr Handle
		{
			get
			{
				// Assigned on the first read once the node has a tree. A read while the node is
				// detached returns zero, and the node gets a number on a later read.
				if( this.handle == IntPtr.Zero && this.treeControl != null )
				{
					this.handle = new IntPtr( this.treeControl.NextHandle );
				}

				return this.handle;
			}
		}

        /// <summary>
		/// Returns whether the node is currently in LabelEdit mode.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns whether the node is currently in LabelEdit mode.")
    ]
		public bool IsEditing
		{
			get
			{
				return this.editing;
			}
		}

		/// <summary>
		/// Gets/sets a value indicating whether the node is currently expanded.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false) 
    ]
		public bool Expanded
		{
			get
			{
				return this.expanded;
			}
			set
			{
				// The setter filters out no-op assignments. SetExpandedInternal repeats the check
				// for internal callers that skip the property.
				if ( value != this.expanded )
					this.SetExpandedInternal( value );
			}
		}

		/// <summary>
		/// Method used internally to set Expanded property
		/// </summary>
		/// <param name="bExpand"></param>
		internal void SetExpandedInternal( bool bExpand )
		{
			// Order of steps: raise Before, which may cancel; change state; invalidate appearance
			// and size; apply the CheckOnExpand correction; notify; sort the children; raise
			// After. Events are raised on treeControl directly, so this requires an owning tree.
			if ( expanded == bExpand )
				return;

			// The child count is taken before the Before event, so the CheckOnExpand test below
			// can tell whether a handler added children during that event. Reading Nodes here
			// creates the collection.
			int originalCount = this.Nodes.Count;

            CancelableNodeEventArgs e = new CancelableNodeEventArgs( this );
            if ( bExpand )
                this.treeControl.RaiseTreeEvent( TreeEventIds.BeforeExpand, e );
            else
                this.treeControl.RaiseTreeEvent( TreeEventIds.BeforeCollapse, e );

            // Validation.
            if ( e.Cancel )
                return;

			expanded = bExpand;
			
            // When any override layer defines an expanded appearance, the change of state can
            // alter the font or padding, so the node is re-measured and the tree's child elements
            // are marked dirty.
            if ( this.HasExpandedNodeAppearance )
            {
                this.RecalcSize = true;

                if ( null != this.Control )
                    this.Control.UIElement.DirtyChildElements( );
            }

            // In CheckOnExpand mode, a node that had no children before the event and still has
            // none afterwards is snapped back to collapsed, and its indicator is suppressed.
            // Example: a BeforeExpand handler that adds 3 children leaves the count at 3, so the
            // node stays expanded. A collapse of an empty node also lands here.
            if ( this.ShowExpansionIndicatorResolved == ShowExpansionIndicator.CheckOnExpand
                && 0 == originalCount && 0 == this.Nodes.Count )
            {
                this.expanded = false;
                this.forceSupofExpInd = true;
                this.Control.UIElement.DirtyChildElements( );
            }
            else
                this.forceSupofExpInd = false;

			// Also forces a re-measure when the tree's own override defines an expanded
			// appearance.
			if ( this.treeControl.HasOverride && 
				   this.treeControl.Override.HasExpandedNodeAppearance )
			{
				this._recalcsize = true;
			}

			// Notifies after the final state is known, which may be the reverted, collapsed state.
			this.NotifyPropChange( PropertyIds.IsExpanded );

            // Sorting of the children is applied only at the moment they become visible through an
            // expand.
            if ( bExpand && null != this.columnsCollection )
				this.columnsCollection.EnsureSortProcessed( );
            
            // After events fire even when the CheckOnExpand rule reverted the expand. Handlers
            // should read Expanded rather than assume that the requested state took effect.
            NodeEventArgs newEvent = new NodeEventArgs( this );
            if ( bExpand )
                this.treeControl.RaiseTreeEvent( TreeEventIds.AfterExpand, newEvent );
            else
                this.treeControl.RaiseTreeEvent( TreeEventIds.AfterCollapse, newEvent );
		}

		/// <summary>
		/// Returns whether the node is the currently active node.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns whether the node is the currently active node.")
    ]
		public bool IsActive
		{
			get
			{
				if ( this.Control != null && this.Control.ActiveNode == this )
					return true;

				return false;
			}
		}

		/// <summary>
		/// Returns whether the node is the current HotTrackingNode
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns whether the node is the current HotTrackingNode")
    ]
		public bool IsHotTracking	
		{
			get
			{
				// Hot tracking is reported as off while the tree is dragging, so a hovered node
				// keeps its normal look during a drag.
				if ( this.Control != null && 
					this.Control.HotTrackingNode == this && 
					!this.Control.isDragging )
					return true;

				return false;
			}
		}

		/// <summary>
		/// Gets/sets whether the node is visible.
		/// </summary>
        [ Category("Appearance"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Gets/sets whether the node is visible.")
    ]
		public bool Visible
		{
			get
			{
				return this.visible;
			}
			set
			{
				// When a change hides the active node, activation moves to the next visible node,
				// or to the previous one if there is no next. If neither exists, SetActiveNode
				// receives null. The check runs before the visible-nodes list is rebuilt.
				if ( value != this.visible )
				{
                    this.visible = value;

					if ( null != this.Control && this.Control.ActiveNode == this )
					{
						UltraTreeNode nextNode = this.NextVisibleNode;
						if ( null == nextNode )
							nextNode = this.PrevVisibleNode;
						this.Control.SetActiveNode( nextNode );
					}

					// Notify the control that the visibility of the node changed.
					//
                    this.NotifyPropChange( PropertyIds.Visible, null );
				}
			}
		}

		/// <summary>
		/// Returns whether any part of the node is currently visible.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns whether any part of the node is currently visible.")
    ]
		public bool IsInView
		{
			get
			{
				// Needs a tree, a client-area element and the visible flag. The test is vertical
				// only, and it needs the node's full height inside the client area, so a node cut
				// off at the top or bottom returns false.
				if ( this.Control == null )
					return false;

				NodeClientAreaUIElement clientArea = this.Control.UIElement.GetDescendant( typeof( NodeClientAreaUIElement ) ) as NodeClientAreaUIElement;

				if ( clientArea == null )
					return false;

				if ( !this.visible )
				    return false;

				if ( this.bounds.Top < clientArea.RectInsideBorders.Top || this.bounds.Bottom > clientArea.RectInsideBorders.Bottom )
					return false;

				return true;		
			}
		}

		/// <summary>
		/// Copies through the public setters where they exist, so Text, CheckedState, Key, Enabled
		/// and DataKey raise their normal notifications and events on this node. An attached node's
		/// Key also goes through the tree's key validation and registration.
		/// </summary>
		internal void CopyFrom( UltraTreeNode source )
		{
			this.bounds = source.Bounds;

			this.CheckedState = source.CheckedState;
			this.Enabled =		source.Enabled;

			this.Key = source.Key;
			this.Tag = source.Tag;

			this.DataKey = source.DataKey;
			
			this.Text = source.Text;

			// Reading LeftImages and RightImages on the source creates empty collections there
			// when it had none.
			if ( source.LeftImages.Count > 0 )
				this.LeftImages.CopyFrom(source.LeftImages);
			this.LeftImagesAlignment = source.LeftImagesAlignment;

			if ( source.RightImages.Count > 0 )
				this.RightImages.CopyFrom(source.RightImages);
			this.RightImagesAlignment = source.RightImagesAlignment;

			// Level is copied as a raw value rather than computed, so a copy placed elsewhere
			// keeps the source's depth until ComputeLevel runs.
			this.level = source.Level;

			if ( source.HasOverride )
				this.Override.CopyFrom(source.Override);

			// Visible and the option state are written to the fields directly. This skips the
			// active-node hand-off and the notification that the setters would perform.
			this.visible = source.Visible;

			this.optionButtonState = source.OptionButtonCheckState;

			// Children are copied only when the source has any. Reading source.Nodes creates the
			// source's collection if it was missing.
			if ( source.Nodes.Count > 0 )
				this.Nodes.InitFrom( source.Nodes );
		}

		/// <summary>
		/// Returns the next visible node.
		/// </summary>
        [ Category("Data"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the next visible node.")
    ]
		public UltraTreeNode	NextVisibleNode
		{
			get
			{
                // Passing true returns the next entry whether or not it is enabled.
                return this.FindNextVisibleNode( true );
			}
		}

		/// <summary>
		/// Gets/sets the node's parent node.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Gets/sets the node's parent node.")
    ]
		public UltraTreeNode	Parent
		{
			get
			{
				return this.parentNode;
			}
			set
			{
				// Only the field is assigned. Level, the owning tree and the collections are not
				// updated, so whoever moves a node must also call ComputeLevel and
				// AttachToControl.
				this.parentNode = value;
			}
		}

		/// <summary>
		/// Returns the nodes collection to which the node belongs.
		/// </summary>
        [ Category("Data"),
      Browsable(false), 
      Description("Gets/sets the nodes collection to which the node belongs.")
    ]
		public TreeNodesCollection	ParentNodesCollection
		{
			get
			{
				// Returns the collection that contains this node. It is null for a root node that
				// has no tree.
				if ( null != this.parentNode )
					return this.parentNode.Nodes;
				else if ( null != this.Control )
					return this.Control.Nodes;

				return null;
			}
		}

		/// <summary>
		/// Returns the previous visible node.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Gets/sets the previous visible node.")
    ]
		public UltraTreeNode	PrevVisibleNode
		{
			get
			{
                return this.FindPrevVisibleNode( true );
			}
		}

		/// <summary>
		/// Gets/sets the node's Override object, which is used to provide properties that can be overridden at different levels.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 
      Category("Data"),
      Description("Gets/sets the node's Override object, which is used to provide properties that can be overridden at different levels.")
    ]
		public Override Override
		{
			get 
			{ 
				// Any read creates the override, even one made just to inspect a property. The new
				// override is bound to the Control at that moment, which may be null;
				// AttachToControl later calls SetOwnerTree. Use HasOverride to test for one
				// without creating it.
				if ( this._override == null )
				{
					this._override = new Override( this.Control );
					this._override.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this._override; 
			}
			set
			{
				// Moves the handler subscription from the old override to the new one, so only the
				// current override reports into this node. Assigning null leaves the node without
				// an override until the next read creates one.
				if ( value != this._override )
				{
					if ( this._override != null )
						this._override.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                    
					this._override = value;
                    
					if ( this._override != null )
						this._override.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					this.NotifyPropChange( PropertyIds.Override );
				}
			}
		}

		/// <summary>
		/// Returns true if an Override object has been created.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns true if an Override object has been created.")
    ]
		public bool HasOverride
		{
			get 
			{ 
				if ( null != this._override )
					return true;
				else
					return false; 
			}
		}		

		/// <summary>
		/// Returns whether the Override property should be persisted.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeOverride()
		{
			// The override is persisted only when it exists and holds non-default settings.
			return this.HasOverride && this._override.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the override to its default properties.
		/// </summary>
        [ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetOverride()
		{
			// Clears the settings of the same override object. The object and its handler
			// subscription stay in place.
			if ( this.HasOverride )
				this._override.Reset( );
		}

		/// <summary>
		/// Builds the path by prepending each ancestor's caption and a separator, walking upward
		/// from the parent. It uses the tree's PathSeparator, or a backslash when detached.
		/// Example: root "A", child "B" and this node "C" give "A\B\C" with a backslash separator.
		/// A root node returns just its own text.
		/// </summary>
		internal string BuildFullPath()
		{
			string parentPath = "";

			for(UltraTreeNode temp = this.Parent; temp != null; temp = temp.Parent)
			{
				if ( null != this.Control )
					parentPath = temp.Text + this.Control.PathSeparator + parentPath;
				else
					parentPath = temp.Text + @"\" + parentPath;
			}

			parentPath += this.Text;
			return parentPath;
		}

        // A disabled node is not returned unless bIgnoreDisabled is true.
        //
        internal UltraTreeNode FindNextVisibleNode( bool bIgnoreDisabled )
        {
            // Works on the tree's flattened visibleNodes list and needs a tree. If this node is
            // not in the list, IndexOf gives -1 and the scan starts at the first entry.
            int index = this.Control.visibleNodes.IndexOf( this );
			int count = this.Control.visibleNodes.Count-1;

			UltraTreeNode node = this;

			for(int i=index+1; i<=count; i++)
			{
				node = (UltraTreeNode) this.Control.visibleNodes[i];
				// Example: for the entries A, this, B (disabled), C, passing true returns B and
				// passing false skips B and returns C.
				if ( bIgnoreDisabled || node.EnabledResolved )
					return node;
			}
			return null;
        }

        // A disabled node is not returned unless bIgnoreDisabled is true.
        //
        internal UltraTreeNode FindPrevVisibleNode( bool bIgnoreDisabled )
        {
            // Backward mirror of FindNextVisibleNode. If this node is not in the list, the loop
            // starts at -2, never runs, and the method returns null.
            int index = this.Control.visibleNodes.IndexOf( this );
			UltraTreeNode node = this;
			for(int i=index-1; i>=0; i--)
			{
				node = (UltraTreeNode) this.Control.visibleNodes[i];
				if ( bIgnoreDisabled || node.EnabledResolved )
					return node;
			}
			return null;
        }

        internal UltraTreeNode LastVisibleNode
        {
            get
            {
                // Descends through the last visible child of each expanded level. Example: an
                // expanded node whose last visible child X is itself expanded with a last visible
                // child Y returns Y. A collapsed node, a childless node, or one whose children are
                // all hidden returns itself.
                UltraTreeNode node = this;
                if ( null != this.columnsCollection && this.columnsCollection.Count > 0 && node.Expanded )
                {
                    for(int i=this.columnsCollection.Count-1; i>=0; i--)
                    {
                        if ( this.columnsCollection[i].Visible )
                        {
                            node = this.columnsCollection[i];
                            node = node.LastVisibleNode;
                            break;
                        }
                    }
                }

                return node;
            }
        }

		/// <summary>
		/// Returns the resolved appearance of the node.
		/// </summary>
		/// <param name="appData">The appearance data to be used.</param>
		/// <param name="requestedProps">Flags indicating which properties are reuqested.</param>
		public void ResolveAppearance(ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps )
		{
			// start with the hottracking
			if (this.IsHotTracking)
				this.ApplyHotTrackingAppearance (ref appData, ref requestedProps);
			
			// next the active node appearance
			if (this.IsActive)
				this.ApplyActiveNodeAppearance (ref appData, ref requestedProps);

			// next the selected appearance
			if (this.Selected)
			{
				// Selected colors apply only while the tree has focus or HideSelection is off, so
				// an unfocused tree that hides selection draws its selected nodes normally.
				// Control is used without a null check here, so a selected node is expected to
				// have a tree.
				if ( this.Control.Focused || ! this.Control.HideSelection )
					this.ApplySelectedNodeAppearance (ref appData, ref requestedProps);
			}

			// next the expanded appearance
            if ( this.Expanded )
				this.ApplyExpandedAppearance (ref appData, ref requestedProps);

			// next the node appearance
			this.ApplyNodeAppearance( ref appData, ref requestedProps );		


			// If no BackGradientStyle was stored in the Appearance structs, set 
			// BackGradientStyle to none, which maintains the current tree appearance.
			if (!appData.HasPropertyBeenSet(AppearancePropFlags.BackGradientStyle))
			{
				// State layers are merged in priority order (hot tracking, active, selected,
				// expanded, then plain node). These defaults fill in the gradient and back color
				// only when none of those layers set them.
				appData.BackGradientStyle = GradientStyle.None ;
			}
			if (!appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
			{
				appData.BackColor = Color.Transparent;
			}
			
			// The tree's own Appearance is merged last, as the lowest layer, and only into the
			// properties still requested.
			if( this.Control != null && this.Control.HasAppearance )
				AppearanceData.MergeAppearance( ref appData, 
					this.Control.Appearance.Data, ref requestedProps );

			// The fore color falls back to the system ControlText color when no layer set one.
			if(!appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
				appData.ForeColor = SystemColors.ControlText;
		}

		#region ApplyActiveNodeAppearance
		internal void ApplyActiveNodeAppearance(ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps )
		{
			// Merge order shared by all the Apply methods: node override, then the override of the
			// collection the node belongs to, then the tree's per-level override, then the tree's
			// override. The collection override is looked up once at the start.
			Override nodesOverride = this.GetParentOverride();

			// level 1 - Node.Override.ActiveNodeAppearance
			//
			if ( this.HasOverride && this.Override.HasActiveNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, this.Override.ActiveNodeAppearance.Data, ref requestedProps );
			if ( null != nodesOverride && nodesOverride.HasActiveNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, nodesOverride.ActiveNodeAppearance.Data, ref requestedProps );

			// Node level overrides
			// 
			if ( null != this.Control && this.Control.HasNodeLevelOverride( this.Level ) &&
				this.Control.NodeLevelOverrides[ this.Level ].HasActiveNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, 
					this.Control.NodeLevelOverrides[ this.Level ].ActiveNodeAppearance.Data, ref requestedProps );

			// level 2 - Tree.Override.ActiveNodeAppearance
			//
			if( null != this.Control && this.Control.HasOverride && this.Control.Override.HasActiveNodeAppearance  )
				AppearanceData.MergeAppearance( ref appData, this.Control.Override.ActiveNodeAppearance.Data, ref requestedProps );

		}
		#endregion // ApplyActiveNodeAppearance

		#region ApplySelectedNodeAppearance
		/// <summary>
		/// Same layer order as the active appearance. When no layer supplies colors, it adds the
		/// system highlight colors.
		/// </summary>
		internal void ApplySelectedNodeAppearance(ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps )
		{
			Override nodesOverride = this.GetParentOverride();

			// level 1 - Node.Override.SelectedAppearance
			//
			if ( this.HasOverride && this.Override.HasSelectedNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, this.Override.SelectedNodeAppearance.Data, ref requestedProps );
			if ( null != nodesOverride && nodesOverride.HasSelectedNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, nodesOverride.SelectedNodeAppearance.Data, ref requestedProps );

			// Node level overrides
			// 
			if ( null != this.Control && this.Control.HasNodeLevelOverride( this.Level ) &&
				this.Control.NodeLevelOverrides[ this.Level ].HasSelectedNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, 
					this.Control.NodeLevelOverrides[ this.Level ].SelectedNodeAppearance.Data, ref requestedProps );

			// level 2 - Tree.Override.SelectedAppearance
			//
			if( null != this.Control && this.Control.HasOverride && this.Control.Override.HasSelectedNodeAppearance  )
				AppearanceData.MergeAppearance( ref appData, this.Control.Override.SelectedNodeAppearance.Data, ref requestedProps );
			
			// if the colors have not been resolved, then use the highlight colors
			if(!appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
				appData.BackColor = SystemColors.Highlight;			
			if(!appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
				appData.ForeColor = SystemColors.HighlightText;

		}
		#endregion // ApplySelectedNodeAppearance

		#region ApplyHotTrackingAppearance
		/// <summary>
		/// Same layer order. When no layer supplies colors, the back color falls back to the system
		/// HotTrack color and the fore color to HighlightText.
		/// </summary>
		internal void ApplyHotTrackingAppearance(ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps )
		{
			Override nodesOverride = this.GetParentOverride();

			// level 1 - Node.Override.HotTrackingNodeAppearance
			//
			if ( this.HasOverride && this.Override.HasHotTrackingNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, this.Override.HotTrackingNodeAppearance.Data, ref requestedProps );
			if ( null != nodesOverride && nodesOverride.HasHotTrackingNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, nodesOverride.HotTrackingNodeAppearance.Data, ref requestedProps );

			// Node level overrides
			// 
			if ( null != this.Control && this.Control.HasNodeLevelOverride( this.Level ) && this.Control.NodeLevelOverrides[ this.Level ].HasHotTrackingNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, 
					this.Control.NodeLevelOverrides[ this.Level ].HotTrackingNodeAppearance.Data, ref requestedProps );

			// level 2 - Tree.Override.HotTrackingNodeAppearance
			//
			if( null != this.Control && this.Control.HasOverride && this.Control.Override.HasHotTrackingNodeAppearance  )
				AppearanceData.MergeAppearance( ref appData, this.Control.Override.HotTrackingNodeAppearance.Data, ref requestedProps );

			// if the colors have not been resolved, then use the hot tracking colors
			if(!appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                appData.BackColor = SystemColors.HotTrack;	
			if(!appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
				appData.ForeColor = SystemColors.HighlightText;
		}
		#endregion // ApplyHotTrackingAppearance

		#region ApplyExpandedAppearance
		/// <summary>
		/// Same layer order. This method supplies no default colors, so an expanded node with no
		/// expanded appearance keeps the colors of the later layers.
		/// </summary>
		internal void ApplyExpandedAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			Override nodesOverride = this.GetParentOverride();

			
			// level 1 - Node.Override.ExpandedNodeAppearance
			//
			if ( this.HasOverride && this.Override.HasExpandedNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, this.Override.ExpandedNodeAppearance.Data, ref requestedProps );
			if ( null != nodesOverride && nodesOverride.HasExpandedNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, nodesOverride.ExpandedNodeAppearance.Data, ref requestedProps );

			// Node level overrides
			// 
			if ( null != this.Control && this.Control.HasNodeLevelOverride( this.Level ) && this.Control.NodeLevelOverrides[ this.Level ].HasExpandedNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, 
					this.Control.NodeLevelOverrides[ this.Level ].ExpandedNodeAppearance.Data, ref requestedProps );

			// level 2 - Tree.Override.ExpandedNodeAppearance
			//
			if( null != this.Control && this.Control.HasOverride && this.Control.Override.HasExpandedNodeAppearance  )
				AppearanceData.MergeAppearance( ref appData, this.Control.Override.ExpandedNodeAppearance.Data, ref requestedProps );
		}
		#endregion // ApplyExpandedAppearance

		#region ApplyNodeAppearance
		/// <summary>
		/// Base appearance for every node state, resolved through the same four layers. The
		/// per-level override sits between the collection override and the tree override.
		/// </summary>
		internal void ApplyNodeAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			Override nodesOverride = this.GetParentOverride();

			// level 1 - UltraTreeNode.Override
			//
			if ( this.HasOverride && this.Override.HasNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, this.Override.NodeAppearance.Data, ref requestedProps );
			// level 2 - parent nodes collection's Override
			//
			if ( null != nodesOverride && nodesOverride.HasNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, nodesOverride.NodeAppearance.Data, ref requestedProps );

			// Node level overrides
			// 
			if ( null != this.Control && this.Control.HasNodeLevelOverride( this.Level ) && this.Control.NodeLevelOverrides[ this.Level ].HasNodeAppearance )
				AppearanceData.MergeAppearance( ref appData, 
					this.Control.NodeLevelOverrides[ this.Level ].NodeAppearance.Data, ref requestedProps );

			// level 3 - UltraTreeNode.Control.Override
			//
			if( null != this.Control && this.Control.HasOverride && this.Control.Override.HasNodeAppearance  )
				AppearanceData.MergeAppearance( ref appData, this.Control.Override.NodeAppearance.Data, ref requestedProps );
		}
		#endregion // ApplyNodeAppearance

		/// <summary>
		/// Creates a deep copy of the node.
		/// </summary>
		/// <returns>A UltraTreeNode based object</returns>
		public virtual object Clone()
		{
			// Delegates to a constructor that takes the source node.
			UltraTreeNode node = new UltraTreeNode( this );
			return node;
		}

		/// <summary>
		/// Returns the total number of subNodes within a node
		/// </summary>
		/// <param name="includeSubTrees">If true includes the nodes of all sub trees as well.
		/// If false just returns the child nodes.</param>
		/// <returns></returns>
		public int GetNodeCount(bool includeSubTrees)
		{
			// Counts children, and with includeSubTrees every descendant, by recursion. Example:
			// two children, where the first has three children and one of those has one child,
			// gives 2 without subtrees and 2 + 3 + 1 = 6 with them. Every node visited gets its
			// child collection created.
			int nodeCount = this.Nodes.Count;

			if (false == includeSubTrees)
				return nodeCount;

			for(int i=0;i<this.Nodes.Count; i++)
				nodeCount+= this.Nodes[i].GetNodeCount(true);

			return nodeCount;
		}

		/// <summary>
		/// Removes the node from its containing TreeNodesCollection.
		/// </summary>
		public void Remove()
		{
			// When nothing follows this node in the visible list, the tree scrolls the previous
			// visible node into view before the removal.
			if ( ( this.Control != null ) && ( this.NextVisibleNode == null ) )
				this.Control.ScrollNodeIntoView( this.PrevVisibleNode, false );

			// Set Selected to false rather than removing the node from the selected
			// nodes directly, so that the selection events fire when a selected node
			// is removed.
			if ( this.selected )
				this.Selected = false;

			this.RemoveFromCollections();
		}

		internal void RemoveFromCollections()
		{
			// Removes this node from the tree's flattened visible list, and when it is expanded
			// also each direct child, before taking it out of its owning collection.
			if ( this.Control != null )
			{
				this.treeControl.visibleNodes.Remove(this);

				if( this.Nodes.Count > 0 && this.Expanded )
				{
					UltraTreeNode node;

					NodeEnumerator e = this.Nodes.GetEnumerator();
					while ( e.MoveNext() )
					{
						node = e.Current;

						this.Control.visibleNodes.Remove( node );
					}
				}
			}

			// Removal goes through the parent's collection, or the tree's root collection for a
			// root node. A node with neither is left untouched.
			if ( this.parentNode != null )
			{
				this.parentNode.Nodes.Remove(this);
			} 
			else if ( this.Control != null )
			{
				this.Control.Nodes.Remove(this);
			}
		}

		/// <summary>
		/// Returns a TreeNode based object in a relative position to the current node
		/// </summary>
		/// <param name="nodePosition">Specifies a position that represents one of the allowed positions.</param>
		/// <returns>A UltraTreeNode based object</returns>
		public UltraTreeNode GetSibling(NodePosition nodePosition)
		{
			// HasSibling runs first, so every index used below is known to be valid. Example: for
			// siblings A, B and C seen from B, Next gives C, Previous gives A, First gives A and
			// Last gives C. Asking A for First returns null.
			if (false == this.HasSibling(nodePosition))
				return null;

			TreeNodesCollection nodesCollection = null;
			
			if ( null != this.parentNode )
				nodesCollection = this.parentNode.Nodes;
			else if ( null != this.Control )
				nodesCollection = this.Control.Nodes;
			else 
				return null;

			// Index rescans the sibling collection on each use.
			if ( NodePosition.Next == nodePosition)
				return nodesCollection[this.Index+1];
			
			if (NodePosition.Previous == nodePosition)
				return nodesCollection[this.Index-1];

			if (NodePosition.First == nodePosition)
				return nodesCollection[0];

			if (NodePosition.Last == nodePosition)
				return nodesCollection[nodesCollection.Count-1];
			
			return null;
		}

		/// <summary>
		/// Determines whether a node exists relative to the current one.
		/// </summary>
		/// <param name="nodePosition">Specifies a position that represents one of the allowed positions.</param>
		/// <returns>Returns true if a node exists relative to the current node as specified by the NodePosition </returns>
		public bool HasSibling(NodePosition nodePosition)
		{
			// First and Last count as present only when this node is not already at that end.
			// Index is negative only when the collection no longer contains this node.
			if (this.Index < 0)
				return false;

			TreeNodesCollection nodesCollection = null;
			
			if ( null != this.parentNode )
				nodesCollection = this.parentNode.Nodes;
			else if ( null != this.Control )
				nodesCollection = this.Control.Nodes;
			else 
				return false;

			if (NodePosition.Next == nodePosition && this.Index+1 < nodesCollection.Count)
				return true;
			
			if (NodePosition.Previous == nodePosition && this.Index-1 >= 0)
				return true;

			if (NodePosition.First == nodePosition && this != nodesCollection[0])
				return true;

			if (NodePosition.Last == nodePosition && this != nodesCollection[nodesCollection.Count-1])
				return true;

			return false;
		}

		/// <summary>
		/// Returns whether the node is selectable.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns whether the node is selectable.")
    ]
		public virtual bool IsSelectable
		{
			get
			{
				// Virtual so that derived node types can opt out. The base node is always
				// selectable.
				return true;
			}
		}

		/// <summary>
		/// Returns whether the node is draggable
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns whether the node is draggable")
    ]
		public virtual bool IsDraggable
		{
			get
			{
				// Virtual so that derived node types can opt out. The base node is always
				// draggable.
				return true;
			}
		}
		
		#region ISelectableItem Members

		bool Infragistics.Shared.ISelectableItem.IsTabStop
		{
			get
			{
				// Every node takes part in tab navigation through the selection manager.
				return true;
			}
		}

		bool Infragistics.Shared.ISelectableItem.IsSelected
		{
			get
			{
				// Mirrors the Selected property, so the selection manager and the node share a
				// single flag.
				return this.Selected;
			}
		}
		#endregion

		/// <summary>
		/// Changes the flag without selection events or the tree's selection logic. It then
		/// repaints the tree, and re-measures first when some layer defines a selected appearance.
		/// </summary>
		internal void SetSelectedInternal( bool selected )
		{
			if ( this.selected != selected )
			{
				this.selected = selected;

				if ( this.HasSelectedNodeAppearance )
				{
					this.RecalcSize = true;

					if ( null != this.Control )
						this.Control.UIElement.DirtyChildElements( );
				}

				// Invalidates the whole tree, since the repaint is not limited to this node's
				// bounds.
				if ( null != this.Control )
					this.Control.Invalidate( );
			}
		}

		/// <summary>
		/// Gets/sets a value indicating the checked state of the node.
		/// </summary>
        [ Category("Data"),
      Description("Gets/sets a value indicating the checked state of the node.")
    ]
		public CheckState CheckedState
		{
			get
			{
				return this.checkedState;
			}
			set
			{
                // Raises BeforeCheck with the proposed value. A handler may cancel, or may replace
                // NewValue, and that replacement is what gets applied. The value is compared again
                // because a handler may have set it back to the current state.
                if ( this.checkedState != value )
                {
                    BeforeCheckEventArgs beforeEvent = new BeforeCheckEventArgs( this );
                    beforeEvent.NewValue = value;
					if ( null != this.Control )
						this.Control.RaiseTreeEvent( TreeEventIds.BeforeCheck, beforeEvent );

                    // Validate.
                    if ( beforeEvent.Cancel )
                        return;

					// If the node style is Option Button, notify the parent nodes collection
					// so that it can update the checked option button.
					//
					if ( NodeStyle.OptionButton == this.NodeStyleResolved )
					{
						// In option-button style the node's own checkedState is not written.
						// Instead this node's index is handed to the parent collection, which
						// takes over choosing the checked option.
						if ( null != this.ParentNodesCollection &&
							this.checkedState != beforeEvent.NewValue )
						{
							this.ParentNodesCollection.CheckedOptionButtonIndex = this.Index;
							this.NotifyPropChange( PropertyIds.CheckedState );
						}
					}
					else
					{
						if ( this.checkedState != beforeEvent.NewValue )
						{
							this.checkedState = beforeEvent.NewValue;
							this.NotifyPropChange( PropertyIds.CheckedState );
						}
					}

					// AfterCheck fires whenever the change was not cancelled, even if the
					// handler's NewValue matched the current state and nothing changed.
					if ( null != this.Control )
                    {
                        NodeEventArgs afterEvent = new NodeEventArgs( this );
						this.Control.RaiseTreeEvent( TreeEventIds.AfterCheck, afterEvent );
                    }
                }
			}
		}

		/// <summary>
		/// Writes the field with no events and no notification. This bypasses BeforeCheck,
		/// AfterCheck and the option-button routing.
		/// </summary>
		internal void SetCheckStateInternal( CheckState value )
		{
			if ( this.checkedState != value )
			{
				this.checkedState = value;
			}
		}

		/// <summary>
		/// Returns whether the CheckedState property should be persisted.
		/// </summary>
		/// <returns></returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeCheckedState()
		{
			return CheckState.Unchecked != this.checkedState;
		}
		
		/// <summary>
		/// Resets the CheckedState property to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetCheckedState()
		{
			// A quiet reset: no events and no notification.
			this.checkedState = CheckState.Unchecked;
		}


		/// <summary>
		/// Gets/sets a value indicating whether the tree node responds to activation, 
		/// selection, etc.
		/// </summary>
        [ Category("Behavior"),
      Description("Gets/sets a value indicating whether the tree node responds to activation, selection, etc.")
    ]
		public bool Enabled
		{
			get
			{
				return this.enabled;
			}
			set
			{
				// Notifies only on a real change. The effective state also depends on the tree and
				// on the ancestors, so read EnabledResolved.
				if ( this.enabled != value )
				{
                    this.enabled = value;
                    this.NotifyPropChange( PropertyIds.Enabled );
				}
			}
		}

		/// <summary>
		/// Returns whether the Enabled property should be persisted.
		/// </summary>
		/// <returns></returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeEnabled()
		{
			bool defaultVal = true;

			return this.enabled != defaultVal;
		}
		
		/// <summary>
		/// Resets the Enabled property to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetEnabled()
		{
			this.enabled = true;
		}

		/// <summary>
		/// Returns whether the node is enabled. 
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
            Browsable( false )
        ]
        public bool EnabledResolved
		{
			get
			{
				// Returns false when the node, the tree or any ancestor is disabled. Example: a
				// disabled grandparent makes this node resolve to false even though it and its
				// parent are enabled. The walk costs time in proportion to the depth.
				if ( ! this.Enabled )
					return false;
				
				if ( null != this.Control && ! this.Control.Enabled )
					return false;
				
				UltraTreeNode tempNode = this;

				while ( null != tempNode.Parent )
				{
					tempNode = tempNode.Parent;

					if ( null != tempNode && ! tempNode.Enabled )
						return false;
				}

				return true;
			}
		}
		

		/// <summary>
		/// Gets/sets a value indicating whether the tree node is in the selected state.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false),
      Description("Gets/sets a value indicating whether the tree node is in the selected state.")
    ]
		public virtual bool Selected
		{
			get
			{
				return this.selected;
			}
			set
			{
				// Selection is routed through the tree, which decides the outcome. For a detached
				// node the assignment is ignored and the flag stays as it was.
				if ( this.selected != value )
				{
					if ( null != this.Control )
						this.Control.SelectItemInternal( this, true, value );
				}
			}
		}

		/// <summary>
		/// Resets the Selected property to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetSelected()
		{
			// A quiet reset that bypasses the tree's selection logic and its events.
			this.selected = false;
		}

        /// <summary>
		/// Returns the collection of images that will appear on the left side of the node.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
      Category("Data"),
      Description("Returns the collection of images that will appear on the left side of the node.")
    ]
		public ImagesCollection LeftImages
		{
			get
			{
				if ( null == this.leftImages )
				{
					// Created on first read and subscribed at once, so changes to its images reach
					// OnSubObjectPropChanged.
					this.leftImages = new ImagesCollection( 5 );
					this.leftImages.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.leftImages;
			}
		}

		/// <summary>
		/// Returns whether the LeftImages property should be serialized.
		/// </summary>
		/// <returns>True if the LeftImages property should be serialized.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeLeftImages()
		{
			// Tests the field, so the check never creates the collection.
			return ( this.leftImages != null && this.leftImages.Count > 0 );
		}

		/// <summary>
		/// Resets the LefttImages property to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetLeftImages()
		{
			// Drops the collection without notifying. The next read creates an empty one.
			this.leftImages = null;
		}

		/// <summary>
		/// Gets/sets the vertical alignment for images that belong to the node's LeftImages collection.
		/// </summary>
        [ Category("Appearance"),
      Description("Gets/sets the vertical alignment for images that belong to the node's LeftImages collection.")
    ]
		public VAlign LeftImagesAlignment
		{
			get
			{
				return this.leftImagesAlignment;
			}
			set
			{
				// Notifies only on a real change. The default is Bottom, which is also what
				// ShouldSerializeLeftImagesAlignment compares against.
				if (this.leftImagesAlignment != value)
				{
					this.leftImagesAlignment = value;
					this.NotifyPropChange( PropertyIds.LeftImagesAlignment );
				}
			}
		}

		/// <summary>
		/// Returns whether the LeftImagesAlignment property should be serialized.
		/// </summary>
		/// <returns>True if the LeftImagesAlignment property should be serialized.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeLeftImagesAlignment()
		{
			return this.leftImagesAlignment != VAlign.Bottom;
		}

		/// <summary>
		/// Resets the LefttImagesAlignment property to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetLeftImagesAlignment()
		{
			this.leftImagesAlignment = VAlign.Bottom;
		}

        /// <summary>
		/// Returns the collection of images that will appear on the right side of the 
		/// node.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
      Category("Data"),
      Description("Returns the collection of images that will appear on the right side of the node.")
    ]
		public ImagesCollection RightImages
		{
			get
			{
				if ( null == this.rightImages )
				{				
					// Created on first read and subscribed at once, the same as the left images.
					this.rightImages = new ImagesCollection( 5 );
					this.rightImages.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.rightImages;
			}
		}

		/// <summary>
		/// Returns whether the RightImages property should be serialized.
		/// </summary>
		/// <returns>True if the RightImages property should be serialized</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeRightImages()
		{
			// Tests the field, so the check never creates the collection.
			return ( this.rightImages != null && this.rightImages.Count > 0 );
		}

		/// <summary>
		/// Resets the RightImages proeprty to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetRightImages()
		{
			this.rightImages = null;
		}

		/// <summary>
		/// Returns or sets the vertical alignment of the RightImages images.
		/// </summary>
        [ Category("Appearance"),
      Description("Gets/sets the vertical alignment for images that belong to the node's RightImages collection.")
    ]
		public VAlign RightImagesAlignment
		{
			get
			{
				return this.rightImagesAlignment;
			}
			set
			{
				// Notifies only on a real change. The default is Bottom, matching
				// ShouldSerializeRightImagesAlignment.
				if (this.rightImagesAlignment != value)
				{
					this.rightImagesAlignment = value;
					this.NotifyPropChange( PropertyIds.RightImagesAlignment );
				}
			}
		}
		
		/// <summary>
		/// Returns whether the RightImagesAlignment property should be persisted.
		/// </summary>
		/// <returns>True if the RightImagesAlignment property should be persisted.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeRightImagesAlignment()
		{
			return this.rightImagesAlignment != VAlign.Bottom;
		}

		/// <summary>
		/// Resets the RightImagesAlignment property to its default values.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetRightImagesAlignment()
		{
			this.rightImagesAlignment = VAlign.Bottom;
		}

        /// <summary>
		/// Toggles the expanded state of the node.
		/// </summary>
		public void Toggle()
		{
            // Goes through the Expanded setter, so the Before and After events and cancellation
            // all apply.
            this.Expanded = !this.expanded;
		}
        
        /// <summary>
        /// Returns whether the node is a root level node.
        /// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns whether the node is a root level node.")
    ]
        public bool IsRootLevelNode
        {
            get
            {
                if( this.Parent == null )
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
		/// Returns whether the node is displaying an expansion indicator.
		/// </summary>
        [ Category("Data"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns whether the node is displaying an expansion indicator.")
    ]
		public bool HasExpansionIndicator
		{
			get
			{
                // Never returns false and Always returns true. CheckOnExpand returns true while
                // the node is collapsed and not suppressed, before any children are known. Every
                // other case, including an expanded CheckOnExpand node, shows the indicator only
                // when children exist. Example: CheckOnExpand, collapsed and unsuppressed with
                // zero children gives true.
                ShowExpansionIndicator show = this.ShowExpansionIndicatorResolved;
				// If ShowExpansionIndicator is set to "Never" then don't show
				// expansion indicator.
				//
				if ( ShowExpansionIndicator.Never == show )
					return false;

				if ( ShowExpansionIndicator.Always == show
					|| ( ShowExpansionIndicator.CheckOnExpand == show
					&& !this.expanded && !this.forceSupofExpInd ) )
					return true;

				// Reading Nodes here creates the child collection if it was missing.
				if ( 0 == this.Nodes.Count )
					return false;
	
				return true;
			}
		}

		/// <summary>
		/// Returns the resolved value of the override's ImageSize property
		/// </summary>
        [ Category("Data"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the resolved value of the override's ImageSize property")
    ]
		public Size ImageSizeResolved
		{
			get
			{
				// Returns an empty size when no space is reserved and no image resolves. Otherwise
				// the first explicit ImageSize in the override chain wins, then a 16×16 reserved
				// slot, then the real image size. Example: no reservation, no overrides and a
				// 32×24 image give 32×24. RetrieveImage can run twice here, and each run resolves
				// the appearance again.
				if ( ! this.ReserveImageSpaceResolved && ! this.RetrieveImage() )
					return System.Drawing.Size.Empty;
				
				if ( this.HasOverride && this.Override.ShouldSerializeImageSize( ) )
					return this.Override.ImageSize;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeImageSize( ) )
					return ovrd.ImageSize;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeImageSize( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].ImageSize;

				if ( null != this.Control && this.Control.HasOverride && this.Control.Override.ShouldSerializeImageSize( ) )
					return this.Control.Override.ImageSize;

				if ( this.ReserveImageSpaceResolved )
                    return new Size( 16, 16 );

				if ( this.RetrieveImage() )
					return new Size( this.image.Width, this.image.Height );

				return System.Drawing.Size.Empty;
			}
		}

		/// <summary>
		/// Resolves the appearance (from the control, parent nodes, etc...) and retrieves the image.
		/// Returns false if no image could be found.
		/// </summary>
		private bool RetrieveImage( )
		{
			// Resolves the image through the full state-based appearance chain, records whether
			// the image came from a list, converts it against the tree's ImageList, and caches the
			// result in the image field. It returns whether an image was obtained.
			AppearanceData appData = new AppearanceData( );
			AppearancePropFlags flags = AppearancePropFlags.Image | AppearancePropFlags.ImageHAlign | AppearancePropFlags.ImageVAlign;
			this.ResolveAppearance( ref appData, ref flags );
			
			if (appData.Image!=null && this.Control!=null)
			{
				// A value that is not an Image object is resolved through the tree's ImageList by
				// GetImage.
				if( appData.Image is System.Drawing.Image )
					this.imageFromList = false;
				else
					this.imageFromList = true;

				this.image = appData.GetImage( this.Control.ImageList );
								
				return this.image != null;
			}
			else
			{
                // Clears the cache when no image resolves or the node has no tree, so the Image
                // getter tries again on its next read.
                this.image = null;
				return false;
			}
		}


		/// <summary>
		/// Returns whether an image is resolved for the node.
		/// </summary>
		internal bool HasImage
		{
			get
			{
				// Not cached: every read re-resolves the appearance and overwrites the image
				// field.
				return RetrieveImage();
			}
		}

		/// <summary>
		/// Returns the node's image.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false)
    ]
		internal Image Image
		{
			get
			{
				// Resolves only when the cache is empty. A later appearance change is picked up
				// only after some other call, such as HasImage or ImageSizeResolved, runs
				// RetrieveImage again.
				if (this.image == null)
					RetrieveImage();
				
				return this.image;
			}
		}

		/// <summary>
		/// Returns the node's image size.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false)
    ]
		internal Size ImageSize
		{
			get
			{
				// Size recorded by the last measuring pass, which is 0×0 before the first one.
				return new Size( this.imageWidth, this.imageHeight );
			}
			
		}

		internal int LowestNodeBottom
		{
			get
			{
				// Follows the last child down through each expanded level. At the first collapsed
				// or childless last child, it takes that child's bounds bottom plus the tree's
				// VScrollPosition. Example: bottom 200 with scroll position 60 gives 260. A node
				// with no children returns 0, and reading Nodes creates its collection.
				int lowest = 0;
				if ( this.Nodes.Count > 0 )
				{
					UltraTreeNode node = this.Nodes[this.Nodes.Count-1];
					if( node.Nodes.Count == 0 || !node.Expanded)
					{
						lowest = node.Bounds.Bottom;
						if ( null != this.Control )
							lowest += this.Control.ScrollbarControl.VScrollPosition;
					}
					else
					{
						lowest = node.LowestNodeBottom;
					}
				}

				return lowest;
			}
		}
		
		internal int RightMostPosition
		{
			get 
			{
				// A virtual margin from the right.
				//
				int rightMargin = null != this.Control ? this.Control.Indent : 0;

				int right = this.bounds.Right;

				if( null != this.columnsCollection && this.columnsCollection.Count > 0 )
				{
					for( int i = 0; i< this.columnsCollection.Count; i++ )
					{
						int thisNodesRightEdge = 0;
						int width;
						int height;

                        // Only take into account children of expanded nodes.
                        //
                        if ( this.columnsCollection[i].Expanded )
						{
							thisNodesRightEdge = this.columnsCollection[i].RightMostPosition;
						}
						else
						{
							thisNodesRightEdge = this.columnsCollection[i].Bounds.Right;
						}

						// A child with right edge 0 has not been laid out yet, so its edge is
						// estimated as this node's left plus Indent plus the child's measured
						// width. Example: left 10, Indent 19 and width 100 give 129.
						if ( thisNodesRightEdge == 0 )
						{
							UltraTreeNode temp = this.columnsCollection[i];

                            // For a child with no pending re-measure, CalcItemSize returns its
                            // cached size, which is zero, so the estimate is just left plus
                            // indent.
                            temp.CalcItemSize( out height, out width );
							thisNodesRightEdge = this.bounds.Left + rightMargin + width;
						}

						right = thisNodesRightEdge > right ? thisNodesRightEdge : right;
					}
				}
				return right;
			}
		}

		/// <summary>
		/// Returns the width of the node's Text.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns the width of the node's Text.")
    ]
		public int TextWidth
		{
			get 
			{
				// Measured in the last CalcItemSize pass, including its 2 pixels of padding. It is
				// 0 until the node is first measured.
				return this.textWidth;
			}
		}

		/// <summary>
		/// Allows internal setting of the node's level
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false)
    ]
		internal void ComputeLevel( UltraTreeNode parentNode )
		{
			// Counts the ancestors along the given parent chain. Example: a parent that is itself
			// a child of a root node gives level 2, and passing null gives level 0.
			this.level = 0;

			while ( null != parentNode )
			{
				this.level++;
				parentNode = parentNode.parentNode;
			}
		}

		/// <summary>
		/// Returns the descendant level of the node, as a zero-based number that is relative to the root node.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns the descendant level of the node, as a zero-based number that is relative to the root node.")
    ]
		public int Level
		{
			get
			{
				return this.level;
			}
		}

		/// <summary>
		/// Returns whether the Level property should be persisted.
		/// </summary>
		/// <returns> True if the Level property should be persisted.</returns>
        private bool ShouldSerializeLevel()
		{
			// Level is persisted only when non-zero, so a root node writes no entry.
			return 0 != this.level;
		}

        /// <summary>
		/// Resets the Level property to its default value.
		/// </summary>
		private void ResetLevel()
		{
			this.level = 0;
		}

		/// <summary>
		/// Returns the resolved value of the NodeStyle property.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns the resolved value of the NodeStyle property.")
    ]
		public NodeStyle NodeStyleResolved
		{
			get
			{
				// The first layer with an explicit NodeStyle wins, then the tree, and Standard for
				// a detached node. IsStyleCheckBox and its siblings each resolve this chain again
				// on every read.
				if ( this.HasOverride && this.Override.ShouldSerializeNodeStyle( ) )
					return this.Override.NodeStyle;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeNodeStyle()  )
					return ovrd.NodeStyle;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeNodeStyle( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].NodeStyle;

				if ( null != this.Control )
					return this.Control.NodeStyleResolved;

				return NodeStyle.Standard;
			}
		}

		/// <summary>
		/// Tells you if the NodeStyle is CheckBox or CheckBoxTriState
		/// </summary>
		internal  bool IsStyleCheckBox
		{
			get
			{
				// Both the two-state and the tri-state check box count as check-box style.
				if ( NodeStyle.CheckBox == this.NodeStyleResolved || 
					NodeStyle.CheckBoxTriState == this.NodeStyleResolved )
					return true;
				else
					return false;
			}

		}

		/// <summary>
		/// Tells you if the NodStyle is tri-state.
		/// </summary>
		internal bool IsTriStateCheckBox
		{
			get
			{
				if ( NodeStyle.CheckBoxTriState == this.NodeStyleResolved )
					return true;
				else
					return false;
			}
		}

		///<summary>
		///Tells you if the NodeStyle is OptionButton.
		///</summary>
		internal bool IsStyleOptionButton
		{
			get
			{
				if ( NodeStyle.OptionButton == this.NodeStyleResolved )
					return true;
				else
					return false;
			}
		}

		/// <summary>
		/// Collapses all expanded nodes within the node.
		/// </summary>
		public void CollapseAll()
		{
			// This node collapses through the property, with events. Descendants are collapsed by
			// the tree's SetExpandedRecursive, which receives the raw child field, and that field
			// may be null.
			this.Expanded = false;
            this.treeControl.SetExpandedRecursive( this.columnsCollection, false );
		}

		/// <summary>
		/// Expands all collapsed nodes within the node for which the Level is 0 or which have children.
		/// </summary>
		public void ExpandAll()
		{
			this.ExpandAll(ExpandAllType.OnlyNodesWithChildren);
		}

		/// <summary>
		/// Expands all collapsed nodes within the node for which the Level is 0 or which have children.
		/// </summary>
		/// <param name="expand">One of the ExpandAllType to indicate the nodes to expand.</param>
		public void ExpandAll(ExpandAllType expand)
		{
			switch (expand)
			{
				case ExpandAllType.OnlyNodesWithChildren:
					// A node without children is not touched at all, not even expanded itself.
					// Expanding can still be cancelled by a BeforeExpand handler before the
					// children are processed.
					if( null != this.columnsCollection && this.columnsCollection.Count > 0 )
					{
						this.SetExpandedInternal( true );
						this.columnsCollection.OnExpandAll( ExpandAllType.OnlyNodesWithChildren );
					}
					break;

				case ExpandAllType.Always:
					// Expands this node whether or not it has children, then hands the children to
					// the collection.
					this.SetExpandedInternal( true );
					this.columnsCollection.OnExpandAll( ExpandAllType.Always );
					break;
			}
		}

		/// <summary>
		/// Moves/re-parents the node to a different position/list.
		/// </summary>
		/// <param name="relativeNode">The node relative to which the new position is to be determined.</param>
		/// <param name="relativePosition">Before/after.</param>
		public void Reposition( UltraTreeNode relativeNode, NodePosition relativePosition )
		{
			// Both checks run before anything moves. A node cannot be placed relative to a null
			// node or inside its own subtree.
			if ( null == relativeNode )
				throw new ArgumentException(
					ResourceStringManager.GetString("LE_ArgumentException_14"));
			
			if ( this.IsAncestorOf( relativeNode ) )
				throw new ArgumentException( 
					ResourceStringManager.GetString("LE_ArgumentException_15")
					);

			// Affects the index arithmetic below, because taking the node out of the same
			// collection shifts the later indexes by one.
			bool sameParent = this.Parent == relativeNode.Parent;

			TreeNodesCollection nodesCollection = null;
			if ( null == relativeNode.Parent )
				nodesCollection = relativeNode.Control.Nodes;
			else
				nodesCollection = relativeNode.Parent.Nodes;

			// The target index starts at the relative node's index and is adjusted per position.
			int newIndex = nodesCollection.IndexOf( relativeNode );

			// To be able to keep the current position, store the top of the
			// previous first node.
			//
			int prevFirstNodeTop = relativeNode.Control.Nodes[0].Bounds.Top;

			// Example with siblings A, B, C and D, moving A to Next of C: C's index 2 is not less
			// than A's index 0, so newIndex stays 2. Moving A to Previous of D gives 3 - 1 = 2.
			// For a different parent, Next always adds 1.
			if ( NodePosition.First == relativePosition )
				newIndex = 0;
			else if ( NodePosition.Last == relativePosition )
				newIndex = nodesCollection.Count - 1;
			else if ( NodePosition.Next == relativePosition )
			{
				// The node already sits directly after the relative node, so nothing moves.
				if ( sameParent && relativeNode.Index == this.Index - 1 )
					return;

				if ( ! sameParent )
					newIndex++;
				else
				{
					if ( relativeNode.Index < this.Index )
						newIndex++;
				}
			}
			else if ( NodePosition.Previous == relativePosition )
			{
				if ( sameParent )
				{
					// The node already sits directly before the relative node, so nothing moves.
					if ( relativeNode.Index == this.Index + 1 )
						return;

					if ( relativeNode.Index > this.Index )
						newIndex--;
				}
			}

			// Delegates the actual move to the index-taking overload.
			this.Reposition( nodesCollection, newIndex );

			// When the node ends up first, its top is set to where the old first node was, so the
			// moved node takes that slot at once.
			if ( 0 == this.Index )
			{
				this.UpdateBounds( this.Bounds.Left, prevFirstNodeTop );
			}
		}

		/// <summary>
		/// Moves the node to another nodes collection.
		/// </summary>
		/// <param name="newNodesCollection"></param>
		public void Reposition( TreeNodesCollection newNodesCollection )
		{
			// Appends the node, using the collection's count as the target index.
			this.Reposition( newNodesCollection, newNodesCollection.Count );
		}

        internal void UpdateSelectedNodes( UltraTree tree )
        {
            // Makes the tree's selected-nodes list agree with this node's flag. In single-select
            // mode, when the list already holds a node, this node's flag is cleared instead of
            // adding it. Example: two nodes restored as selected leave only the first one in the
            // list.
            if ( ! this.selected )
                return;

            ISelectionStrategy strategy = ( (ISelectionManager)tree ).GetSelectionStrategy( this );
            
			if ( strategy.IsSingleSelect && tree.SelectedNodes.Count > 0 )
			{
				this.selected = false;
				return;
			}

			tree.SelectedNodes._internalAdd( this );
        }

		/// <summary>
		/// Returns whether the node is an ancestor of the specified node.
		/// </summary>
		/// <param name="descendantNode"></param>
		/// <returns></returns>
		public bool IsAncestorOf( UltraTreeNode descendantNode )
		{
			// Walks upward from the descendant's parent, so a node is never its own ancestor, and
			// a null argument gives false.
			if ( null == descendantNode )
				return false;

			for ( UltraTreeNode node = descendantNode.Parent; null != node; node = node.Parent )
			{
				if ( node == this )
					return true;
			}

			return false;
		}

		#region LabelEdit Code

		/// <summary>
		/// Puts the node into LabelEdit mode, if possible, so that the user can edit the tree node label text.
		/// </summary>
		public void BeginEdit()
		{
			this.BeginEditInternal( true );
		}

		// The setFocusToEditor parameter allows not setting focus when the editor
		// has to be displayed in the appropriate position first.
		//
		internal void BeginEditInternal( bool setFocusToEditor )
		{
			// A second call while editing is ignored. The node must first become the active node,
			// and Update paints pending changes before the tree opens the editor. The editing flag
			// takes the tree's result.
			if ( this.editing )
				return;

			if ( null != this.Control )
			{
				if ( this.Control.ActiveNode != this )
					this.Control.ActiveNode = this;

				// Assigning ActiveNode does not guarantee the change takes effect, so the value is
				// read again before going on.
				if ( this.Control.ActiveNode != this )
					return;
				
				// Update the screen before entering editing.
                this.Control.Update();
                
				this.editing = this.Control.BeginLabelEditInternal( this, setFocusToEditor );
			}
		}

		/// <summary>
		/// Ends the edit caused by the BeginEdit (only if the BeginEdit was used explicitly
		/// </summary>
		/// <param name="cancel">True if the user canceled the edit.</param>
		public void EndEdit(bool cancel)
		{
			if ( this.editing && null != this.Control )
			{
				// The flag is cleared before calling the tree, so a re-entrant EndEdit reached
				// while the tree handles the end finds editing false and does nothing.
				this.editing = false;

				this.Control.EndLabelEdit( this, cancel );
			}
		}		

		/// <summary>
		/// This object represents a boundaries for the child element that contains the text. These coords are used to allow editing within a node (like during a LabelEdit transition)
		/// </summary>
		internal System.Drawing.Rectangle TextRectangle
        {
            get
            {
                return this.textRectangle;
            }
            set
            {
                this.textRectangle = value;
            }
        }
		#endregion // LabelEdit Code
		
		/// <summary>
		/// Returns the resolved value of the override's BorderStyle property
		/// </summary>
        [ Category("Appearance"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the resolved value of the override's BorderStyleNode property")
    ]
		public UIElementBorderStyle BorderStyleNodeResolved
		{
			get
			{
				// The first layer with an explicit BorderStyleNode wins, then the tree, and
				// Default for a detached node.
				if ( this.HasOverride && this.Override.ShouldSerializeBorderStyleNode( ) )
					return this.Override.BorderStyleNode;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeBorderStyleNode( ) )
					return ovrd.BorderStyleNode;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeBorderStyleNode( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].BorderStyleNode;

				if ( null != this.Control )
					return this.Control.BorderStyleNodeResolved;

				return UIElementBorderStyle.Default;
			}
		}
		
		/// <summary>
		/// Returns the resolved value of the node's LabelEdit property.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns the resolved value of the node's LabelEdit property.")
    ]
		public bool LabelEditResolved
		{
			get
			{
				// At each layer only True enables editing. The tree's value comes last, and a
				// detached node gets false.
				if ( this.HasOverride && this.Override.ShouldSerializeLabelEdit( ) )
					return this.Override.LabelEdit == DefaultableBoolean.True ? true : false;

				Override ovrd = this.GetParentOverride( );

				if ( null != ovrd && ovrd.ShouldSerializeLabelEdit( ) )
					return ovrd.LabelEdit == DefaultableBoolean.True ? true : false;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeLabelEdit( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].LabelEdit == DefaultableBoolean.True ? true : false;

				if ( null != this.Control )
					return this.Control.LabelEditResolved;

				return false;
			}
		}

		/// <summary>
		/// Expands all ancestors of the node and scrolls the node into view.
		/// </summary>
		public void BringIntoView()
		{
			if ( null == this.Control )
				return;

			// Expands ancestors through the property, nearest parent first, so every expand raises
			// events. A cancelled expand leaves the node hidden, but it is still scrolled to
			// afterwards.
			for(UltraTreeNode node = this.Parent; node != null; node = node.Parent )
			{
				node.Expanded = true;
			}
			
			// Painting pending changes and marking child elements dirty come before the scroll, so
			// ScrollNodeIntoView works on the layout that follows the expansions.
			this.Control.Update();
			this.Control.UIElement.DirtyChildElements( );

			this.Control.ScrollNodeIntoView( this, true );
		}

		/// <summary>
		/// Represents an internal method to start the timer used to edit a node
		/// </summary>
		internal void StartEditTimer()
		{
			// Does nothing unless the gate is open. The Tick handler is added on every start, and
			// StopEditTimer removes it only while the timer is still enabled.
			if ( false != this.mouseMoveTimerAvailable )
			{
				this.LabelEditTimer.Tick += new System.EventHandler( this.LabelEditor );
				this.LabelEditTimer.Interval = 400;
				this.LabelEditTimer.Start(); 
			}
		}

		/// <summary>
		/// Internal method to stop the LabelEditTimer
		/// </summary>
		internal void StopEditTimer()
		{
			if ( this.LabelEditTimer.Enabled == true )
			{
				this.LabelEditTimer.Stop();
				this.LabelEditTimer.Tick-=new System.EventHandler( this.LabelEditor );
			}

			this.OKToStartTimer = false;
		}

		/// <summary>
		/// Internal method to actually start the label editor
		/// </summary>
		private void LabelEditor( object sender, System.EventArgs e )
		{
			// Opens the editor without focusing it if the gate is still open. It then stops the
			// timer and closes the gate, so a single tick starts at most one edit.
			if ( false != this.mouseMoveTimerAvailable )
			{
                // Don't give focus to the editor right away since the editor
                // can't be positioned properly while batch updates are outstanding
                // in UI elements.
                //
				this.BeginEditInternal( false );
			}

			this.StopEditTimer();
		}

		internal bool OKToStartTimer
		{
			get
			{
				return this.mouseMoveTimerAvailable;
			}
			set
			{
				// Written by other code to open or close the delayed-edit gate. StopEditTimer
				// always closes it.
				this.mouseMoveTimerAvailable = value;
			}
		}

		// Check state used when the node is displayed as an option button.
		internal CheckState OptionButtonCheckState
		{
			get
			{
				return this.optionButtonState;
			}
			set
			{
				if( value != this.optionButtonState )
				{
					this.optionButtonState = value;
				}
			}
		}


		internal void ToggleCheckState()
		{
			// A check box flips through the CheckedState setter, with events; Indeterminate counts
			// as unchecked and becomes Checked. An option button flips the separate option state
			// with no events.
			if ( this.IsStyleCheckBox )
			{
				if ( this.CheckedState == CheckState.Checked )
					this.CheckedState = CheckState.Unchecked;
				else
					this.CheckedState = CheckState.Checked;
			}

			if ( this.IsStyleOptionButton )
			{
				if ( this.OptionButtonCheckState == CheckState.Checked )
					this.OptionButtonCheckState = CheckState.Unchecked;
				else
					this.OptionButtonCheckState = CheckState.Checked;
			}
		}

		// Sets whether the size of the node has to be recalculated.
		//
		internal bool RecalcSize
		{
			set
			{
				// Write-only. UpdateBounds consumes the flag and clears it.
				this._recalcsize = value;
			}
		}


		/// <summary>
		/// Returns the root (level zero) node, which is the highest-level ancestor of this node.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Browsable(false), 
      Category("Data"),
      Description("Returns the root (level zero) node, which is the highest-level ancestor of this node.")
    ]
		public UltraTreeNode RootNode
        {
            get
            {
                // Climbs the parent fields to the top ancestor. A root node returns itself.
                UltraTreeNode rootNode = this;
                
                while ( rootNode.parentNode != null )
                    rootNode = rootNode.parentNode;
                
                return rootNode;
            }
        }

		/// <summary>
		/// Returns the resolved value of the override's ShowExpansionIndicator property
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns the resolved value of the override's ShowExpansionIndicator property")
    ]
		public ShowExpansionIndicator ShowExpansionIndicatorResolved
		{								
			get
			{	
				// The first layer with an explicit ShowExpansionIndicator wins, then the tree, and
				// CheckOnDisplay for a detached node.
				if ( this.HasOverride && this.Override.ShouldSerializeShowExpansionIndicator( ) )
					return this.Override.ShowExpansionIndicator;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeShowExpansionIndicator( ) )
					return ovrd.ShowExpansionIndicator;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeShowExpansionIndicator( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].ShowExpansionIndicator;

				if ( null != this.Control )
					return this.Control.ShowExpansionIndicatorResolved;
				else
					return ShowExpansionIndicator.CheckOnDisplay;
			}
		}


		/// <summary>
		/// Returns the resolved value of the override's HotTracking property
		/// </summary>
        [ Category("Data"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the resolved value of the override's HotTracking property")
    ]
		public bool HotTrackingResolved
		{		
			get
			{
				// At each layer only True turns hot tracking on. A detached node gets false.
				if ( this.HasOverride && this.Override.ShouldSerializeHotTracking( ) )
					return DefaultableBoolean.True == this.Override.HotTracking ? true : false;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeHotTracking( ) )
					return DefaultableBoolean.True == ovrd.HotTracking ? true : false;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeHotTracking( ) )
					return DefaultableBoolean.True == this.Control.NodeLevelOverrides[ this.Level ].HotTracking ? true : false;

				if ( null != this.Control )
					return this.Control.HotTrackingResolved;

				return false;
			}
		}
		
		/// <summary>
		/// Returns the resolved value of the override's NodeDoubleClickAction property.
		/// </summary>
        [ Category("Data"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the resolved value of the override's NodeDoubleClickAction property.")
    ]
		public NodeDoubleClickAction NodeDoubleClickActionResolved
		{
			get
			{
				// The first explicit layer wins, then the tree, and ToggleExpansion for a detached
				// node.
				if ( this.HasOverride && this.Override.ShouldSerializeNodeDoubleClickAction( ) )
					return this.Override.NodeDoubleClickAction;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeNodeDoubleClickAction( ) )
					return ovrd.NodeDoubleClickAction;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeNodeDoubleClickAction( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].NodeDoubleClickAction;

				if ( null != this.Control )
					return this.Control.NodeDoubleClickActionResolved;

				return NodeDoubleClickAction.ToggleExpansion;
			}
		}
		
		/// <summary>
		/// Returns the resolved value of the override's AllowDelete property
		/// </summary>
        [ Category("Behavior"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the resolved value of the override's AllowDelete property")
    ]
		public bool AllowDeleteResolved
		{	
			get
			{
				// At each layer only True allows deleting. A detached node gets false.
				if ( this.HasOverride && this.Override.ShouldSerializeAllowDelete( ) )
					return DefaultableBoolean.True == this.Override.AllowDelete ? true : false;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeAllowDelete( ) )
					return DefaultableBoolean.True == ovrd.AllowDelete ? true : false;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeAllowDelete( ) )
					return DefaultableBoolean.True == this.Control.NodeLevelOverrides[ this.Level ].AllowDelete ? true : false;

				if ( null != this.Control )
					return this.Control.AllowDeleteResolved;

				return false;
			}
		}

		/// <summary>
		/// Returns the resolved value of the override's AutoDragExpand property
		/// </summary>
        [ Category("Behavior"),
      Browsable(false), 
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Description("Returns the resolved value of the override's AutoDragExpand property")
    ]
		public AllowAutoDragExpand AllowAutoDragExpandResolved
		{
			get
			{
				// The first explicit layer wins, then the tree, and ExpandOnDragHover for a
				// detached node.
				if ( this.HasOverride && this.Override.ShouldSerializeAllowAutoDragExpand( ) )
					return this.Override.AllowAutoDragExpand;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeAllowAutoDragExpand( ) )
					return ovrd.AllowAutoDragExpand;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeAllowAutoDragExpand( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].AllowAutoDragExpand;

				if ( null != this.Control )
					return this.Control.AllowAutoDragExpandResolved;

				return AllowAutoDragExpand.ExpandOnDragHover;
			}
		}
		
		/// <summary>
		/// Returns the resolved value of the override's TipStyleNode property.
		/// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
      Category("Data"),
      Browsable(false), 
      Description("Returns the resolved value of the override's TipStyleNode property.")
    ]
		public TipStyleNode TipStyleNodeResolved
		{
			get
			{
				// The first explicit layer wins, then the tree, and Show for a detached node.
				if ( this.HasOverride && this.Override.ShouldSerializeTipStyleNode( ) )
					return this.Override.TipStyleNode;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeTipStyleNode( ) )
					return ovrd.TipStyleNode;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeTipStyleNode( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].TipStyleNode;

				if ( null != this.Control )
					return this.Control.TipStyleNodeResolved;

				return TipStyleNode.Show;
			}
		}		

		/// <summary>
		/// Gets or sets the unique key by which the node can be identified in 
		/// the tree's Nodes collection.
		/// </summary>
        [ MergableProperty(false), 
      Category("Data"),
      Description("Returns the node's identifying key, which is unique within all nodes collections.")
    ]
        public override string Key
		{
			get
			{
				return base.Key;
			}
			set
			{
				// An unchanged key is ignored. On an attached node, validation runs first, so a
				// rejected key throws while the old registration is still in place. Only then is
				// the old key unregistered, the new one stored and registered.
				if ( !this.Key.Equals( value ) )
				{
					if ( null != this.treeControl )
					{
						this.treeControl.ValidateUniqueKey( value );

						this.treeControl.UnregisterNodeKey( this, false );
					}
					
					base.Key = value;

					if ( null != this.treeControl )
						this.treeControl.RegisterNodeKey( this, false );
				}
			}
		}

		/// <summary>
		/// Database Key information that should be associated with this object.
		/// </summary>
        [ Description("Database Key information that should be associated with this object."),
      TypeConverter( typeof( PrimitiveTypeConverter ) ), 
      Editor( typeof( PrimitiveTypeUITypeEditor ), typeof( UITypeEditor ) ), 
      Category("Data")
    ]
        public object DataKey
		{
			get
			{
				return this.dataKey;
			}
			set
			{
				// There is no equality check, so every assignment raises a notification.
				this.dataKey = value;
                this.NotifyPropChange( PropertyIds.DataKey );
			}
		}

		/// <summary>
		/// Returns whether the DataKey property should be persisted.
		/// </summary>
		/// <returns></returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeDataKey()
		{
			return null != this.dataKey;
		}
		
		/// <summary>
		/// Resets the DataKey property to its default value.
		/// </summary>
		protected void ResetDataKey()
		{
			// Unlike the other quiet resets in this class, this one raises a notification.
			this.dataKey = null;
			this.NotifyPropChange( PropertyIds.DataKey );
		}

		internal bool ForceSuppresionOfExpansionIndicator
		{
			get
			{
				return this.forceSupofExpInd;
			}
			set
			{
				// Direct access to the suppression flag, with no repaint.
				this.forceSupofExpInd = value;
			}
		}

		/// <summary>
		/// Clears the forced suppression of the expansion indicator on this node and
		/// its descendants.
		/// </summary>
		internal void ClearForceSuppression()
		{
			// Clears the flag here and lets the child collection clear it throughout the subtree.
			this.forceSupofExpInd = false;
			
			if ( null != this.columnsCollection && this.columnsCollection.Count > 0 )
				this.columnsCollection._InitForceSupOfExpInd( );
		}

		/// <summary>
		/// Clears the forced suppression of the expansion indicator on the nodes of the
		/// specified level within this node.
		/// </summary>
		internal void ApplySuppressionAtLevel( int level )
		{
			// Nodes deeper than the target level are left alone, a node at the level is cleared,
			// and shallower nodes pass the request down. Example: target level 2 from a root node
			// reaches its grandchildren.
			if ( this.level > level )
				return;

			if ( this.level == level )
			{
				this.forceSupofExpInd = false;
				return;
			}
			
			if ( null != this.columnsCollection && this.columnsCollection.Count > 0 )
				this.columnsCollection._InitForceSupOfExpInd( level );
		}

		internal bool CanAutoDragExpand()
		{
			// Never gives false. ExpandOnDragHover gives true only for a collapsed node that has
			// children. The indicator variant follows HasExpansionIndicator. Any other value gives
			// false.
			AllowAutoDragExpand allowValue = this.AllowAutoDragExpandResolved;
			switch ( allowValue )
			{
				case AllowAutoDragExpand.Never :
					return false;
                
				case AllowAutoDragExpand.ExpandOnDragHover :
					if ( ! this.Expanded && null != this.Nodes && this.Nodes.Count > 0 )
						return true;
					return false;
                
				case AllowAutoDragExpand.ExpandOnDragHoverWhenExpansionIndicatorVisible :
					if ( this.HasExpansionIndicator )
						return true;
					return false;
            
				default :
					return false;
			}
		}

		internal CheckState NewCheckValue
		{
			get
			{
				// Tri-state cycles Unchecked, Checked, Indeterminate, then back to Unchecked. A
				// two-state box goes from Unchecked to Checked and from anything else to
				// Unchecked. An option button goes from Checked to Unchecked and from anything
				// else to Checked, judged by CheckedState. Standard style gives Unchecked.
				UltraTreeNode node = this;
				if ( node.IsTriStateCheckBox )
				{
					if ( CheckState.Unchecked == node.CheckedState )
						return CheckState.Checked;
					if ( CheckState.Checked == node.CheckedState )
						return CheckState.Indeterminate;
					if ( CheckState.Indeterminate == node.CheckedState )
						return CheckState.Unchecked;
				}
				else if ( node.IsStyleCheckBox )
				{
					if ( CheckState.Unchecked == node.CheckedState )
						return CheckState.Checked;
					return CheckState.Unchecked;
				}
				else if ( node.IsStyleOptionButton )
				{
					if ( CheckState.Checked == node.CheckedState )
						return CheckState.Unchecked;
					return CheckState.Checked;
				}
				return CheckState.Unchecked;
			}
		}

		// Returns the override of the nodes collection the node belongs to.
		//
		private Override GetParentOverride()
		{
			// Picks the collection by Level rather than by Parent, so it depends on Level being
			// kept in step with the parent chain. A detached node gets null.
			if ( null == this.Control )
				return null;

			TreeNodesCollection nodesCollection = null;
			if ( this.Level == 0 )
				nodesCollection = this.Control.Nodes;
			else
				nodesCollection = this.Parent.Nodes;
			
			// HasOverride is tested so that no override is created on the collection just to look.
			if ( nodesCollection.HasOverride ) 
				return nodesCollection.Override;
			
			return null;
		}

        #region HasActiveNodeAppearance

        internal bool HasActiveNodeAppearance
        {
            get
            {
                // A quick rejection runs first when no override exists anywhere. After that it
                // checks the node's own override, its own child collection's override, the tree
                // override, the tree's root collection override and the level override. Reading
                // Nodes creates the child collection.
                if (!this.HasOverride
                    && !this.Nodes.HasOverride
                    && this.Control != null
                    && !this.Control.HasOverride
                    && !this.Control.Nodes.HasOverride
                    && !this.Control.HasNodeLevelOverride(this.Level))
                {
                    return false;
                }

                if (this.HasOverride && this.Override.HasActiveNodeAppearance)
                {
                    return true;
                }

                if (this.Nodes.HasOverride && this.Nodes.Override.HasActiveNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null && this.Control.HasOverride && this.Control.Override.HasActiveNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null && this.Control.Nodes.HasOverride && this.Control.Nodes.Override.HasActiveNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null
                    && this.Control.HasNodeLevelOverride(this.Level)
                    && this.Control.NodeLevelOverrides[this.Level].HasActiveNodeAppearance)
                {
                    return true;
                }

                return false;
            }
        }

        #endregion HasActiveNodeAppearance

        #region HasHotTrackingNodeAppearance

        internal bool HasHotTrackingNodeAppearance
        {
            get
            {
                // Same sources and order as HasActiveNodeAppearance, tested for a hot-tracking
                // appearance.
                if (!this.HasOverride
                    && !this.Nodes.HasOverride
                    && this.Control != null
                    && !this.Control.HasOverride
                    && !this.Control.Nodes.HasOverride
                    && !this.Control.HasNodeLevelOverride(this.Level))
                {
                    return false;
                }

                if (this.HasOverride && this.Override.HasHotTrackingNodeAppearance)
                {
                    return true;
                }

                if (this.Nodes.HasOverride && this.Nodes.Override.HasHotTrackingNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null && this.Control.HasOverride && this.Control.Override.HasHotTrackingNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null && this.Control.Nodes.HasOverride && this.Control.Nodes.Override.HasHotTrackingNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null
                    && this.Control.HasNodeLevelOverride(this.Level)
                    && this.Control.NodeLevelOverrides[this.Level].HasHotTrackingNodeAppearance)
                {
                    return true;
                }

                return false;
            }
        }

        #endregion HasHotTrackingNodeAppearance

        #region HasExpandedNodeAppearance

        internal bool HasExpandedNodeAppearance
        {
            get
            {
                // Same sources and order as HasActiveNodeAppearance. SetExpandedInternal reads it
                // to decide on re-measuring.
                if (!this.HasOverride
                    && !this.Nodes.HasOverride
                    && this.Control != null
                    && !this.Control.HasOverride
                    && !this.Control.Nodes.HasOverride
                    && !this.Control.HasNodeLevelOverride(this.Level))
                {
                    return false;
                }

                if (this.HasOverride && this.Override.HasExpandedNodeAppearance)
                {
                    return true;
                }

                if (this.Nodes.HasOverride && this.Nodes.Override.HasExpandedNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null && this.Control.HasOverride && this.Control.Override.HasExpandedNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null && this.Control.Nodes.HasOverride && this.Control.Nodes.Override.HasExpandedNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null
                    && this.Control.HasNodeLevelOverride(this.Level)
                    && this.Control.NodeLevelOverrides[this.Level].HasExpandedNodeAppearance)
                {
                    return true;
                }

                return false;
            }
        }

        #endregion HasExpandedNodeAppearance

        #region HasSelectedNodeAppearance

        internal bool HasSelectedNodeAppearance
        {
            get
            {
                // Same sources and order as HasActiveNodeAppearance. SetSelectedInternal reads it
                // to decide on re-measuring.
                if (!this.HasOverride
                    && !this.Nodes.HasOverride
                    && this.Control != null
                    && !this.Control.HasOverride
                    && !this.Control.Nodes.HasOverride
                    && !this.Control.HasNodeLevelOverride(this.Level))
                {
                    return false;
                }

                if (this.HasOverride && this.Override.HasSelectedNodeAppearance)
                {
                    return true;
                }

                if (this.Nodes.HasOverride && this.Nodes.Override.HasSelectedNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null && this.Control.HasOverride && this.Control.Override.HasSelectedNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null && this.Control.Nodes.HasOverride && this.Control.Nodes.Override.HasSelectedNodeAppearance)
                {
                    return true;
                }

                if (this.Control != null
                    && this.Control.HasNodeLevelOverride(this.Level)
                    && this.Control.NodeLevelOverrides[this.Level].HasSelectedNodeAppearance)
                {
                    return true;
                }

                return false;
            }
        }

        #endregion HasSelectedNodeAppearance

        internal void ClearEditing()
        {
            // Clears the flag without calling the tree's EndLabelEdit.
            this.editing = false;
        }

		/// <summary>
		/// Returns the resolved value of the override's DrawImageBackground property.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
		  Category("Appearance"),
		  Browsable(false), 
		  Description("Returns the resolved value of the override's DrawImageBackground property.")
		]
		public DefaultableBoolean DrawImageBackgroundResolved 
		{
			get 
			{
				// Returns the DefaultableBoolean itself rather than a bool. The first explicit
				// layer wins, then the tree, and False for a detached node.
				if ( this.HasOverride && this.Override.ShouldSerializeDrawImageBackground( ) )
					return this.Override.DrawImageBackground;

				Override ovrd = this.GetParentOverride( );
				if ( null != ovrd && ovrd.ShouldSerializeDrawImageBackground( ) )
					return ovrd.DrawImageBackground;

				if ( null != this.Control && 
					this.Control.HasNodeLevelOverride( this.Level ) && 
					this.Control.NodeLevelOverrides[ this.Level ].ShouldSerializeDrawImageBackground( ) )
					return this.Control.NodeLevelOverrides[ this.Level ].DrawImageBackground;

				if ( null != this.Control )
					return this.Control.DrawImageBackgroundResolved;

				return DefaultableBoolean.False;
			}
		}

		#region OnDeserialization

		void System.Runtime.Serialization.IDeserializationCallback.OnDeserialization(object obj)
		{
			// Subscribes again to each restored sub-object, so that after deserialization their
			// changes reach this node.
			if ( null != this.columnsCollection )
				this.columnsCollection.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			if ( null != this._override )
				this._override.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			if ( null != this.leftImages )
				this.leftImages.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			
			if ( null != this.rightImages )
				this.rightImages.SubObjectPropChanged += this.SubObjectPropChangeHandler;
		}

		#endregion // OnDeserialization

        internal bool IsActivateable
        {
            get
            {
                // A node is refused when it or an ancestor is selected, as judged by the tree.
                // Otherwise only its own Enabled and Visible flags count, not EnabledResolved.
                if ( null != this.Control && this.Control.IsNodeOrAncestorSelected( this ) )
                    return false;

                return this.Enabled && this.Visible;
            }
        }

        internal UltraTreeNode GetActivateableSibling( NodePosition position )
        {
            // Steps through siblings in the given direction until one can be activated. With First
            // or Last, the end sibling reports no further sibling in that direction, so only that
            // one node is tested.
            UltraTreeNode node = this.GetSibling( position );

            while ( null != node )
            {
                if ( node.IsActivateable )
                    break;
                
                node = node.GetSibling( position );
            }

            return node;
        }

        internal bool CanSelect( bool onlySameParent )
        {
            // A detached node cannot be selected. When other nodes are selected under a different
            // parent, the answer is false unless onlySameParent is set. After that, the first
            // layer that has an override decides (collection, then level, then tree), and
            // SelectType.None refuses. Example: a collection override whose type is not None
            // allows selection even if the tree's type is None.
            if ( null == this.Control )
                return false;

            if ( this.Control.SelectedNodes.Count > 0 
                && this.Control.SelectedNodes[0].Parent != this.Parent
                && ! onlySameParent )
                return false;

            if ( this.ParentNodesCollection.HasOverride )
            {
                if ( SelectType.None == this.ParentNodesCollection.Override.SelectionType )
                    return false;
                return true;
            }

			if ( this.Control.HasNodeLevelOverride( this.Level ) )
			{
				if ( SelectType.None == this.Control.NodeLevelOverrides[ this.Level ].SelectionType )
					return false;
				return true;
			}

            if ( this.Control.HasOverride )
            {
                if ( SelectType.None == this.Control.Override.SelectionType )
                    return false;
                return true;
            }

            return true;
        }

        internal SelectType SelectionTypeResolved
        {
            get
            {
                // The first layer that has an override decides: the node's collection, then the
                // level, then the tree. The collection is checked even before the tree, and the
                // fallback is Single.
                if ( this.ParentNodesCollection.HasOverride )
                    return this.ParentNodesCollection.Override.SelectionType;
				
                if ( null == this.Control )
                    return SelectType.Single;

				if ( this.Control.HasNodeLevelOverride( this.Level ) )
					return this.Control.NodeLevelOverrides[ this.Level ].SelectionType;
				
                if ( this.Control.HasOverride )
                    return this.Control.Override.SelectionType;

                return SelectType.Single;
            }
        }

		#region UltraTreeNodeTypeConverter

		/// <summary>
		/// Type converter that lets the designer create instance descriptors for nodes.
		/// </summary>
		public sealed class UltraTreeNodeTypeConverter : TypeConverter
		{
			/// <summary>
			/// Returns whether the converter can convert the node to the specified type.
			/// </summary>
			public override bool CanConvertTo( ITypeDescriptorContext context, Type destinationType )
			{
				// Supporting InstanceDescriptor lets the designer's code generator emit
				// construction code for a node.
				if ( destinationType == typeof( InstanceDescriptor ) )
					return true;

				return base.CanConvertTo( context, destinationType );
			}

			/// <summary>
			/// Converts the node to the specified type.
			/// </summary>
			public override object ConvertTo( ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType )
			{
				// A null destination type throws ArgumentNullException, with a message loaded from
				// resources.
				if ( null == destinationType )
					throw new ArgumentNullException( ResourceStringManager.GetString( "LE_ArgumentNullException_17" ) );

				if ( destinationType == typeof( InstanceDescriptor ) && value is UltraTreeNode )
				{
					// Needs a public parameterless constructor. Passing false for the descriptor's
					// completeness tells the code serializer to write the node's properties as
					// well. If no such constructor exists, the base conversion is used.
					ConstructorInfo ctor = typeof( UltraTreeNode ).GetConstructor( new Type[0] );

					if ( null != ctor )
						return new InstanceDescriptor( ctor, new object[0], false );
				}

				return base.ConvertTo( context, culture, value, destinationType );
			}
		}

		#endregion // UltraTreeNodeTypeConverter
	}
}
