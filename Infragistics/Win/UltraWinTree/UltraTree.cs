/*
 * Implements the tree control itself. It owns the root node collection, the active, hot-tracked,
 * top and selected nodes, and the settings that govern layout, scrolling, sorting, selection,
 * type-ahead search and label editing. Property setters and sub-object notifications funnel into
 * NotifyPropChange and OnSubObjectPropChanged, which flag node sizes for recalculation and dirty
 * the UI element tree so it is rebuilt on the next paint. Selection flows from the selection
 * strategy through the ISelectionManager methods into BuildSelection or AddRangeToSelection, then
 * ApplySelection, and key presses become UltraTreeAction values handled by PerformAction. Every
 * event passes through RaiseTreeEvent, which marks it in progress so re-entrant calls can be
 * detected, and vertical scroll positions are indices into the shared visibleNodes list.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Security.Permissions;
using Infragistics.Win.UltraWinScrollBar;
using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTree
{
    #region UltraTree class definition
	/// <summary>
    /// The <see cref="UltraTree"/> control displays data in a hierarchical tree of related items called "nodes."
	/// </summary>
	/// <seealso cref="UltraTreeNode"/>
	/// <seealso cref="TreeNodesCollection"/>
	/// <seealso cref="EventManager"/>
	[ToolboxBitmap(typeof(UltraTree))]
	[LicenseProvider(typeof(UltraLicenseProvider))]
	[ControlName("UltraTree")]
	[Designer(typeof(Infragistics.Win.UltraControlDesigner))]
    [ DefaultProperty("Nodes") ]
	[DefaultEvent( "AfterSelect" )]
	public partial class UltraTree 
		: UltraControlBase
		, IUltraLicensedComponent
		, ISelectionManager
		, ISupportInitialize
		, IScrollBarHost
		, ISilentTextBoxOwner
		, IImageListProvider
	{
		#region Private variables

		/// <summary>
		/// Defaults and limits for layout and timing. Sizes are pixels; keyboardSearchTimeout and
		/// defaultAutoDragExpandDelay are milliseconds, because they are used as timer intervals
		/// and compared with Environment.TickCount. defaultNodeHeight also serves as the default
		/// image size, the default left and right image sizes and the horizontal scroll small
		/// change. minimumIndent is the floor the Indent setter clamps to.
		/// </summary>
		private const int		defaultNodeHeight = 16;
		private const int		defaultIndent = 19;
		private const int		defaultImagePadding = 3;
		private const int		keyboardSearchTimeout = 500;
		private const int		minimumIndent = 15;
		private const int		defaultAutoDragExpandDelay = 2000;

		/// <summary>
		/// Static, so it is shared by every tree in the process. NextHandle increments it under a
		/// lock on the UltraTree type, which makes handles unique across all instances; the first
		/// handle returned is 1.
		/// </summary>
		private static int		nextHandle = 0;

		// Events
		// 
        private AfterNodeChangedEventHandler ActiveNodeTextChangeEventDelegate		= null;
		/// <summary>
		/// Backing delegates for the events declared below. Each stays null until a handler is
		/// attached, and each OnXxx method returns early when its delegate is null, so an event
		/// with no subscribers costs only the null check.
		/// </summary>
		private AfterNodeChangedEventHandler AfterActivateEventDelegate				= null;	
		private AfterNodeChangedEventHandler AfterCheckEventDelegate				= null;
		private AfterNodeChangedEventHandler AfterCollapseEventDelegate				= null;
		private AfterNodeChangedEventHandler AfterExpandEventDelegate				= null;
		private AfterNodeChangedEventHandler AfterLabelEditEventDelegate			= null;
		private AfterNodeSelectEventHandler AfterSelectEventDelegate				= null;
		private BeforeNodeChangedEventHandler BeforeActivateEventDelegate			= null;
		private ChangedEventHandler AfterDeleteEventDelegate						= null;
		private BeforeNodeDeleteChangedEventHandler BeforeDeleteEventDelegate		= null;
		private BeforeCheckEventHandler BeforeCheckEventDelegate					= null;
		private BeforeNodeChangedEventHandler BeforeCollapseEventDelegate			= null;
		private BeforeNodeChangedEventHandler BeforeLabelEditEventDelegate			= null;
		private BeforeNodeChangedEventHandler BeforeExpandEventDelegate				= null;
		private BeforeNodeSelectEventHandler BeforeSelectEventDelegate				= null;
		private EventHandler SelectionDragStartDelegate								= null;
		private ValidateLabelEditEventHandler ValidateLabelEditDelegate				= null;

		/// <summary>
		/// Backing delegate for the public Scroll event, invoked by OnScroll with a
		/// TreeScrollEventArgs built in HandleScrollEvent.
		/// </summary>
		private TreeScrollEventHandler ScrollEvent	= null;

		// Private member variables
		//
		private int								imagePadding;
		/// <summary>
		/// Licence handed out through the explicit IUltraLicensedComponent.License property.
		/// </summary>
		private UltraLicense					ultraLicense;
		private UltraTreeUIElement				uiElement;
		private UIElementBorderStyle			borderStyle;
		/// <summary>
		/// Root node collection, created lazily by the Nodes getter and hooked to the sub-object
		/// change handler so node changes reach OnSubObjectPropChanged.
		/// </summary>
		private TreeNodesCollection				nodes;
		private Override						overrideObject;
		/// <summary>
		/// Counter handed out by AllocateNodeIndex. CloneFrom copies it from the source tree and
		/// ResetNextNodeIndex sets it back to zero, after which allocation starts again at 0.
		/// </summary>
		private int								nextNodeIndex;
		/// <summary>
		/// May be null even while ActiveNode is not: the ActiveNode getter falls back to the first
		/// root node when nothing has been activated explicitly.
		/// </summary>
		private UltraTreeNode					activeNode;
		private UltraTreeNode					hotTrackingNode;
		private int								indent;
		/// <summary>
		/// Snapshot of the selection taken by SetInitialSelection at the start of a selection
		/// gesture. AddRangeToSelection keeps these nodes when a range is extended without
		/// deselecting others; ClearInitialSelection drops it.
		/// </summary>
		private SelectedNodesCollection			initialSelectedNodes;
		/// <summary>
		/// Anchor for range selection. AddRangeToSelection selects the siblings between this node
		/// and the target, and GetPivotItem reports it regardless of the item passed.
		/// </summary>
		private UltraTreeNode					pivotNode;
		/// <summary>
		/// Scroll bar visibility mode read by IsVerticalScrollShown and IsHorizontalScrollShown;
		/// ShowIfNeeded is treated as the default for persistence.
		/// </summary>
		private Scrollbar						scrollable;
		private ISelectionStrategyFilter		selectionStrategyFilter;
		private ISelectionStrategy				defaultSelectionStrategy;
		private bool							showLines;
		private bool							showRootLines;
		private Color							nodeConnectorColor;
		private NodeConnectorStyle				nodeConnectorStyle;
		private bool							hideSelection;
		private System.Windows.Forms.ImageList	imageList;
		private Size							leftImagesSize;
		private Size							rightImagesSize;
		private NodeLevelOverridesCollection	nodeLevelOverrides;
		private string							pathSeparator;
		private AppearanceHolder				appearanceHolder;
		private AppearancesCollection			appearanceCollection;
		private ScrollbarControl				scrollbarControl;
		/// <summary>
		/// Gates in SetScrollBarVisible: when false, requests to apply that scroll bar are ignored.
		/// </summary>
		private bool							enableVerticalScrollbar;
		private bool							enableHorizontalScrollbar;
		private TreeKeyActionMappings			treeKeyActionMap;
		/// <summary>
		/// First node drawn at the top of the client area. InternalTopNode lazily defaults it to
		/// the first root node, and the TopNode setter keeps the scroll bar position in step with
		/// it.
		/// </summary>
		private UltraTreeNode					topNode;
		/// <summary>
		/// Current in-place editor, created in BeginLabelEditInternal and read in EndLabelEdit for
		/// the edited text; null when label editing is not allowed for the active node.
		/// </summary>
		internal RestrictedTreeLabelEditor		labelEditor;
		/// <summary>
		/// Maps node keys to nodes for GetNodeByKey and ValidateUniqueKey. Created on first
		/// registration; nodes with an empty key are never stored.
		/// </summary>
		private HybridDictionary				treeNodeKeys;
		/// <summary>
		/// True between ISupportInitialize.BeginInit and EndInit. While set, OnSubObjectPropChanged
		/// returns at once and OnPropertyChanged skips its refresh work, so loading persisted
		/// settings does not trigger repeated relayouts.
		/// </summary>
		private bool							isDeserializing;
		private bool							allowKeyboardSearch;
		/// <summary>
		/// Accumulated type-ahead text. OnKeyPress appends to it, SearchNodeByText resets it when
		/// the typing gap exceeds the timeout, and OnKeyboardTimerTick clears it.
		/// </summary>
		private string							searchString;
		/// <summary>
		/// Environment.TickCount of the last keystroke seen by IsKeyboardSearchActive, used to
		/// decide whether the next character extends the current search or starts a new one.
		/// </summary>
		private int								searchTimeCounter;
		private ScrollBarLook					scrollBarLook;
		/// <summary>
		/// Last NewValue received from a vertical scroll event in HandleScrollEvent.
		/// </summary>
		private int								verticalScrollValue;
		internal EventHandler					keyboardTimerTickHandler;
		/// <summary>
		/// Timer that clears searchString after keyboardSearchTimeout. It is created on the first
		/// typed character when none exists and is detached and dropped in OnKeyboardTimerTick.
		/// </summary>
		internal System.Windows.Forms.Timer		keyboardTimer;
		private bool							allowAutoDragScrolling;
		internal EventHandler					dragHoverTickHandler;
		/// <summary>
		/// One-shot timer for expanding the node under the pointer during a drag. OnDragOver
		/// creates or enables it and OnDragHoverTimerTick tears it down.
		/// </summary>
		internal System.Windows.Forms.Timer		dragHoverTimer;
		/// <summary>
		/// Node under the pointer when the hover timer was armed. The tick expands a node only if
		/// the pointer is still over this same node.
		/// </summary>
		private UltraTreeNode					autoDragExpandNode;
		private int								autoDragExpandDelay;
		/// <summary>
		/// Set by OnDragStart and cleared on mouse up, drag end and any plain mouse move.
		/// OnDragHoverTimerTick expands nothing unless it is still true.
		/// </summary>
		internal bool							isDragging;
		internal ToolTip						toolTipValue;
		private bool							fullRowSelect;
		/// <summary>
		/// Node text captured when a label edit begins. EndLabelEdit compares the editor text with
		/// it, so an unchanged label raises no ValidateLabelEdit and is not written back.
		/// </summary>
		private string							editNodeText;
		/// <summary>
		/// Ordered list of the nodes that can be scrolled to. Vertical scroll values, TopNode
		/// positioning, paging and the average row height are all computed as indices into or sums
		/// over this list.
		/// </summary>
		internal ArrayList						visibleNodes;

		// Lifetime management for sub objects
		//
		private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		#endregion Private variables

		#region Events

		internal event AfterNodeChangedEventHandler ActiveNodeTextChangeEvent
		{
			// Synchronized locks on the tree instance for the duration of the accessor, so
			// concurrent add and remove calls on one tree cannot lose a handler while the delegate
			// is recombined. The same pattern is repeated for every event below.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.ActiveNodeTextChangeEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.ActiveNodeTextChangeEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs after a node has been activated.
		/// </summary>
		public event AfterNodeChangedEventHandler AfterActivate
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.AfterActivateEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.AfterActivateEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs after the check state of a node has changed.
		/// </summary>
		public event AfterNodeChangedEventHandler AfterCheck
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.AfterCheckEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.AfterCheckEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs after a node has been collapsed.
		/// </summary>
		public event AfterNodeChangedEventHandler AfterCollapse
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.AfterCollapseEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.AfterCollapseEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs after a node has been expanded.
		/// </summary>
		public event AfterNodeChangedEventHandler AfterExpand
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.AfterExpandEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.AfterExpandEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs after the label of a node has been edited.
		/// </summary>
		public event AfterNodeChangedEventHandler AfterLabelEdit
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.AfterLabelEditEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.AfterLabelEditEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs after the selection has changed.
		/// </summary>
		public event AfterNodeSelectEventHandler AfterSelect
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.AfterSelectEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.AfterSelectEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs before a node is activated.
		/// </summary>
		public event BeforeNodeChangedEventHandler BeforeActivate
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.BeforeActivateEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.BeforeActivateEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs after nodes have been deleted.
		/// </summary>
		public event ChangedEventHandler AfterDelete
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.AfterDeleteEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.AfterDeleteEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs before nodes are deleted.
		/// </summary>
		public event BeforeNodeDeleteChangedEventHandler BeforeDelete
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.BeforeDeleteEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.BeforeDeleteEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs before the check state of a node changes.
		/// </summary>
		public event BeforeCheckEventHandler BeforeCheck
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.BeforeCheckEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.BeforeCheckEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs before a node is collapsed.
		/// </summary>
		public event BeforeNodeChangedEventHandler BeforeCollapse
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.BeforeCollapseEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.BeforeCollapseEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs before the label of a node enters edit mode.
		/// </summary>
		public event BeforeNodeChangedEventHandler BeforeLabelEdit
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.BeforeLabelEditEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.BeforeLabelEditEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs before a node is expanded.
		/// </summary>
		public event BeforeNodeChangedEventHandler BeforeExpand
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.BeforeExpandEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.BeforeExpandEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs before the selection changes.
		/// </summary>
		public event BeforeNodeSelectEventHandler BeforeSelect
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.BeforeSelectEventDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.BeforeSelectEventDelegate -= value; }
		}

		/// <summary>
		/// Occurs when a selection is initiated by dragging over nodes.
		/// </summary>
		public event EventHandler SelectionDragStart
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.SelectionDragStartDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.SelectionDragStartDelegate -= value; }
		}

		/// <summary>
		/// Occurs when an edited label is about to be committed.
		/// </summary>
		public event ValidateLabelEditEventHandler ValidateLabelEdit
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.ValidateLabelEditDelegate += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.ValidateLabelEditDelegate -= value; }
		}

		/// <summary>
		/// Occurs when the tree is scrolled.
		/// </summary>
		public event TreeScrollEventHandler Scroll
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.ScrollEvent += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.ScrollEvent -= value; }
		}

		#endregion Events

		#region SubObjectPropChangeHandler

		// SubObjectPropChangeHandler
		//
		/// <summary>
		/// Returns a reference to the property change event handler
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			// The delegate is created once and reused, so every sub object hooks the same instance
			// and the setters that replace a sub object can unhook it with -=.
			get
			{
				if ( this.subObjectPropChangeHandler == null )
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );

				return this.subObjectPropChangeHandler;
			}
		}

		/// <summary>
		/// Called when when a change is made to the properties of objects which this user control contains.
		/// </summary>
		/// <param name="propChangeInfo">The <see cref="Infragistics.Shared.PropChangeInfo"/> that originated this event</param>
		/// <seealso cref="Infragistics.Shared.PropChangeInfo"/>
		protected void OnSubObjectPropChanged( PropChangeInfo propChangeInfo ) 
		{
			// Ignore any sub object changes while deserializing.
			if ( this.isDeserializing )
				return;
			// Only the tree's own property ids drive layout work here. Other ids fall through to
			// the scroll bar refresh and the parent notification below.
			if ( propChangeInfo.PropId is PropertyIds ) 
			{
				switch ( (PropertyIds)propChangeInfo.PropId ) 
				{
					// Every property in this group can change a node's measured height or width,
					// so every node in the tree, expanded or not, is flagged for a size
					// recalculation on the next layout pass.
					case PropertyIds.ItemHeight:
					case PropertyIds.ActiveNodeAppearance:
					case PropertyIds.ExpandedNodeAppearance:
					case PropertyIds.HotTrackingNodeAppearance:
					case PropertyIds.NodeAppearance:
					case PropertyIds.SelectedNodeAppearance:
					case PropertyIds.LeftImages:
					case PropertyIds.NodeStyle:
					case PropertyIds.ReserveCheckBoxSpace:
					case PropertyIds.ReserveImageSpace:
                    case PropertyIds.ImageSize:
					case PropertyIds.RightImages:
                        {
							// Make sure the node bounds get recalculated.
							this.MarkNodesForRecalc( this.Nodes );
						}
						break;

						// we need to resort when the comparer changes
					case PropertyIds.SortComparer:
						{
							// A new comparer only matters when a direction is in effect; with any
							// other sort setting the nodes are left in their current order.
							if ( this.SortResolved == SortType.Ascending ||
								this.SortResolved == SortType.Descending )
							{
								// The offset between the first root node and TopNode is captured
								// before sorting so the nodes can be repositioned against the same
								// scroll origin afterwards. Example: first root top at -160 and
								// TopNode top at 0 gives 160, so PositionNodes starts the first
								// root 160 pixels above the client area.
								int topOrigin = this.VScrollOriginOffSet;
								this.RefreshSort( this.Nodes, true );
								// Set back to top.
								if ( this.Nodes.Count > 0 )
									this.TopNode = this.Nodes[0];
								// When not all visible nodes fit, the vertical scroll bar is reset
								// to the start and the active node is scrolled back into view, so
								// re-ordering does not leave it off screen.
								if ( !this.AllVisibleAreNodesInView && this.ActiveNode != null )
								{
									this.ScrollbarControl.VerticalScroll.Value    = 0;
									this.ScrollNodeIntoView( this.ActiveNode, false );
								}
								this.PositionNodes(topOrigin);
								this.PositionNodes(topOrigin);
								// Dirtying the child elements makes the element tree rebuild on
								// the next paint with the new node order.
								this.UIElement.DirtyChildElements(true);
							}//endif asscending or descending
						}
						break;

						// we need to resort when the sort changes
					case PropertyIds.Sort:
						{
							// Same sequence as for the comparer: re-sort from the roots, reset
							// TopNode, bring the active node back into view and reposition, but
							// only when sorting is Ascending or Descending.
							if ( this.SortResolved == SortType.Ascending ||
								this.SortResolved == SortType.Descending )
							{
								int topOrigin = this.VScrollOriginOffSet;
								this.RefreshSort( this.Nodes, true );
								// Set back to top.
								if ( this.Nodes.Count > 0 )
									this.TopNode = this.Nodes[0];
								if ( !this.AllVisibleAreNodesInView && this.ActiveNode != null )
								{
									this.ScrollbarControl.VerticalScroll.Value    = 0;
									this.ScrollNodeIntoView( this.ActiveNode, false );
								}
								this.PositionNodes(topOrigin);
								this.PositionNodes(topOrigin);
								this.UIElement.DirtyChildElements(true);
							}
						}
						break;
				}//end switch
			}
			// refresh the scrollbars whenever properties are changed
			this.ScrollbarControl.SetVerticalDirty( true );
			this.ScrollbarControl.SetHorizontalDirty( true );
			// notify the parent of the source of the change
			// if that source is one of our sub objects
			// 
			if ( propChangeInfo.Source == this.overrideObject )
				this.NotifyPropChange( PropertyIds.Override, propChangeInfo );
			else if ( this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance )
				this.NotifyPropChange( PropertyIds.Appearance, propChangeInfo );
			else if ( propChangeInfo.Source == this.appearanceCollection )
				this.NotifyPropChange( PropertyIds.Appearances, propChangeInfo );
			else if ( propChangeInfo.Source == this.nodes )
				this.NotifyPropChange( PropertyIds.Nodes, propChangeInfo );
			else if ( propChangeInfo.Source == this.nodeLevelOverrides )
				this.NotifyPropChange( PropertyIds.NodeLevelOverrides, propChangeInfo );
            else if (propChangeInfo.Source == this.scrollBarLook)
                this.NotifyPropChange(PropertyIds.ScrollBarLook, propChangeInfo);

		}
		
		#endregion SubObjectPropChangeHandler

		#region Protected Properties/Methods

		/// <summary>
		/// Invoked when a property has been changed.
		/// </summary>
		/// <param name="e">A <see cref="PropertyChangedEventArgs"/> with event data.</param>
		protected override void OnPropertyChanged( PropertyChangedEventArgs e )
		{
			// Refresh work is skipped before the window handle exists and while deserializing; the
			// base call at the end still runs, so change listeners are notified in every case.
			if ( this.Created && this.isDeserializing == false)
			{
				// We also need to refresh the control if the source is this control.
				//
                if ( e.ChangeInfo.Source == this &&
					e.ChangeInfo.PropId is PropertyIds )
				{
					// Only changes whose source is the tree itself are sorted by id; changes
					// coming from elsewhere simply dirty all child elements.
					PropertyIds propId = (PropertyIds)e.ChangeInfo.PropId;
					switch ( propId )
					{
						// These settings affect neither layout nor drawing, so nothing is
						// invalidated.
						case PropertyIds.LabelEdit:
						case PropertyIds.PathSeparator:
							break;
						// Only the painted highlight changes, so a repaint is enough without
						// rebuilding child elements.
						case PropertyIds.HideSelection:
							this.UIElement.Invalidate();
							break;
						
						case PropertyIds.ActiveNodeAppearance:
						case PropertyIds.ExpandedNodeAppearance:
						case PropertyIds.HotTrackingNodeAppearance:
						case PropertyIds.NodeAppearance:
						case PropertyIds.SelectedNodeAppearance:
						case PropertyIds.Appearance:
							{
								bool resizeNodes = false;

								// Check to see if it's a node level appearance that's changing.
								//
								Infragistics.Shared.PropChangeInfo trigger = e.ChangeInfo.Trigger;
								// Trigger is the inner change that caused this notification; it
								// identifies which appearance property changed inside the node
								// appearance.
								if ( trigger != null && trigger.PropId is AppearancePropIds )
								{
									AppearancePropIds appearanceProepId = (AppearancePropIds)trigger.PropId;
									switch ( appearanceProepId )
									{
										// These can affect node sizes so resize the nodes.
										// 
										case AppearancePropIds.BackColor:
										case AppearancePropIds.ForeColor:
										case AppearancePropIds.FontData:
											resizeNodes = true;
											break;
									}
								}

								// Other appearance changes, such as images or alignment, only
								// dirty the elements without forcing node sizes to be
								// recalculated.
								if ( resizeNodes )
									this.MarkNodesForRecalc( this.Nodes );

								// Dirty all chid element.
								this.UIElement.DirtyChildElements( true );

								break;
							}

						default:
							// Any other tree property rebuilds the child elements on the next
							// paint.
							this.UIElement.DirtyChildElements( true );
							break;
					}
				}
				else
					this.UIElement.DirtyChildElements( true );
			}

			base.OnPropertyChanged( e );
		}

		#endregion Protected Properties/Methods

        #region Nodes

        #region RefreshSort

        /// <summary>
        /// Sorts the nodes using the currently specified sorting and SortComparer, immediately refreshing the tree.
        /// </summary>
		/// <remarks>
        /// Sorting will not occur unless the Sort property is set to SortType.Ascending or SortType.Descending, or
        /// a custom SortComparer has been specified for the node level or tree. 
		/// </remarks>
        public void RefreshSort()
        {
            // Sorts every level, starting with the root collection.
            this.RefreshSort(this.Nodes, true);
        }

		/// <summary>
        /// Sorts the nodes in the target TreeNodesCollection, immediately refreshing the tree.
        /// </summary>
        /// <param name="nodes">A reference to the nodes to sort.</param>
		/// <remarks>
        /// Sorting will not occur unless the Sort property is set to SortType.Ascending or SortType.Descending, or
        /// a custom SortComparer has been specified for the node level or tree. 
		/// </remarks>
        public void RefreshSort(TreeNodesCollection nodes)
        {
            this.RefreshSort(nodes, true);
        }

		/// <summary>
        /// Sorts the nodes in the target TreeNodesCollection, immediately refreshing the tree, recursing through the tree's descendants as defined by the recursive flag.
        /// </summary>
        /// <param name="nodes">A reference to the nodes to sort.</param>
        /// <param name="recursive">If true, sort child nodes to arbitrary depth; otherwise, child nodes are not sorted. </param>
		/// <remarks>
        /// Sorting will not occur unless the Sort property is set to SortType.Ascending or SortType.Descending, or
        /// a custom SortComparer has been specified for the node level or tree. 
		/// </remarks>
        public void RefreshSort(TreeNodesCollection nodes, bool recursive)
        {
            // All public overloads that take a collection end here.
            this.DoRecursiveSort(nodes, recursive);
        }

        /// <summary>
        /// Sorts the child nodes at specified level in the tree, immediately refreshing the tree.
        /// </summary>
		/// <remarks>
        /// Sorting will not occur unless the Sort property is set to SortType.Ascending or SortType.Descending, or
        /// a custom SortComparer has been specified for the node level or tree. 
		/// </remarks>
        public void RefreshSort(int level)
        {
            // Sorts only the collections at the requested level, then dirties the element tree
            // once for the whole operation.
            this.RecursiveSortIfNeeded(this.Nodes, level);
			if ( this.nodes.Control != null && this.nodes.Control.UIElement != null )
				this.nodes.Control.UIElement.DirtyChildElements( true );
        }

        /// <summary>
        /// Depth first: a collection is sorted before its children are visited. Collections whose
        /// SortResolved is None keep their order but are still recursed into, so a sorted level
        /// below an unsorted one is still handled. With recursive false only the given collection
        /// is sorted and the element tree is dirtied before returning.
        /// </summary>
        private void DoRecursiveSort(TreeNodesCollection col, bool recursive)
        {
            if (col.SortResolved != SortType.None)
            {
                col.DoActualSort();
            }
            if (!recursive)
            {
				col.Control.UIElement.DirtyChildElements( true );
                return;
            }

            for (int i = 0; i < col.Count; i++)
            {
                this.DoRecursiveSort(col[i].Nodes, recursive);
            }

			if ( col.Control != null && col.Control.UIElement != null )
				col.Control.UIElement.DirtyChildElements( true );
        }

		/// <summary>
		/// Walks the whole tree but sorts only collections whose first node sits at the requested
		/// level and whose SortResolved is not None. Example: level 1 sorts the children of each
		/// root node. Empty collections are skipped because their level cannot be read from a first
		/// node.
		/// </summary>
		private void RecursiveSortIfNeeded( TreeNodesCollection col, int level )
		{
			if ( col.Count > 0 && col[0].Level == level
				&& col.SortResolved != SortType.None )
				col.DoActualSort();

			for (int i = 0; i < col.Count; i++)
				RecursiveSortIfNeeded( col[i].Nodes, level );
		}

        /// <summary>
        /// Resets the sort order of the root collection and of each root node's direct children;
        /// deeper levels are not visited.
        /// </summary>
        private void ResetNodeSorts(System.Collections.IComparer comparer)
        {
            this.Nodes.ResetSortOrder();
            for (int i = 0; i < this.Nodes.Count; i++)
            {
                this.Nodes[i].Nodes.ResetSortOrder();
            }
        }

        private void ResetNodeSorts()
        {
            this.ResetNodeSorts(null);
        }
		#endregion RefreshSort

		#endregion Nodes

        #region About

        /// <summary>
		/// Returns an AboutBox for the control
		/// </summary>
		[ LocalizedDescription("LD_UltraTree_P_About") ]
		[ LocalizedCategory("LC_Design")]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ DesignOnly(true) ]
		[ ParenthesizePropertyName(true)]
		[ Editor( typeof( Infragistics.Shared.AboutDialogEditor ), typeof( System.Drawing.Design.UITypeEditor ) ) ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden )]
		public object About
		{
			get
			{
				// Always null; the property exists only so the design-time About dialog editor can
				// be opened from the property grid.
				return null;
			}
		}

		#endregion

        #region IUltraLicensedComponent interface

		UltraLicense IUltraLicensedComponent.License
		{
			// Explicit interface member; the licence is reachable only through
			// IUltraLicensedComponent.
			get { return this.ultraLicense; }
		}

		#endregion

        #region TimerTick

		/// <summary>
		/// Marks both scroll bars dirty and then updates them, so both are recomputed together on
		/// each tick.
		/// </summary>
		private void TimerTick(object sender, EventArgs e)
		{
			this.ScrollbarControl.SetVerticalDirty( true );
			this.ScrollbarControl.SetHorizontalDirty( true );
			this.ScrollbarControl.UpdateHorizontalScrollBar();
			this.ScrollbarControl.UpdateVerticalScrollBar();
		}  
		#endregion // TimerTick

        #region OnPaint

		/// <summary>
		/// Draws the element hierachy
		/// </summary>
		/// <param name="pe">The PaintEventArgs that contains the event data.</param>
		protected override void OnPaint(PaintEventArgs pe)
		{
			// No need to do this work if we are going to throw away the graphics anyway
			if (this.IsUpdating)
				return;

			// Painting goes through the control UI element tree. The third argument is true only
			// when the DoubleBuffer style is off.
			this.ControlUIElement.Draw( pe.Graphics, pe.ClipRectangle, !this.GetStyle( ControlStyles.DoubleBuffer ), this.AlphaBlendEnabled );
		}

        /// <summary>
		/// Gets the <see cref="Infragistics.Win.ControlUIElementBase"/>.
		/// </summary>
        protected override ControlUIElementBase ControlUIElement
		{
			// The base class draws and hit-tests through this property, so it always returns the
			// lazily created tree element.
			get { return this.UIElement; }
		}

		#endregion OnPaint

		#region UIElement

		/// <summary>
        /// Returns the <see cref="UltraTreeUIElement"/> of the <see cref="UltraTree"/>.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public UltraTreeUIElement UIElement
		{
			get 
			{
				// Created on first access; the tree passes itself so the element can read nodes
				// and settings when it builds its children.
				if ( this.uiElement == null )
				{
					this.uiElement = new UltraTreeUIElement( this );
				}
				
				return this.uiElement;
			}
		}

		#endregion UIElement

		#region BorderStyle

		/// <summary>
		/// Border style of the UltraTree control.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_Ultratree_P_BorderStyle") ]
		public UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyle; }
			set 
			{
				if ( value != this.borderStyle )
				{
					// Values outside the enum, for example an integer cast to the enum type, are
					// rejected before anything is stored.
					if ( !Enum.IsDefined( typeof( UIElementBorderStyle), value ) )
						throw new ArgumentException(ResourceStringManager.GetString("LE_ArgumentException_20"));

					this.borderStyle = value;

					// Refresh repaints synchronously so the new border is visible at once.
					this.Refresh();
					this.NotifyPropChange( PropertyIds.BorderStyle );
				}
			}
		}

		/// <summary>
		/// Returns a flag indicating whether the BorderStyle needs to be serialized (persisted).
		/// Used at design time by the property browser to show the value in bold when the property
		/// has been set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeBorderStyle()
		{
			// Persisted only when it differs from UIElementBorderStyle.Default.
			return this.borderStyle != UIElementBorderStyle.Default;
		}

		/// <summary>
		/// Resets BorderStyle to its default value, which is UIElementBorderStyle.Default.
		/// This is called at design time by the property browser.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetBorderStyle()
		{
			this.BorderStyle = UIElementBorderStyle.Default;
		}
		#endregion BorderStyle

		#region BackColor

		/// <summary>
		/// This property is not supported as it is *hidden* at design-time and &quot;run-time&quot;.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public Color BackColor
		{
            // Always reports Color.Empty and throws on assignment, hiding the inherited property.
            // The background colour is resolved from Appearance in ResolveAppearance, with
            // SystemColors.Window as the fallback.
            get { return Color.Empty; }
			set { throw new NotSupportedException(ResourceStringManager.GetString("LE_NotSupportedException_21")); }
		}

		#endregion // BackColor

        #region ForeColor

        /// <summary>
		/// This property is not supported as it is *hidden* at design-time and &quot;run-time&quot;.
        /// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Color ForeColor
		{
            // Always reports Color.Empty and throws on assignment; text colours come from the
            // appearances instead.
            get { return Color.Empty; }
			set { throw new NotSupportedException(ResourceStringManager.GetString("LE_NotSupportedException_22")); }
		}

		#endregion // ForeColor

		#region Text

		/// <summary>
		/// This property is not supported as it is *hidden* at design-time and &quot;run-time&quot;.
        /// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public string Text
		{
			// The tree has no text of its own: reading returns an empty string and assigning
			// throws.
			get { return ""; }
			set { throw new NotSupportedException(ResourceStringManager.GetString("LE_NotSupportedException_23")); }
		}
		#endregion // Text

		#region Cursor

		/// <summary>
		/// This property is not supported as it is *hidden* at design-time and &quot;run-time&quot;.
        /// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Cursor Cursor
		{
			// Reading returns null and assigning throws; the inherited cursor is not exposed
			// through this property.
			get { return null; }
			set { throw new NotSupportedException(ResourceStringManager.GetString("LE_NotSupportedException_24")); }
		}

		#endregion // Cursor

		#region BackgroundImage

		/// <summary>
		/// This property is not supported as it is *hidden* at design-time and &quot;run-time&quot;.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public override System.Drawing.Image BackgroundImage
		{
			get 
			{
				// Only the attributes change here; the value still passes straight through to the
				// base control.
				return base.BackgroundImage;
			}
			set 
			{
				base.BackgroundImage = value;
			}
		}
		#endregion // BackgroundImage

		#region DefaultSize

		/// <summary>
		/// Determines the default size of the control.
		/// </summary>
		[ Browsable(false) ]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected override Size DefaultSize
		{ 
			// Size used for a newly dropped control, in pixels.
			get { return new Size(121, 97); }
		}

		#endregion DefaultSize

		#region Appearance

		/// <summary>
		/// Returns or sets a collection of properties that can be inherited by 
		/// all objects contained by the widget.
		/// </summary>
		/// <remarks>
		/// <para class="body">This property is used to set and retrieve the Appearance object for the widget itself.</para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraTree_P_Appearance") ]
		[ LocalizedCategory("LC_Appearance")]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase Appearance
		{
			get
			{
				// The holder is created on first access and hooked to the change handler, so edits
				// to the root appearance reach OnSubObjectPropChanged and are forwarded as
				// Appearance changes.
				if ( this.appearanceHolder == null )
				{ 
					this.appearanceHolder = new AppearanceHolder();

					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// The holder is pointed at the Appearances collection on every read, so an
				// appearance shared from the collection can be resolved.
				this.appearanceHolder.Collection = this.Appearances;
				return this.appearanceHolder.Appearance;
			}
			set
			{
				// If the value is different, create a new 
				// appearance and assign it. This will also
				// cause the collection to reference it.
				//
				if ( this.appearanceHolder == null ||
					 this.appearanceHolder.HasAppearance == false ||
					 value != this.appearanceHolder.Appearance )
				{
					// The setter creates the holder the same way as the getter, so assignment
					// works before the property has ever been read.
					if ( this.appearanceHolder == null )
					{ 
						this.appearanceHolder = new AppearanceHolder();

						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.appearanceHolder.Collection = this.Appearances;
					// Assigning through the holder also makes the collection reference the
					// appearance.
					this.appearanceHolder.Appearance = value;
					this.NotifyPropChange( PropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// Returns the collection of Appearance objects used by the control.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_Appearances") ]
		public AppearancesCollection Appearances
		{
			get
			{
				if ( this.appearanceCollection == null )
				{ 
					// The collection is owned by the tree and hooked so edits to any of its
					// appearances reach OnSubObjectPropChanged.
					this.appearanceCollection = new AppearancesCollection( this );
					this.appearanceCollection.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.appearanceCollection;
			}
		}

        /// <summary>
        /// Indicates that the owner has an appearance.
        /// </summary>
        [Browsable(false)]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
        public bool HasAppearance
		{
			// False both when no holder exists yet and when the holder exists but carries no
			// appearance.
			get { return this.appearanceHolder != null && this.appearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns true if the Appearance property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the Appearance property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeAppearance()
		{
			// Persisted only when an appearance exists and the holder itself reports changed
			// values.
			return this.HasAppearance && appearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Reset the Appearance property to its default value.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeAppearance"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAppearance()
		{
			// If the appearance is in use, clear it.
			//
			if ( this.HasAppearance )
			{
				// Clears the held appearance and notifies listeners; nothing happens when no
				// appearance is in use.
				appearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.Appearance );

			}
		}

		internal void ResolveAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Merges the tree appearance into appData for the requested properties, then fills
			// back and border colours from system colours if they are still unset. Every property
			// it supplies is cleared from requestedProps so later steps do not overwrite it.
			// Example: requesting BackColor with no appearance set yields SystemColors.Window and
			// removes BackColor from the flags.
			if ( this.HasAppearance )
				AppearanceData.MergeAppearance( ref appData, this.appearanceHolder.Appearance.Data, ref requestedProps );

			// Resolve the color, if not set colors from the system.
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appData.BackColor = SystemColors.Window;
				requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
			}

			if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appData.BorderColor = SystemColors.WindowFrame;
				requestedProps = requestedProps & ~AppearancePropFlags.BorderColor;
			}
		}

		/// <summary>
		/// Returns true if one or more of the Appearance objects in the
		/// Appearances collection property have been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the
		/// Appearances property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		/// <seealso cref="ResetAppearances"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeAppearances()
		{
			// Any appearance in the collection, even an unchanged one, makes the collection
			// persist.
			if ( this.appearanceCollection != null )
			{
				if ( this.appearanceCollection.Count > 0 )
					return true;
			}
			return false;
		}

		/// <summary>
		/// Resets all the Appearance objects in the
		/// Appearances collection property to their default values.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeAppearances"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAppearances()
		{
			// Nothing to clear when the collection was never created.
			if ( this.appearanceCollection != null )
				this.appearanceCollection.Clear();
		}

		#endregion Appearance

		#region Nodes

		/// <summary>
		/// Returns or sets root collection of items contained the control.
		/// </summary>
		/// <remarks>
		/// <para class="body">If the assigned <see cref="TreeNodesCollection"/> belongs to another control, a copy of it is assigned.</para>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTree_P_Nodes")]
        [Editor(typeof(Infragistics.Win.UltraWinTree.TreeNodeEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		public TreeNodesCollection Nodes
		{
			get
			{
				// Root collection created with no parent node and hooked for change notifications.
				if ( this.nodes  == null )
				{
					this.nodes = new TreeNodesCollection(this, null);
					this.nodes.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.nodes;
			}
			set
			{
				if ( this.nodes != value )
				{
					// In case the new nodes collection is from another 
					// control clone it so that the original collection is 
					// still intact
					TreeNodesCollection clonedNodes = null;
					
					// A collection owned by another tree is copied through CloneSerializableObject
					// with the tree's serialization binder, so the other tree keeps its nodes. A
					// collection with no owner, or one already owned by this tree, is used as it
					// is.
					if ( value.Control != null && value.Control != this )
					{	// clone the nodes collection
						clonedNodes = DisposableObject.CloneSerializableObject( value, new Infragistics.Win.UltraWinTree.Serialization.Binder() ) as TreeNodesCollection;
					}
					else
						clonedNodes = value;

					// if we have nodes then remove the property change notifications on
					// the original collection
					//
					if ( this.nodes != null )
					{
						// The old collection is unhooked first so it no longer raises changes into
						// this tree.
						this.nodes.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					}
					
					this.nodes = clonedNodes;

					if ( this.nodes != null )
					{
						this.nodes.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						// Attaches the collection and its nodes to this tree after the change
						// handler is hooked.
						this.nodes.InitializeParent( this );
					}

					this.NotifyPropChange( PropertyIds.Nodes );
				}

			}
		}

		/// <summary>
		/// Returns true if one or more of the items in
		/// the Nodes collection property have been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the
		/// Nodes property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		/// <seealso cref="ResetNodes"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeNodes()
		{
			// Two or more root nodes always persist; a single root persists only if it reports
			// that it needs serialization, and an empty tree persists nothing.
			if ( this.Nodes.Count > 1 )
				return true;
			if ( this.Nodes.Count == 1 && this.nodes[0].NeedsSerialization() )
				return true;
			return false;
		}

		/// <summary>
		/// Resets all the items in the
		/// Nodes collection property to their default values.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeNodes"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetNodes()
		{
			if ( this.nodes != null )
			{
				// Clears the root nodes and dirties the elements only if the element tree already
				// exists.
				this.nodes.Clear();
			
				if ( this.uiElement != null )
				{
					this.uiElement.DirtyChildElements();
				}

				this.NotifyPropChange( PropertyIds.Nodes );
			}
		}
		#endregion Nodes

		#region AllocateNodeIndex
		internal int AllocateNodeIndex()
		{
			// Returns the current counter and then advances it, so successive calls yield 0, 1, 2
			// and so on after a reset.
			int index = this.nextNodeIndex;
			this.nextNodeIndex++;

			return index;
		}
		#endregion AllocateNodeIndex

	#region ActiveNode

		/// <summary>
		/// Returns or sets the node with keyboard focus.
		/// </summary>
		[Browsable(false)]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public UltraTreeNode ActiveNode
		{
			get
			{
				// With no node activated explicitly, the first root node is reported as active, so
				// ActiveNode is null only when the tree has no root nodes.
				if ( this.activeNode == null &&
					this.Nodes.Count > 0 )
				{
					return this.nodes[0];
				}
				else
					return this.activeNode;
			}
			set
			{
				// NotifyPropChange runs even when SetActiveNode declined or cancelled the change.
				this.SetActiveNode( value );
				this.NotifyPropChange( PropertyIds.ActiveNode );

			}
		}

		internal bool SetActiveNode( UltraTreeNode value )
		{
			// Nodes of another tree are rejected outright; null is allowed and clears the active
			// node.
			if ( value != null && value.Control != this)
			{
				throw new ArgumentException( ResourceStringManager.GetString("LE_ArgumentException_25") );
			}

			// Returns true only when a BeforeActivate handler cancels. A disabled node or the node
			// that is already active is ignored silently and returns false, which callers read as
			// not cancelled.
			if ( null != value && ! value.EnabledResolved )
				return false;

			if ( this.activeNode == value )
				return false;

            CancelableNodeEventArgs e = new CancelableNodeEventArgs(value);
			
			// Fire BeforeActivate event.
			//
			this.RaiseTreeEvent( TreeEventIds.BeforeActivate, e );
			if ( e.Cancel )
				return true;

			// If a label edit is in progress end it prior to deactivation.
			if ( this.activeNode != null && this.activeNode.IsEditing )
			{
				// Commits the pending label edit before the active node changes; false means not
				// cancelling, as ExitEditModeAndSave uses it.
				this.activeNode.EndEdit(false);
			}

			// The old node is read through the property, so with no explicit active node it is the
			// first root node that may be redrawn.
			UltraTreeNode oldNode		= this.ActiveNode;
			this.activeNode				= value;

			// Nodes without an active-node appearance look the same whether active or not, so only
			// nodes that have one get a size recalculation and a redraw.
			bool redrawOld				= ( oldNode != null &&
											oldNode.HasActiveNodeAppearance ) ? true : false;
			bool redrawNew				= ( this.activeNode != null &&
											  this.activeNode.HasActiveNodeAppearance ) ? true : false;

			// invalidate the node sizes if needed
			if ( redrawNew || redrawOld )
			{
				if ( redrawNew )
					this.activeNode.RecalcSize = true;

				if ( redrawOld )
					oldNode.RecalcSize = true;

				this.uiElement.DirtyChildElements( true );
			}

			// Fire AfterActivate event
			//
			NodeEventArgs ne = new NodeEventArgs( value );
			// AfterActivate fires whether or not anything had to be redrawn.
			this.RaiseTreeEvent( TreeEventIds.AfterActivate, ne );

			
			return false;
		}

		internal void ScrollNodeIntoView( UltraTreeNode node, bool horizontal )
		{
            if (node == null)
                return;

			// An empty rectangle means the node has not been laid out yet, so the element tree is
			// verified once to compute its bounds.
			Rectangle rect = node.Bounds;

			if ( rect.IsEmpty )
			{
				this.UIElement.VerifyChildElements();

				rect = node.Bounds;
			}

			// Adjust the top node only if this node is not in the visible area.
			//
			if ( ! this.IsNodeFullyVisible( node ) && this.BottomVisibleNode != null )
				this.TopNode = node;

			if ( horizontal )
			{
				Rectangle viewableRect = this.ViewableArea;

				if ( rect.Right > viewableRect.Right || rect.Left < viewableRect.Left )
				{
					// The horizontal offset is shifted by the node's left coordinate. Example:
					// offset 40 and a node left at -25 gives an offset of 15.
					int tempHScroll = this.ScrollbarControl.HScrollPosition;
					tempHScroll += rect.Left;
					this.ScrollbarControl.HScrollPosition = tempHScroll;
				}
			}

			// Verifying again rebuilds the elements after any TopNode or horizontal change so
			// bounds are current when the caller continues.
			this.UIElement.VerifyChildElements();
		}

		#endregion ActiveNode

        #region HotTrackingNode

        /// <summary>
        /// Gets or sets the node that is currently under the mouse cursor if HotTracking is enabled.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public UltraTreeNode HotTrackingNode
        {
            get 
            {
                // Updated through SetHotTrackingNode from both the setter and internal callers.
                return this.hotTrackingNode;
            }
            set
            {
                this.SetHotTrackingNode( value );
            }
        }

        internal bool SetHotTrackingNode( UltraTreeNode node )
        {
            // Throw exception if a wrong node is being set as hot tracking node.
            //
            if ( null != node && node.Control != this )
			{
				// Only nodes of this tree, or null to clear, are accepted.
				throw new ArgumentException( ResourceStringManager.GetString("LE_ArgumentException_25") );
			}

			if ( this.hotTrackingNode == node )
				return false;

			UltraTreeNode temp = this.hotTrackingNode;
            this.hotTrackingNode = node;

			// Only nodes with a hot-tracking appearance change size or look, so only they are
			// recalculated; both the old and the new node are handled.
			bool redrawOld = ( temp != null && temp.HasHotTrackingNodeAppearance ) ? true : false;
			bool redrawNew = ( this.hotTrackingNode != null && this.hotTrackingNode.HasHotTrackingNodeAppearance ) ? true : false;

			if ( redrawNew || redrawOld )
			{
				if ( redrawNew )
					this.hotTrackingNode.RecalcSize = true;
				
				if ( redrawOld )
					temp.RecalcSize = true;

				this.uiElement.DirtyChildElements( true );
			}
            
            // The control is repainted whenever the hot-tracked node changes, with or without a
            // hot-tracking appearance.
            this.Invalidate();
			
			return false;
		}

		#endregion HotTrackingNode

		#region ISelectionManager Implementation

		bool ISelectionManager.ActivateItem( ISelectableItem item )
		{
			// An item that is not a tree node casts to null, which asks SetActiveNode to clear the
			// active node.
			UltraTreeNode node = item as UltraTreeNode;

			// Return true if we end up cancelling the BeforeActivate.
			//
			return this.SetActiveNode( node );
		}
		
        void ISelectionManager.ClearInitialSelection()
		{
			// Later range selections will no longer preserve the nodes captured by
			// SetInitialSelection.
			this.initialSelectedNodes = null;
		}

		void ISelectionManager.DoDragScrollVertical( int scrollValue )
		{
			// Scrolls only while the left button is still held; the pointer position is read from
			// the cursor rather than taken from the caller.
			Point mousePos = new Point( 0, 0 );
			if ( this.IsDragging(ref mousePos ) )
			{
				this.ScrollForDrag( mousePos, scrollValue );
			}
		}

		void ISelectionManager.EnterSnakingMode( ISelectableItem item )
		{
		}

		void ISelectionManager.DoDragScrollHorizontal( int scrollValue )
		{
		}

		bool ISelectionManager.DoesDragNeedScrollVertical( Point mousePos, ref int iScrollValue )
		{
			// No scrolling while the pointer is between the control's top and bottom, or when the
			// end it is beyond already shows the first or last visible node. Otherwise the
			// distance past the edge picks the value: more than 100 pixels gives 40, 30 pixels
			// gives 200 and 5 pixels gives 500, so the value shrinks as the pointer moves farther
			// away.
			if ( mousePos.Y >= this.ClientRectangle.Top && mousePos.Y <= this.ClientRectangle.Bottom )
			{
				return false;
			}
			else if ( mousePos.Y > this.ClientRectangle.Bottom && this.LastVisibleNode.IsInView )
			{
				return false;
			}
			else if ( mousePos.Y < this.ClientRectangle.Top && this.FirstVisibleNode.IsInView )
			{
				return false;
			}
			
			int iDiff = 0;

			if ( mousePos.Y < this.ClientRectangle.Top )
			{
				iDiff = this.ClientRectangle.Top - mousePos.Y;
			}
			else if ( this.ClientRectangle.Bottom < mousePos.Y )
			{
				iDiff = mousePos.Y - this.ClientRectangle.Bottom;
			}
			// The bigger the difference between bottom/top and the 
			// mouse pointer the faster the control should scroll.
			if ( iDiff > 100 )
			{
				iScrollValue = 40;
			}
			else if ( iDiff > 80 )
			{
				iScrollValue = 65;
			}
			else if ( iDiff > 60 )
			{
				iScrollValue = 80;
			}
			else if ( iDiff > 50 )
			{
				iScrollValue = 100;
			}
			else if ( iDiff > 40 )
			{
				iScrollValue = 150;
			}
			else if ( iDiff > 20 )
			{
				iScrollValue = 200;
			}
			else if ( iDiff > 10 )
			{
				iScrollValue = 300;
			}
			else if ( iDiff > 6 )
			{
				iScrollValue = 400;
			}
			else
			{
				iScrollValue = 500;
			}

			return true;
		}

		bool ISelectionManager.DoesDragNeedScrollHorizontal( Point mousePos, ref int iScrollValue )
		{
			// Trees don't support horizontal drag scrolling so always return false
			return false;
		}

		void ISelectionManager.OnMouseUp( ref MouseMessageInfo message )
		{

			// Ends any selection drag, then arms the edit timer of the node under the pointer, if
			// there is one.
			this.isDragging = false;
                        
            UltraTreeNode node = this.GetNodeFromPoint( message.X, message.Y );
			
			if ( node != null )
				node.StartEditTimer();

		}

		Control ISelectionManager.GetControl()
		{
			return this;
		}


		ISelectableItem ISelectionManager.GetPivotItem( ISelectableItem item )
		{
			// The item argument is ignored; the tree keeps a single pivot.
			return this.pivotNode;
		}

		ISelectionStrategy ISelectionManager.GetSelectionStrategy( ISelectableItem item )
		{
			// Resolution order: the single-select strategy at design time, then the filter, the
			// override of the node's parent collection, the node level override, the tree
			// override, and finally the lazily created single-select default. The first non-null
			// result wins; a root node with no overrides gets DefaultSelectionStrategy.
			ISelectionStrategy strategy = null;

			// Use the default selection strategy in design mode.
			//
			if ( this.DesignMode )
				return new SelectionStrategySingle( this );

			if ( null != this.SelectionStrategyFilter )
				strategy = this.SelectionStrategyFilter.GetSelectionStrategy( item );

			if ( null != strategy )
				return strategy;

			UltraTreeNode node = item as UltraTreeNode;

			// See if there is a parent TreeNodesCollection override with strategy.
			//
			if ( null == strategy && null != node )
			{
				TreeNodesCollection nodes = null;
				if ( null == node.Parent )
					nodes = this.Nodes;
				else
					nodes = node.Parent.Nodes;
				
				if ( nodes.HasOverride )
					strategy = nodes.Override.SelectionStrategy;
			}

			// See if there is a node level override with strategy.
			//
			if ( null == strategy && null != node && this.HasNodeLevelOverride( node.Level ) )
				strategy = this.NodeLevelOverrides[node.Level].SelectionStrategy;

			// Check to see if we have a default strategy in the override object.
			//
			if ( null == strategy )
				strategy = this.Override.SelectionStrategy;

			if ( null == strategy )
				strategy = this.DefaultSelectionStrategy;

			return strategy;
		}

		bool ISelectionManager.IsItemSelectableWithCurrentSelection( ISelectableItem item )
		{
			// Restricts multi-selection to siblings of the pivot. With no pivot anything is
			// selectable, and an item that is not a node never is.
			if ( null == this.pivotNode )
				return true;

			UltraTreeNode node = item as UltraTreeNode;
			if ( null == node )
				return false;

			// Only nodes that are siblings of the pivot node can be selected with it.
			//
			if ( node.Parent == this.pivotNode.Parent )
				return true;

			return false;
		}

		bool ISelectionManager.IsMaxSelectedItemsExceeded( ISelectableItem item )
		{
			// There is no limit to the number of nodes that can be selected.
			//
			return false;
		}


		ISelectableItem ISelectionManager.ItemNearestPoint( Point point, ISelectableItem item )
		{
			// Searches only the siblings of the item, walking up when the point is above it and
			// down when below, and returns the first sibling whose vertical span contains the
			// point. A point inside the item itself or in a gap returns null, and expanded
			// children lying between siblings are never returned.
			if ( null == item )
				return null;

			UltraTreeNode node = item as UltraTreeNode;
			
			TreeNodesCollection nodes = null;
			if ( null == node.Parent )
				nodes = this.Nodes;
			else
				nodes = node.Parent.Nodes;

			// Find the sibling node that contains the point.
			//
			int i;
			if ( point.Y < node.Bounds.Top )
			{
				for ( i = node.Index - 1; i >= 0; i-- )
				{
					if ( nodes[i].Bounds.Top <= point.Y )
					{
						if ( nodes[i].Bounds.Bottom >= point.Y )
						{
							return nodes[i];
						}
					}
				}
			}
			else if ( point.Y > node.Bounds.Bottom )
			{
				for ( i = node.Index + 1; i < nodes.Count; i++ )
				{
					if ( nodes[i].Bounds.Top <= point.Y )
					{
						if ( nodes[i].Bounds.Bottom >= point.Y )
						{
							return nodes[i];
						}
					}
				}
			}

			return null;
		}

		bool ISelectionManager.OnDragStart( ISelectableItem item, Point itemPoint )
		{
			// Marks a drag in progress so OnDragHoverTimerTick may expand nodes; OnMouseUp,
			// OnDragEnd and OnMouseMove clear the flag.
			this.isDragging = true;


			// Fire the SelectionDragStart event.
			//
			this.RaiseTreeEvent( TreeEventIds.SelectionDragStart, null );
			
			// Always return false so that the item still gets selected.
			//
			return false;
		}

		void ISelectionManager.OnDragMove( ref MouseMessageInfo message )
		{
		}


		void ISelectionManager.OnDragEnd( bool canceled )
		{
			// Cancelled or not, the drag is over.
			this.isDragging = false;
		}

		bool ISelectionManager.SelectItem( ISelectableItem item, bool deselectingOtherItems )
		{
			// Select and unselect share one helper; the third argument chooses the direction.
			return this.SelectItemInternal( item, deselectingOtherItems, true /* selected */ );
		}
		
        bool ISelectionManager.UnselectItem( ISelectableItem item, bool deselectingOtherItems )
		{
			return this.SelectItemInternal( item, deselectingOtherItems, false /* not selected */ );
		}

		/// <summary>
		/// helper function used by the SelectItem and UnselectItem member functions
		/// </summary>
        /// <param name="item">Node to operate on.</param>
        /// <param name="deselectingOtherItems">Whether other nodes will be deselected.</param>
        /// <param name="selecting">Specifies whether select or unselect operation should
        /// be performed.</param>
        /// <returns>True if the operation is canceled or false otherwise.</returns>
		internal bool SelectItemInternal( ISelectableItem item, bool deselectingOtherItems, bool selecting )
		{
			UltraTreeNode node = item as UltraTreeNode;

			// Disabled nodes and nodes whose select type refuses return false without raising any
			// event, which callers read as not cancelled.
			if ( ! node.EnabledResolved )
				return false;

            // Only select / unselect nodes if their select type allows it.
			if ( ! node.CanSelect( deselectingOtherItems ) )
                return false;

			// Calclulate the new array of selected nodes.
			//
			SelectedNodesCollection newSelectedNodesList = this.BuildSelection( node, deselectingOtherItems, selecting );

			bool newSelectedNodesListCreated = this.ApplySelection( item.GetType(), newSelectedNodesList );

			if ( newSelectedNodesListCreated )
				return true;

			return false;
		}

		internal SelectedNodesCollection BuildSelection( UltraTreeNode item, bool deselectingOtherItems, bool selecting )
		{
			// Starts from a copy of the current selection unless others are being deselected, then
			// adds or removes the item. Example: current {A, B}; selecting C while keeping others
			// gives {A, B, C}, while unselecting B gives {A}.
			SelectedNodesCollection selectedNodesList = new SelectedNodesCollection( );

			if ( false == deselectingOtherItems && null != this.selectedNodes && this.selectedNodes.Count > 0 )
			{
				// add the currently selected nodes
				//
				foreach ( UltraTreeNode selectedNode in this.selectedNodes )
				{
					selectedNodesList.AddNode( selectedNode );
				}
			}

			if ( selecting )
			{
				// add the clicked node
				//
				selectedNodesList.AddNode( item );
			}
			else
			{
				// remove the clicked node
				//
				selectedNodesList.RemoveNode( item );
			}
			return selectedNodesList;
		}

		internal SelectedNodesCollection BuildRangeSelection( UltraTreeNode item, bool deselectingOtherItems, bool selecting )
		{
			SelectedNodesCollection selectedNodesList = new SelectedNodesCollection( );
			// Range selection also builds into a fresh collection for ApplySelection to swap in.
			this.AddRangeToSelection( item, ref selectedNodesList, deselectingOtherItems, selecting );
			return selectedNodesList;
		}

		internal void AddRangeToSelection( UltraTreeNode item, ref SelectedNodesCollection selectedNodesList, bool deselectingOtherItems, bool selecting )
		{
			// The range runs between pivot and item among the item's siblings and excludes the
			// pivot itself. Example: pivot at index 2 and item at 5 gives indices 3 to 5; item at
			// 0 gives 0 to 1. When unselecting, range nodes are simply not added, which drops them
			// from the result.
			int index = item.Index;
			int pivot = this.pivotNode.Index;
						
			int topIndex, bottomIndex;

			if ( index != pivot )
			{
				if ( index > pivot )
				{
					topIndex	= pivot + 1;
					bottomIndex	= index;
				}
				else
				{
					topIndex	= index;
					bottomIndex	= pivot - 1;
				}

				if ( selecting )
				{
					TreeNodesCollection siblings;
					if ( null == item.Parent )
						siblings = this.Nodes;
					else
						siblings = item.Parent.Nodes;

					for ( int i=topIndex; i<=bottomIndex; i++ )
					{
						// Only select enabled tree nodes.
						if ( siblings[i].Enabled )
							selectedNodesList.AddNode( siblings[i] );
					}
				}
			}
			else
			{
				// Clicking the pivot itself makes a one-node range at its index.
				topIndex = bottomIndex = index;
			}

			// The pivot is added only if it is already selected, so extending a range never
			// selects a pivot that was left unselected.
			if ( this.pivotNode.Selected )
			{  
				if ( selecting )
					selectedNodesList.AddNode( this.pivotNode );
			}

			// preserve the selected nodes if we are not deselecting others
			//
			if ( false == deselectingOtherItems && null != this.initialSelectedNodes )
			{
				// Nodes selected before the gesture are kept when they lie outside the range; when
				// unselecting, the pivot's index is excluded as well.
				foreach ( UltraTreeNode currentNode in this.initialSelectedNodes )
				{
					int existingNodeIindex = currentNode.Index;

					// don't add nodes that are in the range or the inital pivot node
					//
					if ( ( existingNodeIindex < topIndex || existingNodeIindex > bottomIndex ) && 
						( selecting || existingNodeIindex != pivot) )
						selectedNodesList.AddNode( currentNode );
				}
			}
		}

		/// <summary>
		/// Fires the BeforeSelect event and, unless it is cancelled, applies the new selection
		/// and fires the AfterSelect event.
		/// </summary>
		/// <param name="initiatedByType">The type of the item that initiated the selection.</param>
		/// <param name="nodesToSelect">The new selected nodes.</param>
		/// <returns>true if the selection was cancelled.</returns>
		internal bool ApplySelection( Type initiatedByType, SelectedNodesCollection nodesToSelect )
		{
            // BeforeSelect handlers see the proposed collection and can cancel before any node
            // changes state; a cancel returns true.
            BeforeSelectEventArgs beforeSelectEventArgs = new BeforeSelectEventArgs(nodesToSelect);

            this.RaiseTreeEvent(TreeEventIds.BeforeSelect, beforeSelectEventArgs);

            if (beforeSelectEventArgs.Cancel == true)
                return true;

            // unselect the old ones.
            if (null != this.selectedNodes)
            {
                // All old nodes are cleared before the new ones are set, so a node present in both
                // collections ends up selected.
                foreach (UltraTreeNode currentNode in this.selectedNodes)
                {
                    currentNode.SetSelectedInternal(false);
                }
            }

            // select the new ones.
            foreach (UltraTreeNode currentNode in nodesToSelect)
            {
                currentNode.SetSelectedInternal(true);
            }

            // The new collection object replaces the old one, so a reference taken earlier, such
            // as initialSelectedNodes, keeps the previous contents.
            this.selectedNodes = nodesToSelect;

            SelectEventArgs e = new SelectEventArgs(nodesToSelect);

            this.RaiseTreeEvent(TreeEventIds.AfterSelect, e);

			return false;
		}

		void ISelectionManager.SetPivotItem( ISelectableItem item, bool isRangeSelect )
		{
			// Keeps the existing pivot while extending a range; a plain click moves the pivot to
			// the clicked item.
			ISelectableItem pivotItem = this.pivotNode;
			
			// Keep the existing pivot item when selecting a range.
			if ( isRangeSelect && null != pivotItem )
				return;

			this.pivotNode = item as UltraTreeNode;
		}

		void ISelectionManager.SetInitialSelection( ISelectableItem item )
		{
			// Stores a reference, not a copy. ApplySelection replaces selectedNodes with a new
			// collection rather than editing it, so the snapshot keeps the nodes selected when the
			// gesture began.
			this.initialSelectedNodes = this.selectedNodes;
		}

		void ISelectionManager.TranslateItem( ref ISelectableItem item )
		{
		}

		bool ISelectionManager.SelectRange( ISelectableItem node, bool deselectingOtherItems )
		{
			// Range select and unselect share one helper; the third argument chooses the
			// direction.
			return this.SelectRangeInternal( node, deselectingOtherItems, true );
		}

		bool ISelectionManager.UnselectRange( ISelectableItem node, bool deselectingOtherItems )
		{
			return this.SelectRangeInternal( node, deselectingOtherItems, false );
		}

        /// <summary>
        /// It's a helper function that's used by SelectRange and UnselectRange functions.
        /// </summary>
        /// <param name="node">Node to select.</param>
        /// <param name="deselectingOtherItems">Whether other nodes will be deselected.</param>
		/// <param name="selecting">Specifies whether select or unselect operation is performed.</param>
        /// <returns>True if the operation is canceled or false otherwise.</returns>
		internal bool SelectRangeInternal( ISelectableItem node, bool deselectingOtherItems, bool selecting )
		{
			UltraTreeNode tNode = node as UltraTreeNode;

            // Disabled target nodes end the range operation without raising events.
            if ( !tNode.EnabledResolved )
				return false;

			// Calclulate the new array of selected nodes.
			//
			SelectedNodesCollection newSelectedNodesList = this.BuildRangeSelection( tNode, deselectingOtherItems, selecting );

			bool newSelectedNodesListCreated = this.ApplySelection( node.GetType(), newSelectedNodesList );

			if ( newSelectedNodesListCreated )
				return true;

			return false;
		}
		#endregion ISelectionManager Implementation

		#region ActiveNode Persistence

		/// <summary>
		/// Returns true if the ActiveNode property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the ActiveNode property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeActiveNode()
		{
			// Persisted only when a node was activated explicitly; the first-root fallback of the
			// getter does not count.
			return this.activeNode != null;
		}

		/// <summary>
		/// Resets ActiveNode to its default value which is null.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeActiveNode"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetActiveNode()
		{
			// Writes the field directly, so no BeforeActivate or AfterActivate events are raised.
			this.activeNode = null;
		}
		#endregion ActiveNode Persistence
		
        #region HideSelection

		/// <summary>
		/// Specifies whether the selection is hidden when the control loses focus.
		/// </summary>
		/// <remarks>
		/// <para class="body">If HideSelection is set to false the selection will continue to be displayed as selected when control loses focus.</para>
		/// </remarks>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_HideSelection") ]
		public bool HideSelection
		{
			get { return this.hideSelection ; }
			set 
			{
				if ( this.hideSelection != value )
				{
					// Refresh repaints at once so the selection shows or hides immediately.
					this.hideSelection = value;

					this.Refresh();

					this.NotifyPropChange( PropertyIds.HideSelection );
				}
			}
		}
		#endregion HideSelection

		#region HideSelection Persistence

		/// <summary>
		/// Returns true if the HideSelection property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the HideSelection property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeHideSelection()
		{
			bool bDefault = true;
			// Default is true, so only false persists.
			return ( this.hideSelection != bDefault );
		}

		/// <summary>
		/// Resets HideSelection to its default value which is true.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeHideSelection"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetHideSelection()
		{
			this.hideSelection = true;
		}
		#endregion HideSelection Persistence
    
        #region ImageList

		/// <summary>
		/// Reference to an ImageList control which provides the images used by the UltraTree.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_ImageList") ]
		public System.Windows.Forms.ImageList ImageList
		{
			get { return this.imageList; }
			set 
			{
				if ( this.imageList != value )
				{
					// Storing the list only notifies; node images are resolved from it when
					// elements are next built.
					this.imageList = value;
					this.NotifyPropChange( PropertyIds.ImageList );
				}
			}
		}
		#endregion ImageList

		#region ImageList Persistence
		/// <summary>
		/// Returns true if the ImageList property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the ImageList property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeImageList()
		{
			// Persisted whenever a list is assigned.
			return this.imageList != null;
		}

		/// <summary>
		/// Resets ImageList to its default value which is null.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeImageList"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetImageList()
		{
			// Clears the field without raising a property change.
			this.imageList = null;
		}
		#endregion ImageList Persistence

		#region LeftImagesSize

        /// <summary>
        /// Gets or sets the size of the left images.
        /// </summary>
        [ LocalizedCategory("LC_Appearance")]
        [ LocalizedDescription("LD_UltraTree_P_LeftImagesSize") ]
		public Size LeftImagesSize
		{
			get { return this.leftImagesSize; }
			set
			{
				// A new size changes node measurements, so every node is flagged for recalculation
				// before listeners are notified.
				if ( this.leftImagesSize != value )
				{
					this.leftImagesSize = value;
					// Dirty the size so the new size take effect
					//
					this.MarkNodesForRecalc( this.Nodes );

					this.NotifyPropChange( PropertyIds.LeftImagesSize );
				}
			}
		}

		/// <summary>
		/// Returns true if the LeftImagesSize property has been set to a non-default value.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeLeftImagesSize()
		{
			// The default is 16 by 16 pixels; a change to either dimension persists.
			return this.leftImagesSize.Height != defaultNodeHeight ||
				this.leftImagesSize.Width != defaultNodeHeight;
		}

		#endregion LeftImagesSize
        
		#region Clone

		internal void CloneFrom( UltraTree tree )
		{
			// Null is rejected up front because the source's nodes and settings are read
			// immediately.
			if ( null == tree )
				throw new ArgumentException( "UltraTree control passed as null into CloneFrom" );

			// An empty source clears this tree's nodes; otherwise the source's nodes are
			// deep-cloned into the existing root collection.
			if ( tree.Nodes.Count == 0 )
			{
				this.Nodes.Clear();
			}
			else
			{
				this.Nodes.DeepCloneFrom( tree.Nodes );
			}

			// Then copies a fixed list of control and tree settings; settings not listed here keep
			// their current values.
			this.AllowDrop					= tree.AllowDrop;
			this.AlphaBlendEnabled			= tree.AlphaBlendEnabled;
			this.Anchor						= tree.Anchor;
			this.Appearance					= tree.Appearance;
			this.BackgroundImage			= tree.BackgroundImage;
			this.BindingContext				= tree.BindingContext;
			this.Font						= tree.Font;
			this.Indent						= tree.Indent;
			// The node index counter is copied along with the nodes.
			this.nextNodeIndex				= tree.nextNodeIndex;
			this.NodeConnectorStyle			= tree.nodeConnectorStyle;
			this.NodeConnectorColor			= tree.nodeConnectorColor;
			this.PathSeparator				= tree.PathSeparator;
		}
		#endregion // Clone

        #region Override

		/// <summary>
		/// Returns or sets a collection of properties that determine the color, style, and size of the nodes and their children.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_Override") ]
		public Override Override
		{
			get
			{
				// Created on first access, bound to this tree and hooked for change notifications.
				if ( null == this.overrideObject )
				{
					this.overrideObject = new Override( this );
					this.overrideObject.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.overrideObject;
			}
			set
			{
				// A replaced override is unhooked first; the new one is hooked and attached to
				// this tree so its values apply to it.
				if ( value != this.overrideObject )
				{
					if ( null != this.overrideObject )
					{
						this.overrideObject.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					}

					this.overrideObject = value;

					if ( null != this.overrideObject )
					{
						this.overrideObject.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						this.overrideObject.AttachTree( this );
					}

					this.NotifyPropChange( PropertyIds.Override );
				}
			}
		}
        /// <summary>
        /// Returns a bool indicating whether the Override object has been created.
        /// </summary>
        [ Browsable(false) ]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public bool HasOverride
		{
			// Lets callers test for settings without the getter creating an override.
			get { return ( null != this.overrideObject ); }
		}

		#endregion Override
		#region Override Persistence
		/// <summary>
		/// Returns true if the Override property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the Override property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		protected bool ShouldSerializeOverride()
		{
			// Persisted only when the override exists and reports changed values.
			return this.HasOverride && this.overrideObject.ShouldSerialize();
		}

		/// <summary>
		/// Resets Override to its default value.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeOverride"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetOverride()
		{
			if ( this.HasOverride )
			{
				// Resets the existing override instead of discarding it, so it stays hooked for
				// change notifications.
				this.overrideObject.Reset();
				this.NotifyPropChange( PropertyIds.Override );
			}
		}

		#endregion Override Persistence

		#region ItemHeightResolved

		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable(false) ]
		internal int ItemHeightResolved
		{
			get
			{
				// ShouldSerializeItemHeight on the override serves as the "has been set" test, a
				// pattern every Resolved property in this class follows. Here -1 means no explicit
				// item height was set.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeItemHeight() )
					return this.overrideObject.ItemHeight;
				else
					return -1;
			}
		}

		#endregion ItemHeightResolved
        #region BorderStyleNodeResolved

		/// <summary>
		/// Returns the resolved border style of the nodes.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable(false) ]
		public UIElementBorderStyle BorderStyleNodeResolved
		{
			get
			{
				// Falls back to UIElementBorderStyle.Default when the override leaves the node
				// border unset.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeBorderStyleNode() )
					return this.overrideObject.BorderStyleNode;
				else
					return  UIElementBorderStyle.Default;
			}
		}

		#endregion BorderStyleNodeResolved

		#region RaiseActiveNodeTextChange

		/// <summary>
		/// Fires ActiveNodeTextChange event passing in the ActiveNode.
		/// </summary>
		internal void RaiseActiveNodeTextChange()
		{
			// Skips RaiseTreeEvent and the event manager, and passes the active node as the sender
			// instead of the tree.
			if ( this.ActiveNodeTextChangeEventDelegate != null )
			{
				NodeEventArgs e = new NodeEventArgs( this.ActiveNode );

				this.ActiveNodeTextChangeEventDelegate( this.ActiveNode, e );
			}
		}

		#endregion // RaiseActiveNodeTextChange

		#region DefaultSelectionStrategy

		internal ISelectionStrategy DefaultSelectionStrategy
		{
			get
			{
				// Single-select strategy created once and reused for every node without a more
				// specific strategy.
				if ( null == this.defaultSelectionStrategy )
					this.defaultSelectionStrategy = new SelectionStrategySingle( this );
				
				return this.defaultSelectionStrategy;
			}
		}

		#endregion // DefaultSelectionStrategy

		#region Cursor Helper Methods

        #region IsDragging
        private bool IsDragging( ref Point mousePos )
        {
            // Returns false when the left button is not held; otherwise writes the cursor
            // position, in client coordinates, into mousePos.
            MouseButtons buttonState = MouseButtons.Left;

            if ( ( Control.MouseButtons & buttonState ) != buttonState )
            {
                return false;
            }

            mousePos = this.PointToClient( System.Windows.Forms.Cursor.Position );
            return true;
        } 
        #endregion //  IsDragging

        #region ScrollForDrag

		internal void ScrollForDrag( Point mousePos, int iScrollValue )
        {
            ScrollEventType iType = ScrollEventType.SmallDecrement;

            // The direction comes from whether the pointer is above the control's top or below its
            // bottom; inside that range nothing happens.
            if ( mousePos.Y < this.ClientRectangle.Top )
            {
			    iType = ScrollEventType.SmallDecrement;
            }
            else if( mousePos.Y > this.ClientRectangle.Bottom )
            {
                iType = ScrollEventType.SmallIncrement;
            }
			else
			{
				return;
			}

			// Scroll by the height of the active node.
			int iNodeHeight = this.ActiveNode.Bounds.Height;

			// The step passed with the scroll event is the active node's height.
			ScrollEventArgs scroll = new ScrollEventArgs( iType, iNodeHeight );

			this.ScrollbarControl.OnVerticalScroll( scroll );
		}

		#endregion // ScrollForDrag

        /// <summary>
        /// Invoked when the mouse enters an element of the <see cref="UltraTree"/>.
        /// </summary>
        /// <param name="e">A <see cref="UIElementEventArgs"/> with event data.</param>
        protected override void OnMouseEnterElement(UIElementEventArgs e)
        {
            // When the event manager has this event disabled, the base handler is skipped
            // entirely.
            if (!this.EventManager.ShouldRaise(TreeEventIds.MouseEnterElement))
                return;

            base.OnMouseEnterElement(e);
        }

        /// <summary>
        /// Invoked when the mouse leaves an element of the <see cref="UltraTree"/>.
        /// </summary>
        /// <param name="e">A <see cref="UIElementEventArgs"/> with event data.</param>
        protected override void OnMouseLeaveElement(UIElementEventArgs e)
        {
            // Same suppression rule as for entering an element.
            if (!this.EventManager.ShouldRaise(TreeEventIds.MouseLeaveElement))
                return;

            base.OnMouseLeaveElement(e);
        }

        #endregion // Cursor Helper Methods

        #region IsInputChar Override
        
        /// <summary>
		/// Determines whether the specified character is the input character that the control recognizes.
		/// </summary>
		/// <param name="charCode">The character to test.</param>
		/// <returns>true if the character should be sent directly to the control and not preprocessed; otherwise, false.</returns>
		protected override bool IsInputChar( char charCode )
		{
			// Return false if the alt key is pressed.
			//
			if ( ( Control.ModifierKeys & Keys.Alt ) == Keys.Alt )
				return false;

            // Every character except Alt combinations is claimed as input so it reaches OnKeyPress
            // for type-ahead search; Alt combinations are left to the form's preprocessing.
            return true;
		}
        #endregion IsInputChar Override

		#region Base KeyPress Override

		/// <summary>
        /// Processes a keystroke at the control level.
		/// </summary>
		/// <param name="e">A KeyPressEventArgs that contains the event data.</param>
        protected override void OnKeyPress( System.Windows.Forms.KeyPressEventArgs e )
		{
			// KeyPress handlers run first and can mark the key handled to skip type-ahead search.
			base.OnKeyPress( e );
            if (e.Handled)
            {
                return;
            }
			
			if ( this.ActiveNode != null 
				&& this.ActiveNode.IsEditing == false
				&& this.allowKeyboardSearch )
			{
				// add any text typed to the existing search string
				this.searchString += e.KeyChar.ToString();
				// The search starts at the node after the active one and wraps around; see
				// FindNextNodeByPrefix.
				UltraTreeNode node = this.FindNextNodeByPrefix( this.searchString );

				// When the longer prefix still matches the active node's own text, the active node
				// stays put. Example: active "Apple" and typed "ap" keeps Apple even though
				// "Apricot" later on also matches. A single character always moves to the next
				// match, which cycles through nodes sharing a first letter.
				int stringBufLen = this.searchString.Length;
				bool select = true;
				// see if the next node is a substring of the activenode text
				// if it is don't change the selection
				if ( null != node && stringBufLen > 1
					&& stringBufLen <= node.Text.Length 
					&& stringBufLen <= this.ActiveNode.Text.Length )
				{
					
					string strNodeText = node.Text.Substring(0, stringBufLen ).ToLower();
					string strActiveNode = this.ActiveNode.Text.Substring(0, stringBufLen ).ToLower();

					if ( strNodeText == strActiveNode )
						select = false;

				}
				if ( node != null )
				{
					// only select the node if the new search string is not a subset of the current node
					if ( select )
					{
						// Moves activation through the selection strategy, without shift or
						// control, and scrolls the match into view.
						this.ProcessKeyboardNavigation( node, false, false );
						this.ScrollNodeIntoView( node, true );
					}
				}

				// The timer is created only when absent and is not restarted per keystroke, so the
				// search string clears keyboardSearchTimeout milliseconds after the first
				// character of a burst rather than after the last.
				if ( this.keyboardTimer == null )
				{
					this.keyboardTimer					= Utilities.CreateTimer();
					this.keyboardTimer.Enabled			= false;
					this.keyboardTimer.Interval			= keyboardSearchTimeout;
					this.keyboardTimerTickHandler		= new EventHandler( this.OnKeyboardTimerTick );
					this.keyboardTimer.Tick				+= this.keyboardTimerTickHandler;
					this.keyboardTimer.Enabled			= true;
				}
			}
		}
		#endregion Base KeyPress Override

		#region Base KeyDown Override

		/// <summary>
		/// Processes a keystroke at the control level.
		/// </summary>
		/// <param name="e">A KeyEventArgs that contains the event data.</param>
		protected override void OnKeyDown( KeyEventArgs e )
		{
			// Handlers attached to KeyDown run in the base call and can mark the key handled.
			base.OnKeyDown( e );

            if (e.Handled)
			{
                return;
			}
		}
		#endregion Base KeyDown Override

		#region IScrollBarHost Members

		bool IScrollBarHost.IsScrollbarShown( ScrollBarType barType )
		{
			// Any other bar type is rejected with an exception.
			if ( ScrollBarType.vertical == barType )
			{
				return this.IsVerticalScrollShown;
			}

			if ( ScrollBarType.horizontal == barType )
			{
				return this.IsHorizontalScrollShown;
			}

			throw new ArgumentException( "Invalid ScrollBarType parameter" );
		}

		void IScrollBarHost.DirtyGridElement()
		{
			// The scroll bar asks the host to rebuild its elements after a scroll; this dirties
			// all child elements.
			this.UIElement.DirtyChildElements( true );
		}

		System.Drawing.Rectangle IScrollBarHost.RectInsideBorders
		{
			get 
			{
				// Falls back to the control bounds before the element has been laid out and still
				// has no area.
				Rectangle rect = this.UIElement.RectInsideBorders;
				return rect.Height > 0 && rect.Width > 0 ? rect : this.Bounds;
			}
		}

		int IScrollBarHost.GetRowScrollRegionExtent( ScrollBarType type )
		{
			// The vertical extent is counted in rows: visible node count plus the page size minus
			// 2. Example: 50 visible nodes and a page of 8 gives 56. The horizontal extent is in
			// pixels, taken from RightMostNodePosition.
			if ( type == ScrollBarType.vertical )
			{
				if ( this.visibleNodes != null && this.visibleNodes.Count > 0 )
				{
					return this.visibleNodes.Count + ((IScrollBarHost)this).GetScrollRegionExtent(ScrollBarType.vertical) - 2;
				}
				return 0;
			}
			else if ( type == ScrollBarType.horizontal )
				return this.RightMostNodePosition;

			throw new ArgumentException( "Invalid ScrollBarType parameter" );
		}

		int IScrollBarHost.GetSmallChange( ScrollBarType type )
		{
			// Vertical small change is one row, because vertical positions are row indices;
			// horizontal small change is 16 pixels.
			if ( type == ScrollBarType.vertical )
			{
				return 1;
			}
			else
				return defaultNodeHeight;
		}

		int IScrollBarHost.GetScrollRegionExtent( ScrollBarType type )
		{
			if ( type == ScrollBarType.vertical )
			{	
				// The vertical page size is in rows: viewable height divided by average node
				// height, less one when more than one row fits. Example: 150 pixels at 16 per row
				// gives 9, returned as 8. A zero height returns 0, and horizontally the page size
				// is reported as 0.
				int viewableHeight = this.ViewableArea.Height; 
				if ( 0 == viewableHeight )
					return 0;

				int temp = viewableHeight / this.AverageNodeHeight;
				// subtract one so that the remaining items can fit w/o scrolling
				if ( temp > 1 )
					return temp - 1;

				return temp;
			}
			else
				return 0;
		}

		internal int AverageNodeHeight
		{
			get
			{
				// Total height of the visible nodes divided by their count, using integer
				// division; falls back to 16 when nothing is laid out. Example: 10 nodes spanning
				// 185 pixels gives 18.
				int x = this.visibleNodes.Count;
				int y = x > 0 ? this.LowestNodeBottom : 0;
				
				if ( y == 0 )
					return defaultNodeHeight;
				
				return y / x;
			}
		}

		void IScrollBarHost.HandleScrollEvent( ScrollBarType barType, ScrollEventArgs args, ref int newVal )
		{
			// Raises Scroll first and commits any label edit, then maps the scroll type to a new
			// TopNode. newVal is set to TopNode's index in visibleNodes, so the bar shows the row
			// that is actually at the top.
			this.RaiseTreeEvent( TreeEventIds.Scroll, new TreeScrollEventArgs( barType, args ) );

			// make sure we are not editing when scrolling
            if (this.ActiveNode != null && this.ActiveNode.IsEditing)
                this.ActiveNode.EndEdit(false);

			if ( ScrollBarType.vertical == barType )
			{
				switch ( args.Type )
				{
					case ScrollEventType.SmallIncrement:
					{
						// A small step moves one row and stops at either end of the list.
						int index = this.visibleNodes.IndexOf(this.TopNode);
						if ( index >= this.visibleNodes.Count - 1 )
							break;

						this.TopNode = (UltraTreeNode) this.visibleNodes[index + 1] ;
						break;
					}
					case ScrollEventType.SmallDecrement:
					{
						int index = this.visibleNodes.IndexOf(this.TopNode);
						if ( index <= 0 )
							break;

						this.TopNode = (UltraTreeNode) this.visibleNodes[index - 1];
						break;
					}
					case ScrollEventType.LargeDecrement:
					case ScrollEventType.LargeIncrement:
					{
						// Page steps are measured in pixels of node height rather than rows; see
						// ScrollPageTo.
						this.ScrollPageTo( args.Type );
						break;
					}
					case ScrollEventType.ThumbTrack:
					case ScrollEventType.First:
					case ScrollEventType.Last:
					{
						// Thumb, First and Last use NewValue directly as a row index into
						// visibleNodes.
						this.TopNode = (UltraTreeNode)this.visibleNodes[ args.NewValue ];
						break;
					}
				}
				// set the return value
				newVal = this.visibleNodes.IndexOf( this.TopNode );
				this.verticalScrollValue = args.NewValue;
			}
		}

		internal void ScrollPageTo( ScrollEventType type )
		{
			// Page up walks back from TopNode adding node heights until they exceed the viewable
			// height, then uses the last node that still fit. Example: viewable height 100, rows
			// of 20, TopNode at index 10: totals reach 120 at index 5, so index 6 becomes TopNode.
			// If even the row just above does not fit, that row is used. Page down makes the
			// bottom visible node the new top.
			UltraTreeNode temp = null;
			if ( type == ScrollEventType.LargeDecrement )
			{
				// Keep on decrementing the top node until the page above 
				// becomes visible.
				//
				int topIndex = this.visibleNodes.IndexOf( this.TopNode );
				int height = this.TopNode.Bounds.Height;
				int i;
				for ( i = topIndex - 1; i >= 0; i-- )
				{
					temp = (UltraTreeNode)this.visibleNodes[i];
					height += temp.Bounds.Height;
					if ( height > this.ViewableArea.Height )
					{
						if ( i == topIndex - 1 )
                            break;
						else
						{
							temp = (UltraTreeNode)this.visibleNodes[i + 1];
							break;
						}
					}
				}
			}
			else if ( type == ScrollEventType.LargeIncrement )
				temp = this.BottomVisibleNode;
			else
				throw new ArgumentException( ResourceStringManager.GetString("LE_ArgumentException_26") );

			this.TopNode = temp;
		}

		System.Windows.Forms.Control IScrollBarHost.Control
		{
			get { return this; }
		}

		internal int GetScrollPosition( ScrollBarType type )
		{
			// Returns the current position of the requested bar; any other bar type throws.
			if ( type == ScrollBarType.vertical )
				return this.ScrollbarControl.VScrollPosition;
			else if ( type == ScrollBarType.horizontal )
				return this.ScrollbarControl.HScrollPosition;
			else
				throw new ArgumentException( ResourceStringManager.GetString("LE_ArgumentException_27") );

		}

		#endregion // IScrollBarHost Members

		#region VScrollOriginOffSet

		internal int VScrollOriginOffSet
		{
			get
			{
				// Pixels between the first root node and TopNode. Example: first root top at -64
				// and TopNode top at 0 gives 64. Zero when there are no root nodes.
				if ( null != this.nodes && this.nodes.Count > 0 )
					return this.TopNode.Bounds.Top - this.nodes[0].Bounds.Top;
				
				return 0;
			}
		}
		#endregion VScrollOriginOffSet

		#region PositionNodes

		internal void PositionNodes( int scrollOriginOffSet )
		{
			// Lays out visible root nodes and their expanded descendants top to bottom, starting
			// scrollOriginOffSet pixels above the client area's top, so TopNode lands on the top
			// edge. Only Y positions are reassigned; X positions are kept. Does nothing until the
			// client area element exists.
			NodeClientAreaUIElement clientAreaElement = 
				this.UIElement.GetDescendant( typeof( NodeClientAreaUIElement ) ) as NodeClientAreaUIElement;

			if ( clientAreaElement == null )
				return;

			int offsetY = clientAreaElement.RectInsideBorders.Top - scrollOriginOffSet;

			// position the child nodes
			for ( int j = 0; j < this.Nodes.Count; j++ )
			{
				if (this.Nodes[j].Visible)
				{
					this.Nodes[j].UpdateBounds( this.Nodes[j].Bounds.Left, offsetY );
					offsetY += this.Nodes[j].Bounds.Height;

					// Position all the child elements as well.
					//
					this.PositionChildNodes( this.Nodes[j], ref offsetY );
				}
			}
		}

		internal void PositionChildNodes( UltraTreeNode node, ref int offsetY )
		{
			// Recurses only into expanded nodes with children. offsetY accumulates each child's
			// height, so the next sibling starts directly below the previous subtree.
			if ( !node.Expanded || node.Nodes.Count < 1 )
				return;

			// position the child nodes
			foreach( UltraTreeNode childNode in node.Nodes)
			{
				childNode.UpdateBounds( childNode.Bounds.Left, offsetY );
				offsetY += childNode.Bounds.Height;

				// Position all the child elements as well.
				//
				this.PositionChildNodes( childNode, ref offsetY );
			}
		}

		#endregion // PositionNodes

		#region InternalTopNode

		internal UltraTreeNode InternalTopNode
		{
			get
			{
				// Lazily defaults to the first root node and re-defaults whenever it has been
				// cleared to null.
				if ( null == this.topNode )
				{
					if ( null != this.nodes && this.nodes.Count > 0 )
						this.topNode = this.nodes[0];
				}
				
				return this.topNode;
			}
			set
			{
				this.topNode = value;
			}
		}

		#endregion // InternalTopNode

		#region TopNode

		/// <summary>
		/// Returns or sets the top node displayed in the UltraTree.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable(false) ]
		public UltraTreeNode TopNode
		{
			get 
			{
				return this.InternalTopNode;
			}
			set
			{
				// Throw exception if any parent nodes are unexpanded.
				//
				UltraTreeNode tmpNode = value;
				while ( null != tmpNode && null != tmpNode.Parent )
				{
					if ( tmpNode.Parent.Expanded )
						tmpNode = tmpNode.Parent;
					else
						throw new ArgumentException( "All parent nodes must be expanded when setting TopNode" );
				}


				if ( value != this.InternalTopNode )
				{
					// Set the scroll bar.
					//
					if ( null != value )
						this.ScrollbarControl.VScrollPosition = this.visibleNodes.IndexOf( value );

					this.topNode = value;

					this.NotifyPropChange( PropertyIds.TopNode );
					this.UIElement.DirtyChildElements();
					this.UIElement.VerifyChildElements();
				}
			}
		}

		#endregion //TopNode
    
        #region BottomVisibleNode

		internal UltraTreeNode BottomVisibleNode
		{
			get
			{
				// Walks from TopNode and returns the last node whose bottom is within the viewable
				// bottom. If the row right after TopNode already overflows, that overflowing row
				// is returned. Example: TopNode bottom 18, viewable bottom 30 and next row bottom
				// 36 returns the next row. With no overflow the last node in the list is returned.
				if ( null == this.TopNode )
					return null;

				int i = this.visibleNodes.IndexOf( this.TopNode );
				int Height = this.TopNode.Bounds.Bottom;

				UltraTreeNode currentNode = this.TopNode;
				for ( int j = i + 1; j < this.visibleNodes.Count; j++ )
				{
					currentNode = (UltraTreeNode) this.visibleNodes[j];
					Height = currentNode.Bounds.Bottom;

					if ( Height > this.ViewableArea.Bottom )
					{
						if ( j == i + 1 )
							break;
						else
						{
							
							currentNode = (UltraTreeNode) this.visibleNodes[j-1];
							break;
						}
					}
				}
				return currentNode;
			}
		}
		
		#endregion BottomVisibleNode
		
		#region LastVisibleNode

		internal UltraTreeNode LastVisibleNode
		{
			get 
			{
				// The last entry in visibleNodes, which need not be on screen; null when the list
				// is empty or missing.
				UltraTreeNode lastNode = null;

				if ( null != this.visibleNodes && this.visibleNodes.Count > 0 )
					lastNode = (UltraTreeNode)this.visibleNodes[this.visibleNodes.Count - 1];
				
				return lastNode;
			}
        }
        
        #endregion //LastVisibleNode

		#region FirstVisibleNode

		internal UltraTreeNode FirstVisibleNode
		{
			get 
			{
				// The first entry in visibleNodes, or null when the list is empty or missing.
				if ( null != this.visibleNodes && this.visibleNodes.Count > 0 )
					return (UltraTreeNode)this.visibleNodes[0];
				
				return null;
			}
		}

		#endregion //FirstVisibleNode

		internal ScrollbarControl ScrollbarControl
		{
			// Create it on the get
			get
			{
				// Created on first access and reused; every scroll operation in the tree goes
				// through it.
				if ( this.scrollbarControl == null )
					this.scrollbarControl = new ScrollbarControl( this );

				return this.scrollbarControl;
			}
		}

		#region	HasNodeLevelOverride 

		/// <summary>
		/// Returns true if ShowRootLines is true. ShouldIndentRootLevel is true if the root lines are 
		/// enabled because the root level nodes have expand indicators and hence the root level should
		/// be indented at the same level as the lower levels.
		/// </summary>
		[System.ComponentModel.BrowsableAttribute(false)]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public bool ShouldIndentRootLevel
		{
			// Root nodes are indented exactly when root lines are shown.
			get { return this.ShowRootLines; }
		}

		/// <summary>
		/// Returns true if there is a NodeLevelOverride object specified for the
		/// supplied level.
		/// </summary>
		/// <param name="index">An positive integer representing the 0-based offset from the root level.</param>
		/// <returns>True if a NodeLevelOverride is found for the specified level.</returns>
		[System.ComponentModel.BrowsableAttribute(false)]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public bool HasNodeLevelOverride( int index )
		{
			// Checks the collection size before indexing, so levels beyond the collection return
			// false rather than throwing.
			if ( null != this.nodeLevelOverrides 
				&& this.nodeLevelOverrides.Count > index
				&& null != this.nodeLevelOverrides[index] )
				return true;

			return false;
		}

		#endregion // HasNodeLevelOverride 

		#region Key action helpers

		/// <summary>
		/// Adapters that let the key-mapping code work with base types: the state is widened
		/// through int to long, and the generic action enum is cast back to UltraTreeAction.
		/// </summary>
		internal KeyActionMappingsBase GetKeyActionMappings()
		{
			return this.KeyActionMappings;
		}

		internal long GetCurrentStateValue()
		{
			return (int)this.CurrentState;
		}

		internal bool PerformActionFromEnum( Enum action, bool shift, bool control )
		{
			return this.PerformAction( (UltraTreeAction)action, shift, control );
		}

		#endregion // Key action helpers

		#region PerformAction

		/// <summary> 
        /// Performs a specific programatically invoked UltraTree action.
        /// </summary>
        /// <param name="actionCode">The specific UltraTreeAction to execute.</param>
        /// <param name="shift">Whether the shift key is considered pressed.</param>
        /// <param name="control">Whether the control key is considered pressed.</param>
        /// <returns>True if action executed, false if not.</returns>
		public virtual bool PerformAction( UltraTreeAction actionCode, bool shift, bool control )
		{
			// Every action needs an active node; because ActiveNode falls back to the first root,
			// this fails only for an empty tree.
			if (this.ActiveNode == null)
				return false;

			UltraTreeNode node;
			ScrollEventArgs args;

			switch (actionCode)
			{
                case UltraTreeAction.ExpandNode:
                    // Expanding and collapsing go through the node's Expanded property, so the
                    // node's expand and collapse events apply as usual.
                    this.ActiveNode.Expanded = true;
					return true;

				case UltraTreeAction.ExpandAllNode:
                    // Nodes whose expansion indicator resolves to CheckOnExpand are expanded with
                    // ExpandAllType.Always; all others use the default ExpandAll overload.
                    if ( this.ActiveNode.ShowExpansionIndicatorResolved == ShowExpansionIndicator.CheckOnExpand )
                        this.ActiveNode.ExpandAll( ExpandAllType.Always );
                    else
					    this.ActiveNode.ExpandAll();

                    return true;

                case UltraTreeAction.CollapseNode:
                    this.ActiveNode.Expanded = false;
                    return true;

                case UltraTreeAction.EnterEditMode:
                    {
                        // The argument is false here; BeginLabelEditInternal uses the silent form
                        // only when its silent flag is true.
                        this.ActiveNode.BeginEditInternal(false);
                        return true;
                    }

                case UltraTreeAction.ExitEditMode:
				{
					// True discards the edit, as Escape does in HandleLabelEditKeyDown; the next
					// case passes false to keep the typed text.
					this.ActiveNode.EndEdit( true );
                    return true;
				}

				case UltraTreeAction.ExitEditModeAndSave:
				{
					this.ActiveNode.EndEdit( false );
                    return true;
				}
                    #region PrevNodeNoSelect

                case UltraTreeAction.PrevNodeNoSelect:

					// Moves the active node without touching the selection, scrolling one step
					// first when the target is partly or wholly off screen. At the first node
					// PrevVisibleNode is null, IsNodeFullyVisible treats null as visible, and the
					// active node stays where it is.
					node = this.ActiveNode.PrevVisibleNode;
					if( false == this.IsNodeFullyVisible( node ) )
					{
						args = new ScrollEventArgs( ScrollEventType.SmallDecrement, this.ActiveNode.Bounds.Height );

						this.ScrollbarControl.OnVerticalScroll( args );
					}
					
					this.ActiveNode = null != node ? node : this.ActiveNode;

					return true;
                    #endregion // PrevNodeNoSelect

                    #region NextNodeNoSelect

                case UltraTreeAction.NextNodeNoSelect:

					// Mirror of the previous case: one step down, scrolling first when the next
					// node is not fully visible.
					node = this.ActiveNode.NextVisibleNode;
					if ( false == this.IsNodeFullyVisible( node ) )
					{
						args = new ScrollEventArgs( ScrollEventType.SmallIncrement, this.ActiveNode.Bounds.Height );

						this.ScrollbarControl.OnVerticalScroll( args );
					}

					this.ActiveNode = null != node ? node : this.ActiveNode;

					return true;
                    #endregion // NextNodeNoSelect

                    #region FirstNodeNoSelect

                case UltraTreeAction.FirstNodeNoSelect:
					// Scrolls to and activates the first root node; an empty collection leaves
					// everything unchanged.
					if ( null != this.nodes && this.nodes.Count > 0 )
					{
						this.ScrollNodeIntoView( this.nodes[0], false );
						this.ActiveNode = this.nodes[0];
					}

					return true;	                    
                    #endregion // FirstNodeNoSelect

                    #region LastNodeNoSelect

                case UltraTreeAction.LastNodeNoSelect:
                {
					// Scrolls to and activates the last node in visibleNodes; ScrollNodeIntoView
					// returns at once for null.
					node = this.LastVisibleNode;
					this.ScrollNodeIntoView( node, false );
					this.ActiveNode = null != node ? node : this.ActiveNode;

					return true;	                    
                }

				#endregion // LastNodeNoSelect

                    #region PageUpNoSelect

                case UltraTreeAction.PageUpNoSelect:
					{
						// The first press activates the top row. A second press, when the top row
						// is already active, scrolls up a page and activates the new top row. The
						// scroll value is clamped at zero: offset 40 with a page of 100 gives 0.
						UltraTreeNode targetNode = this.InternalTopNode;

						if ( this.ActiveNode != targetNode )
						{
							this.ActiveNode = null != targetNode ? targetNode : this.ActiveNode;
						}
						else
						{
							// Make sure the current position - jump is not less than 0.
							//
							int earlierPos = this.VScrollOriginOffSet - this.ScrollbarControl.LargeVerticalChange;
							earlierPos = earlierPos < 0 ? 0 : earlierPos;
							args = new ScrollEventArgs( ScrollEventType.LargeDecrement, earlierPos );
							this.ScrollbarControl.OnVerticalScroll( args );

							this.ActiveNode = this.InternalTopNode;
						}
						
						return true;
					}
                    #endregion // PageUpNoSelect

                    #region PageDownNoSelect

                case UltraTreeAction.PageDownNoSelect:
                {
						// Likewise activates the bottom row, scrolling a page first only when that
						// row is already active.
						if ( this.ActiveNode == this.BottomVisibleNode )
						{
							int scrollAmount = this.ScrollbarControl.LargeVerticalChange + this.VScrollOriginOffSet;
							args = new ScrollEventArgs( ScrollEventType.LargeIncrement, scrollAmount );
							this.ScrollbarControl.OnVerticalScroll( args );
						}


						this.ActiveNode = this.BottomVisibleNode;

						return true;
					}
                    #endregion // PageDownNoSelect

                    #region DeleteNode
                case UltraTreeAction.DeleteNodes:
                    
                    // Deletes the current selection, which need not include the active node.
                    this.DeleteSelectedNodes( this.selectedNodes );

                    return true;

                    #endregion // DeleteNode

                #region ToggleCheckbox
                case UltraTreeAction.ToggleCheckbox:

					// The toggle goes through the check box element's click, the same path a mouse
					// click takes. If the node has no check box element nothing changes, but the
					// action still reports success.
					NodeCheckBoxUIElement checkboxElem = 
							this.UIElement.GetDescendant(typeof(NodeCheckBoxUIElement), this.ActiveNode)
						as NodeCheckBoxUIElement;

					if ( checkboxElem != null )
						checkboxElem.InvokeClick();

					return true;
                #endregion // ToggleCheckbox

                    #region CheckOptionButton

                case UltraTreeAction.CheckOptionButton:
					// Option buttons are only ever checked from the keyboard, never unchecked.
					if ( this.ActiveNode.CheckedState != CheckState.Checked )
						this.ActiveNode.CheckedState = CheckState.Checked;

					return true;

                    #endregion // CheckOptionButton
                    
				#region ClearAllSelectedNodes

				case UltraTreeAction.ClearAllSelectedNodes:
					// Clears the live collection without going through ApplySelection, so
					// BeforeSelect and AfterSelect are not raised.
					this.SelectedNodes.Clear();
					
					this.UIElement.DirtyChildElements();
					return true;                    
				#endregion // ClearAllSelectedNodes
					
				#region SelectActiveNode
				case UltraTreeAction.SelectActiveNode:

					// Nodes whose select type is None refuse this action and return false.
					if ( null != this.ActiveNode 
						&& SelectType.None == this.ActiveNode.SelectionTypeResolved )
						return false; 


					// Selects through the selection manager while keeping others, so selection
					// events and strategy rules apply.
					if ( null != this.ActiveNode 
						&& false == this.ActiveNode.Selected
						)
						this.GetSelectionManager().SelectItem( this.ActiveNode, false);

					this.UIElement.DirtyChildElements();
					return true;
				#endregion //SelectActiveNode

                default:
					// Get the node to navigate to.
					UltraTreeNode newActiveNode = this.GetNavigationTarget( actionCode, ref shift, control );

					// At either end of the list a null target is replaced by the active node
					// itself so navigation still runs.
					if ( null == newActiveNode &&
						( this.ActiveNode == this.visibleNodes[0] || this.ActiveNode == this.visibleNodes[ this.visibleNodes.Count - 1 ] ) )
					{
						newActiveNode = this.ActiveNode;
					}

					if ( null != newActiveNode )
					{
						// Don't perform action on node whose level doesn't match
						// the level of the selected nodes because that's going
						// to clear the selected nodes.
						//
						if ( ! this.IsSelectionAtLevel( newActiveNode.Level ) )
						{
							// A modified move would extend the selection across levels, so it is
							// refused; an unmodified move proceeds and replaces the selection.
							if ( control || shift )
								return false;
						}
					}

					// Clear the selected nodes when navigating up or down without 
					// the shift or control keys.
					//
					if ( actionCode == UltraTreeAction.PrevNode 
						|| actionCode == UltraTreeAction.NextNode )
					{
						// Plain up and down moves drop the selection before the strategy selects
						// the new node.
						if ( ! control && ! shift  )
							this.SelectedNodes.Clear( );
					}

					// Dirty before navigating so the new active and selected looks are drawn.
					this.UIElement.DirtyChildElements();

					return this.ProcessKeyboardNavigation( newActiveNode, shift, control );


			}
		}

		/// <summary>
		/// Checks to see if current node selection is at the 
		/// same level as that of the supplied level
		/// </summary>
		/// <param name="level">The level to check.</param>
		/// <returns>true if the selected nodes collection is empty
		/// or if the first selected node is the same level as that
		/// of the supplied level</returns>
		internal bool IsSelectionAtLevel( int level )
		{
			// True when nothing is selected or the first selected node is at the given level; only
			// the first selected node is checked.
			if ( this.SelectedNodes.Count == 0 )
				return true;

			if ( this.SelectedNodes[0].Level == level )
				return true;


			return false;
		}

		internal UltraTreeNode GetNavigationTarget ( UltraTreeAction actionCode, ref bool shift, bool control )
		{
            // Returns the node to move to, scrolling first where needed; shift is passed by
            // reference but left unchanged here.
            UltraTreeNode targetNode;

			switch ( actionCode )
			{
				case UltraTreeAction.FirstNode:
					
					if ( null != this.visibleNodes && this.visibleNodes.Count > 0 )
					{
						// Jumping to the first row also scrolls it to the top; a disabled first
						// row yields the next enabled node instead.
						this.TopNode = (UltraTreeNode)this.visibleNodes[0];
						if ( ! this.TopNode.EnabledResolved )
							return this.TopNode.FindNextVisibleNode( false );
						else
							return this.TopNode;
					}

					return null;
				case UltraTreeAction.NextNode:
				{
					targetNode = this.ActiveNode.FindNextVisibleNode( false );

					// Scrolls one row at a time until the target is fully in view; a null target
					// at the end of the list counts as visible and stops the loop at once.
					while ( false == this.IsNodeFullyVisible( targetNode ) )
						this.TopNode = this.TopNode.NextVisibleNode;

					return targetNode;
				}

				case UltraTreeAction.PrevNode:
				{
					targetNode = this.ActiveNode.FindPrevVisibleNode( false );

					while ( false == this.IsNodeFullyVisible( targetNode ) )
						this.TopNode = this.TopNode.PrevVisibleNode;

					return targetNode;
				}

				case UltraTreeAction.LastNode:
				{
					targetNode = this.LastVisibleNode;

					// get last enabled node
					targetNode = targetNode.EnabledResolved ? targetNode : targetNode.FindPrevVisibleNode( false );

					this.ScrollNodeIntoView( targetNode, false );

					return targetNode;
				}	                    
				case UltraTreeAction.PageDown:
				{
					// When the bottom row is already active, a page is scrolled first and the
					// bottom row is read again, skipping back over disabled nodes.
					targetNode = this.BottomVisibleNode;
					targetNode = targetNode.EnabledResolved ? targetNode : targetNode.FindPrevVisibleNode( false );

					if ( this.ActiveNode == targetNode )
						this.ScrollPageTo( ScrollEventType.LargeIncrement );

					// get a new target, since it might have changed
					// if we had to adjust the TopNode.
					//
					targetNode = this.BottomVisibleNode;
				    
					return targetNode.EnabledResolved ? targetNode : targetNode.FindPrevVisibleNode( false );
				}
				case UltraTreeAction.PageUp:
				{
					// Page up mirrors page down: when the top row is already active, scroll first
					// and then read the top row again.
					targetNode = this.TopNode.EnabledResolved ? this.TopNode : this.TopNode.FindNextVisibleNode( false );

					if ( this.ActiveNode == targetNode )
						this.ScrollPageTo( ScrollEventType.LargeDecrement );

					// get a new target, since it might have changed
					// if we had to adjust the TopNode.
					//
					return this.TopNode.EnabledResolved ? this.TopNode : this.TopNode.FindNextVisibleNode( false );
				}
				case UltraTreeAction.ParentNode:
				{
					// Root nodes have no parent, so this returns null for them and the move does
					// nothing.
					targetNode = this.ActiveNode.Parent;

					if ( ! this.IsNodeFullyVisible( targetNode ) )
						this.ScrollNodeIntoView( targetNode, false );

					return targetNode;
				}
                case UltraTreeAction.ToggleSelection:
					
					// An unselected active node is returned as the target, so navigation selects
					// it.
					if ( ! this.ActiveNode.Selected )
						return this.ActiveNode;

					ISelectionStrategy strategy = ((ISelectionManager)this).GetSelectionStrategy( this.ActiveNode );

					// Deselecting applies only to multi-select strategies; single-select
					// strategies leave the node selected.
					if ( null != strategy && strategy.GetType() != typeof( SelectionStrategySingle )
						&& strategy.GetType() != typeof( SelectionStrategySingleAutoDrag ) )
					{ 
						// Without Control the whole selection is cleared; with Control only the
						// active node is removed from it. Both paths return null so no navigation
						// follows.
						if ( ( Control.ModifierKeys & Keys.Control ) != Keys.Control )
						{
							this.SelectItemInternal( this.ActiveNode, true, false );
						}
						else
						{
							this.SelectItemInternal( this.ActiveNode, false, false );
						}
					}
					break;

            } // switch

            return null;
		}

		#region SearchNodeByText

		internal UltraTreeNode SearchNodeByText( string str )
		{
			// Appends to the search string when the previous keystroke came within
			// keyboardSearchTimeout milliseconds, otherwise starts afresh. Example: "c" then "a"
			// 200 ms later searches "ca"; "a" after 700 ms searches "a".
			if ( false == this.IsKeyboardSearchActive( keyboardSearchTimeout ) )
				this.searchString = "";

			this.searchString = this.searchString + str;

			return this.FindNextNodeByPrefix( this.searchString );

		}

		internal bool IsKeyboardSearchActive( int keyTimeOut )
		{

			// Environment.TickCount is in milliseconds. The counter is recorded on every call, so
			// the window is measured from the latest keystroke rather than the first.
			if ( this.searchTimeCounter + keyTimeOut < System.Environment.TickCount )
			{
				this.searchTimeCounter = System.Environment.TickCount;
				return false;
			}
			else
			{
				// set the counter - when they stop typing and don't do it again 
				// after they pass the key timeout the search terms will start over
				//
				this.searchTimeCounter = System.Environment.TickCount;
				return true;
			}
		}

		internal UltraTreeNode FindNextNodeByPrefix( string key )
		{
			// Searches case-insensitively from the node after the active one to the end, then
			// wraps to the first visible node and stops on reaching the active node, which is
			// itself checked so it can match again. Texts shorter than the key never match.
			// Returns null when nothing matches.
			bool bLookaround = false;

			UltraTreeNode bookmark = this.ActiveNode.NextVisibleNode;

			while ( true )
			{
				while ( bookmark != null )
				{
					string remainder = "";

					if ( bookmark.Text.Length >= key.Length )
						remainder = bookmark.Text.Substring(0, key.Length );

					if ( remainder.Length > 0 && CompareNodeText( remainder, key, false ) )
						return bookmark;

					//
					// if this is a second pass stop once we get to the original active node
					//
					if ( bLookaround && bookmark == this.ActiveNode )
						return null;

					bookmark = bookmark.NextVisibleNode;

				}

				//
				// If a match was not found lookaround to the beginning of the list
				//
				if ( bLookaround )
					return null;

				bLookaround = true;

				bookmark = this.FirstVisibleNode;
			}
		}

		internal static bool CompareNodeText( String bufString, String srchString, bool bCaseSensitive)
		{
			// The case-insensitive path uses CaseInsensitiveComparer with the current culture.
			if ( bCaseSensitive )
				return bufString.CompareTo( srchString ) == 0;
			else
			{
				CaseInsensitiveComparer comp = new CaseInsensitiveComparer();
				return comp.Compare( bufString, srchString ) == 0;
			}
		}

		internal bool IsNodeFullyVisible( UltraTreeNode targetNode )
		{
			// A node whose top sits exactly on the viewable top counts as visible even if it is
			// taller than the area; otherwise both edges must fit. Null counts as visible, which
			// ends the scroll loops in GetNavigationTarget.
			if ( null != targetNode )
			{
				Rectangle nodeRect = targetNode.Bounds;
				if ( nodeRect.Top == this.ViewableArea.Top )
					return true;

				if ( nodeRect.Bottom > this.ViewableArea.Bottom || nodeRect.Top < this.ViewableArea.Top )
				{
					return false;
				}
			}

			return true;
		}
		#endregion // SearchNodeByText

		#endregion PerformAction

		#region IsInputKey Override
		/// <summary>
		/// Determines whether the specified key is a regular input key that the control should process or a special key that requires preprocessing.
		/// </summary>
		/// <param name="keyData">One of the <see cref="Keys"/> values.</param>
		/// <returns>true if the specified key is a regular input key that should be handled by the control; otherwise, false.</returns>
		protected override bool IsInputKey(Keys keyData)
		{
			// Without focus no key is claimed. Keys mapped for the current state are claimed so
			// keys such as the arrows reach the control instead of moving focus.
			if ( false == this.ContainsFocus )
				return false;

			if ( this.KeyActionMappings.IsKeyMapped( keyData, (long)this.CurrentState ) )
				return true;
			else
				return base.IsInputKey( keyData );
		}
		#endregion IsInputKey Override

		#region KeyActionMappings

		/// <summary>
		/// Returns the collection of key/action mappings used by the control.
		/// </summary>
		[ Browsable(false) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public TreeKeyActionMappings KeyActionMappings
		{
			get
			{
				// Created on first access with the default key mappings.
				if ( null == this.treeKeyActionMap )
					this.treeKeyActionMap = new TreeKeyActionMappings();

				return this.treeKeyActionMap;
			}
		}
		#endregion KeyActionMappings

		#region CurrentState Persistence
		/// <summary>
		/// Returns the current state of the <see cref="UltraTree"/>.
		/// </summary>
		[ Browsable(false) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public UltraTreeState CurrentState
		{
			get
			{
				// Builds a bit mask describing the active node; key mappings match on these bits
				// to decide which action a key triggers. Example: a collapsed first root with
				// children gives HasChildren, Expandable and OnFirst but not Collapsible. A node
				// with no children counts as collapsible.
				int state = 0;
				
				if ( null == this.ActiveNode )
				{
					return (UltraTreeState)state;
				}

				if ( this.ActiveNode.IsEditing )
				{
					// Editing
					state = state | (int)UltraTreeState.NodeEditing;
				}

				if ( this.ActiveNode.Expanded && this.ActiveNode.Nodes.Count > 0 )
				{
					// Expanded
					state = state | (int)UltraTreeState.NodeExpanded;
				}
			
				if ( null != this.ActiveNode.Parent )
				{
					// HasParent
					state = state | (int)UltraTreeState.NodeHasParent;
				}

				// Compared with the root collection of the node's tree, so only the first root
				// node sets this bit.
				if ( this.ActiveNode == this.ActiveNode.Control.Nodes[0] )
				{
					// OnFirstNode
					state = state | (int)UltraTreeState.NodeOnFirst;
				}

				if ( this.ActiveNode.Nodes.Count > 0 && ! this.ActiveNode.Expanded )
				{
					// Expandable
					state = state | (int)UltraTreeState.NodeExpandable;
				}

                // A node whose children are checked on expand can always be expanded.
                if (!this.ActiveNode.Expanded && ShowExpansionIndicator.CheckOnExpand == this.ActiveNode.ShowExpansionIndicatorResolved)
                {
					// Expandable
					state = state | (int)UltraTreeState.NodeExpandable;
                }

				if ( 0 == ActiveNode.Nodes.Count || this.ActiveNode.Expanded )
				{
					// Collapsible
					state = state | (int)UltraTreeState.NodeCollapsible;
				}

				if ( this.ActiveNode.Nodes.Count > 0 )
				{
					// HasChildren
					state = state | (int)UltraTreeState.NodeHasChildren;
				}

				if ( this.ActiveNode.IsStyleCheckBox )
				{
					// Check box
					state = state | (int)UltraTreeState.NodeOption;
				}
				
				if ( this.ActiveNode.IsStyleOptionButton )
				{
					// Option
					state = state | (int)UltraTreeState.NodeIsOptionButton;
				}

				return (UltraTreeState)state;
			}
		}
		#endregion CurrentState Persistence.
		
		#region GetNodeFromPoint

		/// <summary>
		/// This method returns a UltraTreeNode based on a set of x, y coordinates
		/// </summary>
		/// <param name="X">X-axis coordinate of a point.</param>
		/// <param name="Y">Y-axis coordinate of a point</param>
		/// <returns>An UltraTreeNode</returns>
        public UltraTreeNode GetNodeFromPoint( int X, int Y )
        {
            // Convenience overload for separate coordinates in client space.
            return this.GetNodeFromPoint( new Point( X, Y ) );
        }

        /// <summary>
        /// This method returns a <see cref="UltraTreeNode"/> at the specified point.
        /// </summary>
        /// <param name="pt">The point in client coordinates.</param>
        /// <returns>A <see cref="UltraTreeNode"/></returns>
        public UltraTreeNode GetNodeFromPoint( Point pt )
        {
            // Hit-tests the element tree and asks the hit element for its node context; a point
            // over empty space returns null.
            UIElement element = this.UIElement.ElementFromPoint( pt  );
            if ( null != element )
            {
                UltraTreeNode context = (UltraTreeNode)element.GetContext( typeof( UltraTreeNode ), true );
              									
                return context;                
            }
            return null;
        }

		#endregion // GetNodeFromPoint
        
		#region GetNodeCount

		/// <summary>
		/// Returns the count of the nodes under current level.
		/// </summary>
		/// <param name="includeSubTrees">If true, the total number of nodes in sub trees are 
		/// also included in the count that's returned.</param>
		/// <returns>The count of the nodes.</returns>
		public int GetNodeCount( bool includeSubTrees )
		{
			// Counts root nodes, and with includeSubTrees adds each root's own recursive count.
			int iCount = this.Nodes.Count;

			if ( includeSubTrees == false )
				return iCount;

			for ( int i = 0; i < this.Nodes.Count; i++  )
			{
				iCount += this.Nodes[i].GetNodeCount( true );
			}

			return iCount;
		}

		#endregion GetNodeCount

        #region BeginLabelEdit, EndLabelEdit and support

        internal bool BeginLabelEdit( UltraTreeNode node )
        {
			// The normal, non-silent entry point.
			return this.BeginLabelEditInternal( node, false );
		}

		internal bool BeginLabelEditInternal( UltraTreeNode node, bool silent )
        {
			// A call made while BeforeLabelEdit handlers run returns true without doing anything.
			// Cancelling BeforeLabelEdit clears the cached text and returns false, and the edit
			// also stops when the tree's form is not active.
			if ( this.EventManager.InProgress( TreeEventIds.BeforeLabelEdit ) )
				return true;

			// cache the node text prior to edit
			this.editNodeText = node.Text;

            // fire the before edit event
            CancelableNodeEventArgs e = new CancelableNodeEventArgs(this.activeNode);

			this.RaiseTreeEvent( TreeEventIds.BeforeLabelEdit, e );

			if ( e.Cancel )
			{
				this.editNodeText = null;
				return false;
			}

			// Test whether the form has focus. If doesn't, then return right away.
			//
			try 
			{
				Form form = this.FindForm( );
				Form activeForm = Form.ActiveForm;
				// && binds tighter than ||, so focus is assumed when the form is the active form,
				// or when it is the active MDI child of its parent and contains the focus.
				bool hasFocus = form == activeForm || null != form 
					&& form.IsMdiChild && form.MdiParent.ActiveMdiChild == form 
					&& form.ContainsFocus;
				
				// If the active form and the tree's form aren't the same or the
				// tree doesn't have focus, then return false.
				//
				if ( ! hasFocus )
					return false;
			}
			catch 
			{
				// Above we are calling ActiveForm which may throw an Exception if
				// ownership of a window cannot be determined. So just ignore and continue
				// beginning the edit.
			}

			// In normal mode an editor is created only when label editing resolves to true for the
			// active node; in silent mode one is always created.
			if ( silent == false  )
			{
				if ( this.ActiveNode.LabelEditResolved )
				{
					// Try to create an unmanaged editor first. If we can't, then
					// create a managed one.
					//
					if ( UltraTree.HasUnmanagedCodeRights )
						this.labelEditor = new UnmanagedTreeLabelEditor( this );
					else
						this.labelEditor = new RestrictedTreeLabelEditor( this );
				}
				else
					this.labelEditor = null;
			}
			else
			{
				if ( UltraTree.HasUnmanagedCodeRights )
					this.labelEditor = new UnmanagedTreeLabelEditor( this );
				else
					this.labelEditor = new RestrictedTreeLabelEditor( this );
			}

			if ( null != this.labelEditor )
            {
                // Applying an empty selection clears the selection before editing. If BeforeSelect
                // cancels, the edit does not start and false is returned.
                SelectedNodesCollection alreadySelected = new SelectedNodesCollection();
				
                if ( false == this.ApplySelection( typeof(UltraTreeNode), alreadySelected ) )
                {
                    // begin the edit, this will display the editor onscreen
					this.labelEditor.BeginEdit( node );
					this.labelEditor.MakeEditorVisible( true );
                    return true;
                }
            }

			return false;
		}

		internal void EndLabelEdit( UltraTreeNode node, bool canceling )
		{
			// Returns at once while its own events run, which stops handlers that end the edit
			// again from recursing.
			if ( this.EventManager.InProgress( TreeEventIds.ValidateLabelEdit ) 
				|| this.EventManager.InProgress( TreeEventIds.AfterLabelEdit ) )
				return;

			ValidateLabelEditEventArgs valArgs;
			if ( null != this.labelEditor )
			{
				// Update any changes back to the node if the edit is
				// not being canceled.
				//
				if ( ! canceling && this.labelEditor.Text != this.editNodeText )
				{
					valArgs = new ValidateLabelEditEventArgs(this.labelEditor.Text);
					this.RaiseTreeEvent( TreeEventIds.ValidateLabelEdit, valArgs );

					if ( valArgs.Cancel == false )
						node.Text = valArgs.LabelEditText;
				}

				this.labelEditor.MakeEditorVisible( false );
			} // if labelEditor

			// AfterLabelEdit fires in every other case, including a cancel and a rejected
			// validation.
			this.editNodeText = null;

			NodeEventArgs e = new NodeEventArgs(this.activeNode);

			this.RaiseTreeEvent( TreeEventIds.AfterLabelEdit, e );

            if ( this.activeNode != null )
                this.activeNode.ClearEditing();

			// If the text is empty, then we need to recalculate the node size.
			//
            if ( this.activeNode != null )
            {
            	// An empty label changes the node's measured width, so its size is recalculated.
            	if ( this.activeNode.Text.Equals( String.Empty ) || this.activeNode.Text == null )
            		this.activeNode.RecalcSize = true;
            }
		}

		internal void HandleLabelEditKeyDown(object sender, KeyEventArgs e)
		{
			// Key handlers on the tree run first; the edit keys below are handled afterwards
			// whether or not they were marked handled.
			base.OnKeyDown( e );
            
			// Check the key code instead of the whole value since modifier bits can be set
			if ( e.KeyCode == Keys.Escape )
			{
				// Escape is tested by key code, so it cancels even with modifiers held; Enter
				// must match exactly with no modifiers, and Control with F2 commits.
				this.ActiveNode.EndEdit( true );  
			}
			else if ( Keys.Enter == e.KeyData || ( e.KeyCode == Keys.F2 && e.Control ) )
			{
				this.ActiveNode.EndEdit( false );
			}
		}

		internal void HandleLabelEditKeyUp(object sender, KeyEventArgs e)
		{
			// Key-up and key-press events from the editor go to the tree's handlers, so type-ahead
			// search in the overridden OnKeyPress does not see them.
			this.OnKeyUp( e );
		}

		internal void HandleLabelEditKeyPress(object sender, KeyPressEventArgs e)
		{
			base.OnKeyPress( e );
		}

		internal void HandleLabelEditLostFocus(object sender, EventArgs e)
		{
			// Losing focus commits the edit rather than discarding it.
			if ( this.ActiveNode.IsEditing )
				this.ActiveNode.EndEdit( false );
		}

		#endregion // BeginLabelEdit, EndLabelEdit and support

		#region RightImagesSize


        /// <summary>
        /// Gets or sets the size of the right images.
        /// </summary>
        [ LocalizedCategory("LC_Appearance")]
        [ LocalizedDescription("LD_UltraTree_P_RightImageSize") ]
		public Size RightImagesSize
		{
			get { return this.rightImagesSize; }
			set
			{
				// A new size changes node measurements, so every node is flagged for
				// recalculation.
				if ( this.rightImagesSize != value )
				{
					this.rightImagesSize = value;
					// Dirty the size so the new size take effect
					//
					this.MarkNodesForRecalc( this.Nodes );

					this.NotifyPropChange( PropertyIds.RightImagesSize );
				}
			}
		}

		#endregion RightImagesSize

		#region RightImagesSize Persistence

		/// <summary>
		/// Returns true if the RightImagesSize property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the RightImagesSize property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeRightImagesSize()
		{
			// The default is 16 by 16 pixels; a change to either dimension persists.
			return this.rightImagesSize.Height != defaultNodeHeight ||
				this.rightImagesSize.Width != defaultNodeHeight;
		}
		#endregion RightImagesSize Persistence

		#region Indent

        /// <summary>
        /// Gets or sets the Indent of the control.
        /// </summary>
        [ LocalizedCategory("LC_Appearance")]
        [ LocalizedDescription("LD_UltraTree_P_Indent") ]
		public int Indent
		{
			get { return this.indent; }
			set
			{
				// Values below 15 are raised to 15 rather than rejected; for example 10 stores 15.
				if (value < minimumIndent)
					value = minimumIndent;

				if ( this.indent != value )
				{
					this.indent = value;
					// Dirty the size so the new size take effect
					//
					this.MarkNodesForRecalc( this.Nodes );

					this.NotifyPropChange( PropertyIds.Indent );
				}
			}
		}

		#endregion Indent

		#region Indent Persistence
		/// <summary>
		/// Returns true if the Indent property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the Indent property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeIndent()
		{
			// The default indent is 19 pixels.
			return this.indent != defaultIndent;
		}

		/// <summary>
		/// Resets Indent to its default value which is 19 pixels.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeIndent"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetIndent()
		{
			// Writes the field directly, so nodes are not flagged for recalculation here.
			this.indent = defaultIndent;
			this.NotifyPropChange( PropertyIds.Indent );
		}
		#endregion Indent Persistence

		#region NodeLevelOverrides

		/// <summary>
		/// Returns the collection of overrides that apply to the nodes at specific levels.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_NodeLevelOverrides") ]
		public NodeLevelOverridesCollection NodeLevelOverrides
		{
			get
			{
				if ( null == this.nodeLevelOverrides )
				{
					// Created on first access and hooked so level override changes reach
					// OnSubObjectPropChanged.
					this.nodeLevelOverrides = new NodeLevelOverridesCollection( this );
					this.nodeLevelOverrides.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.nodeLevelOverrides;
			}
		}
		#endregion NodeLevelOverrides

		#region ShouldSerializeNodeLevelOverrides

		/// <summary>
		/// Returns true if one or more of the items in
		/// the NodeLevelOverrides collection property have been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the
		/// NodeLevelOverrides property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		/// <seealso cref="ResetNodeLevelOverrides"/>
		protected bool ShouldSerializeNodeLevelOverrides()
		{
			// Persisted only when the collection exists and reports changed values.
			return ( null != this.nodeLevelOverrides && this.nodeLevelOverrides.ShouldSerialize() );
		}

		/// <summary>
		/// Resets all the items in the
		/// NodeLevelOverrides collection property to their default values.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeNodeLevelOverrides"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetNodeLevelOverrides()
		{
			if ( null != this.nodeLevelOverrides )
			{
				// Nothing to clear when the collection was never created.
				this.nodeLevelOverrides.Clear();
			}
		}
		#endregion // ShouldSerializeNodeLevelOverrides
        
		#region PathSeparator		
		/// <summary>
		/// Represents the path separator string value of the tree, defaults to "\".
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTree_P_PathSeparator") ]
		public string PathSeparator
		{
			get { return this.pathSeparator; }
			set
			{
				// The separator is only stored and announced; no layout depends on it.
				if ( this.pathSeparator != value )
				{
					this.pathSeparator = value;
					this.NotifyPropChange( PropertyIds.PathSeparator );
				}
			}
		}

		#endregion PathSeparator

		#region PathSeparator Persistence
		/// <summary>
		/// Returns true if the PathSeparator property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the PathSeparator property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializePathSeparator()
		{
			// The default separator is a single backslash.
			return this.pathSeparator != "\\";
		}

		/// <summary>
		/// Resets PathSeparator to its default value which is "\".
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializePathSeparator"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetPathSeparator()
		{
			// Writes the field directly without raising a property change.
			this.pathSeparator = "\\";
		}
		#endregion PathSeparator Persistence
        
        #region Scrollbar
		/// <summary>
		/// Specifies when scroll bars are used for the display area.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_Scrollable") ]
		public Scrollbar Scrollable
		{
			get { return this.scrollable; }
			set 
			{
				if ( this.scrollable != value )
				{
					// Visibility is resolved on demand by IsVerticalScrollShown and
					// IsHorizontalScrollShown, so storing and notifying is enough.
					this.scrollable = value;

					this.NotifyPropChange( PropertyIds.Scrollable );
				}
			}
		}
		#endregion Scrollbar
        
		#region Scrollable Persistence
		/// <summary>
		/// Returns true if the Scrollable property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the Scrollable property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		/// <seealso cref="ResetScrollable"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeScrollable()
		{
			// ShowIfNeeded is the default, so only Show or Hide persist.
			return ( this.scrollable != Scrollbar.ShowIfNeeded );
		}

		/// <summary>
		/// Resets Scrollable to its default value which is Scrollbar.ShowIfNeeded.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeScrollable"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetScrollable()
		{
			this.scrollable = Scrollbar.ShowIfNeeded;
			this.NotifyPropChange( PropertyIds.Scrollable );
		}
		#endregion Scrollable Persistence

		#region SelectedNodes
		/// <summary>
		/// Replaced wholesale by ApplySelection on each selection change, so callers should read
		/// SelectedNodes again afterwards rather than holding the collection.
		/// </summary>
		private SelectedNodesCollection selectedNodes;

		/// <summary>
		/// Returns a collection containing the UltraTreeNodes currently selected in the UltraTree.
		/// </summary>
		[ Browsable(false) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public SelectedNodesCollection SelectedNodes
		{
			get
			{ 
				// create the collection the first time this property is referenced
				if (this.selectedNodes == null )
					this.selectedNodes = new SelectedNodesCollection();

				return this.selectedNodes;
			}
		}

		#endregion SelectedNodes
		
		#region SelectedNodes Persistence

		/// <summary>
		/// Returns true if there are selected nodes.
		/// This is called by the PropertyGrid to determine whether the
		/// SelectedNodes property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeSelectedNodes()
		{
			// Persisted only when at least one node is selected.
			return this.selectedNodes != null && this.selectedNodes.Count > 0;
		}

		#endregion SelectedNodes Persistence

		#region EventManager
		private TreeEventManager eventManager;

        /// <summary>
        /// Returns the <see cref="TreeEventManager"/> instance for this control.
        /// </summary>
        /// <remarks>
        /// <para class="body">The <see cref="EventManager"/> property can be used to disable event firing while performing 
        /// certain tree operations and enable it again afterwards.</para>
        /// </remarks>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[Browsable(false)]
		public TreeEventManager EventManager
		{
			get 
			{
				// Created on first access and bound to this tree; RaiseTreeEvent consults it
				// before every event.
				if ( this.eventManager == null )
					this.eventManager = new TreeEventManager( this );

				return this.eventManager;
			}
		}
		#endregion EventManager
		
		#region SelectionStrategyFilter
		/// <summary>
        /// Allows you to attach an <see cref="ISelectionStrategyFilter"/> object to associate a selection strategy with specific <see cref="UltraTreeNode"/> instances.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ISelectionStrategyFilter SelectionStrategyFilter
        {
            get
            {
                return this.selectionStrategyFilter;
            }
            set
            {
                // Consulted first in GetSelectionStrategy, before any override.
                if ( this.selectionStrategyFilter != value )
                {
                    this.selectionStrategyFilter = value;
                }
            }
        }

        /// <summary>
        /// Determines whether SelectionStrategyFilter should be serialized.
        /// </summary>
        /// <returns>True if SelectionStrategyFilter should be serialized.</returns>
        [ EditorBrowsable( EditorBrowsableState.Advanced ) ]
        public bool ShouldSerializeSelectionStrategyFilter( )
        {
            return null != this.selectionStrategyFilter;
        }

        /// <summary>
        /// Clears SelectionStrategyFilter property.
        /// </summary>
        [ EditorBrowsable( EditorBrowsableState.Advanced ) ]
        public void ResetSelectionStrategyFilter( )
        {
            // Clears the filter without raising a property change.
            this.selectionStrategyFilter = null;
        }
        #endregion SelectionStrategyFilter

        #region ShowLines

		/// <summary>
		/// Display lines connecting parent and child nodes.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_ShowLines") ]
		public bool ShowLines
		{
			get { return this.showLines ; }
			set 
			{
				if ( this.showLines != value )
				{
					// Lines are drawn from this flag when elements are rebuilt, so notifying is
					// enough.
					this.showLines = value;
					this.NotifyPropChange( PropertyIds.ShowLines );
				}
			}
		}
		#endregion ShowLines

		#region ShowLines Persistence
		/// <summary>
		/// Returns true if the ShowLines property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the ShowLines property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		/// <seealso cref="ResetShowLines"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeShowLines()
		{
			// The default is true, so only false persists.
			bool defaultValue = true;
			return ( this.showLines != defaultValue );
		}

		/// <summary>
		/// Resets ShowLines to its default value which is true.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeShowLines"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetShowLines()
		{
			// Writes the field, then notifies so the lines redraw.
			this.showLines = true;
			this.NotifyPropChange( PropertyIds.ShowLines );
		}
		#endregion ShowLines Persistence
        
        #region ShowRootLines

		/// <summary>
		/// Specifies whether lines are drawn between root nodes and first level children
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_ShowRootLines") ]
		public bool ShowRootLines
		{
			get { return this.showRootLines; }
			set 
			{
				if ( this.showRootLines != value )
				{
					// Also controls root indentation through ShouldIndentRootLevel.
					this.showRootLines = value;
					this.NotifyPropChange( PropertyIds.ShowRootLines );
				}
			}
		}
		#endregion // ShowRootLines

		#region ShowRootLines Persistence
		/// <summary>
		/// Returns true if the ShowRootLines property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the ShowRootLines property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		/// <seealso cref="ResetShowRootLines"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeShowRootLines()
		{
			// The default is true, so only false persists.
			bool defaultValue = true;
			return ( this.showRootLines != defaultValue );
		}

		/// <summary>
		/// Resets ShowRootLines to its default value which is true.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeShowRootLines"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetShowRootLines()
		{
			this.showRootLines = true;
			this.NotifyPropChange( PropertyIds.ShowRootLines );
		}
		#endregion ShowRootLines Persistence

		#region Reset
		/// <summary>
		/// Resets all properties to their default values.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void Reset()
		{
			// Resets each setting in turn; the root nodes go last because resetting them raises a
			// property change of its own.
			this.ResetActiveNode();
			this.ResetBorderStyle();
			this.ResetHideSelection();
            this.ResetImageList();
            this.ResetLeftImagesSize();
            this.ResetRightImagesSize();
			this.ResetIndent();
			this.ResetNextNodeIndex();
			this.ResetNodeLevelOverrides();
			this.ResetOverride();
			this.ResetPathSeparator();
			this.ResetScrollable();
			this.ResetSelectionStrategyFilter();
			this.ResetShowLines();
			this.ResetShowRootLines();
			this.ResetScrollBarLook( );
			this.ResetAllowKeyboardSearch( );
			this.ResetAllowAutoDragScrolling( );
			this.ResetAutoDragExpandDelay( );

			this.ResetAppearance();
			this.ResetAppearances();
			// this must be last since it will cause a send property change
			this.Nodes.Reset();
		}
		#endregion Reset

		#region ShouldSerialize
		/// <summary>
		/// Used by the property grid to determine whether the property's value should be displayed in bold.
		/// </summary>
		/// <returns>True if any property on the object has been set to a non-default value.</returns>
		public bool ShouldSerialize()
		{
			// True as soon as any one setting differs from its default, stopping at the first that
			// does.
			return	  this.ShouldSerializeActiveNode()
				|| this.ShouldSerializeBorderStyle()
				|| this.ShouldSerializeHideSelection()
				|| this.ShouldSerializeImageList()
				|| this.ShouldSerializeLeftImagesSize() || this.ShouldSerializeRightImagesSize()
				|| this.ShouldSerializeIndent()
				|| this.ShouldSerializeNodeLevelOverrides()
				|| this.ShouldSerializeOverride()
				|| this.ShouldSerializePathSeparator()
				|| this.ShouldSerializeScrollable()
				|| this.ShouldSerializeSelectedNodes()
				|| this.ShouldSerializeSelectionStrategyFilter()
				|| this.ShouldSerializeShowLines() || this.ShouldSerializeShowRootLines()
				|| ShouldSerializeAllowAutoDragScrolling() 
				|| ShouldSerializeAllowKeyboardSearch()
				|| ShouldSerializeAutoDragExpandDelay()
				|| ShouldSerializeFullRowSelect() || ShouldSerializeImagePadding()
				|| ShouldSerializeScrollBarLook();

		}
		#endregion ShouldSerialize

		#region ISupportInitialize Implementation
		/// <summary>
		/// Signals the UltraTree object that initialization is starting.
		/// </summary>
		void ISupportInitialize.BeginInit() 
		{
			// keep the prop change notifications for sub objects from
			// causing unnecessary redraws during deserialization
			//
			this.isDeserializing = true;
		}

		/// <summary>
		/// Signals the UltraTree object that initialization is complete.
		/// </summary>
		void ISupportInitialize.EndInit() 
		{
			// Clears the flag only; the refresh work skipped by the change handlers during
			// initialization is not replayed here.
			this.isDeserializing = false;
		}
		#endregion ISupportInitialize Implementation

		#region NodeConnectorColor
		/// <summary>
		/// Represents the color used to draw node connecting lines.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_NodeConnectorColor") ]
		public Color NodeConnectorColor
		{
			get { return this.nodeConnectorColor; }
			set
			{
				if ( value != this.nodeConnectorColor )
				{
					// Only stored and announced; connectors pick up the colour when elements are
					// rebuilt.
					this.nodeConnectorColor = value;
					this.NotifyPropChange( PropertyIds.NodeConnectorColor );
				}
			}
		}

		/// <summary>
		/// Returns true if the NodeConnectorColor property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the NodeConnectorColor property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		protected bool ShouldSerializeNodeConnectorColor()
		{
			// The default connector colour is SystemColors.ControlDark.
			return this.nodeConnectorColor != SystemColors.ControlDark;
		}

		/// <summary>
		/// Resets NodeConnectorColor to its default value which is SystemColors.ControlDark.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeNodeConnectorColor"/>
		/// <seealso cref="NodeConnectorColor"/>
        [ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetNodeConnectorColor()
		{
			this.NodeConnectorColor = SystemColors.ControlDark;
			this.NotifyPropChange( PropertyIds.NodeConnectorColor );
		}
		#endregion NodeConnectorColor

		#region NodeConnectorStyle
		/// <summary>
		/// Specifies the style of node connectors to be drawn.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraTree_P_NodeConnectorStyle") ]
		public NodeConnectorStyle NodeConnectorStyle
		{
			get { return this.nodeConnectorStyle; }
			set
			{
				if ( value != this.nodeConnectorStyle )
				{
					// Values outside the enum are rejected before anything is stored.
					if ( !Enum.IsDefined( typeof( NodeConnectorStyle ), value ) )
						throw new ArgumentException( "Invalid NodeConnectorStyle value" );
					
					this.nodeConnectorStyle = value;
					this.NotifyPropChange( PropertyIds.NodeConnectorStyle );
				}
			}
		}

		/// <summary>
		/// Returns true if the NodeConnectorStyle property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the NodeConnectorStyle property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		protected bool ShouldSerializeNodeConnectorStyle()
		{
			// Persisted only when different from NodeConnectorStyle.Default.
			return this.nodeConnectorStyle != NodeConnectorStyle.Default;
		}

		/// <summary>
		/// Resets NodeConnectorStyle to its default value which is NodeConnectorStyle.Default.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeNodeConnectorStyle"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetNodeConnectorStyle()
		{
			this.NodeConnectorStyle = NodeConnectorStyle.Default;
			this.NotifyPropChange( PropertyIds.NodeConnectorStyle );
		}
		#endregion NodeConnectorStyle

		#region NodeConnectorBorderStyle
		internal UIElementBorderStyle NodeConnectorBorderStyle
		{
			get
			{
				// Reinterprets the connector style as a border style by casting, so the two enums
				// must share underlying values. Inset and Raised map to their soft variants,
				// Default becomes Dotted, and every other value passes through unchanged.
				UIElementBorderStyle borderStyle = (UIElementBorderStyle)this.nodeConnectorStyle;

				switch ( borderStyle )
				{
					case UIElementBorderStyle.Inset:
						borderStyle = UIElementBorderStyle.InsetSoft;
						break;
					
					case UIElementBorderStyle.Raised:
						borderStyle = UIElementBorderStyle.RaisedSoft;
						break;

					case UIElementBorderStyle.Default:
						borderStyle = UIElementBorderStyle.Dotted;
						break;
				}
				return borderStyle;
			}
		}
		#endregion NodeConnectorBorderStyle

		#region NextNodeIndex

		internal int NextNodeIndex
		{
			get
			{
				// Read and written by persistence and cloning; AllocateNodeIndex advances it
				// during normal use.
				return this.nextNodeIndex;
			}
			set
			{
				this.nextNodeIndex = value;
			}
		}

		/// <summary>
		/// Returns true if the NextNodeIndex property has been set to a non-default value.
		/// This is called by the PropertyGrid to determine whether the NextNodeIndex property value should be displayed in bold.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public bool ShouldSerializeNextNodeIndex()
		{
			// Persisted only when the counter has moved past zero.
			return this.nextNodeIndex != 0;
		}

		/// <summary>
		/// Resets NextNodeIndex to its default value which is 0.
		/// This is called by the property grid to reset the property
		/// to its default value when the reset behavior
		/// is invoked by a right mouse click.
		/// </summary>
		/// <seealso cref="ShouldSerializeNextNodeIndex"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetNextNodeIndex()
		{
			this.nextNodeIndex = 0;
		}

		#endregion // NextNodeIndex

		#region OnLeave Event

		/// <summary>
		/// Called when the control is left, either by tabbing or programatically.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnLeave(System.EventArgs e)
		{
			// After the base handling, repaints when HideSelection is on and something is
			// selected, so the highlight disappears as focus leaves.
			base.OnLeave(e);
			this.InvalidateHiddenSelection();
		}
		#endregion OnLeave Event

		#region OnMouseMove Override
		/// <summary>
		/// Invoked when the mouse pointer moves over the UltraTree.
		/// </summary>
		/// <param name="e">A <see cref="MouseEventArgs"/> with event data.</param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			// anything that comes through here is not a drag operation; set to false.
			this.isDragging = false;

			// The base handler still runs so mouse events and hot tracking proceed.
			base.OnMouseMove(e);
		}
		#endregion OnMouseMove Override

		#region OnScroll
		/// <summary>
		/// Fires the Scroll event.
		/// </summary>
		/// <param name="e">A <see cref="TreeScrollEventArgs"/> with event data.</param>
		protected virtual void OnScroll( TreeScrollEventArgs e )
		{
			// Unlike the other OnXxx methods, this one does not wait for the control to be
			// created.
			if ( null != this.ScrollEvent )
				this.ScrollEvent( this, e );
		}

		#endregion OnScroll        
        
        #region OnAfterCollapse
		/// <summary>
		/// Fires the AfterCollapse event.
		/// </summary>
		/// <param name="e">An object of <see cref="NodeEventArgs"/></param>
		protected virtual void OnAfterCollapse(NodeEventArgs e)
		{
			// Each OnXxx method here skips raising before the handle exists or when there are no
			// subscribers, and throws for null arguments. Overriding one intercepts the event
			// after RaiseTreeEvent's checks have passed.
			if ( !this.Created )
				return;

			if ( null == this.AfterCollapseEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			this.AfterCollapseEventDelegate( this, e );
		}
		#endregion OnAfterCollapse

		#region OnBeforeActivate
		/// <summary>
		/// Fires the BeforeActivate event before a new node becomes active.
		/// </summary>
		/// <param name="e">An Object of type <see cref="CancelableNodeEventArgs"/> that contains state information
		/// and event data associated with this event.</param>
		/// <seealso cref="OnAfterActivate"/>
		protected virtual void OnBeforeActivate(CancelableNodeEventArgs e)
		{
			if ( !this.Created )
				return;

			// BeforeActivate handlers can cancel through the args; SetActiveNode reads Cancel
			// after this returns.
			if ( null == this.BeforeActivateEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			this.BeforeActivateEventDelegate( this, e );
		}
		#endregion OnBeforeActivate

		#region OnBeforeCheck
		/// <summary>
		/// Fires the BeforeCheck event.
		/// </summary>
		/// <param name="e">An Object of type <see cref="BeforeCheckEventArgs"/> that contains
		/// event data associated with this event.</param>
		/// <seealso cref="OnAfterCheck"/>
		protected virtual void OnBeforeCheck( BeforeCheckEventArgs e )
		{
			if ( !this.Created )
				return;

			// Handlers receive BeforeCheckEventArgs and may cancel the check state change.
			if ( null == this.BeforeCheckEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			this.BeforeCheckEventDelegate( this, e );
		}
		#endregion OnBeforeCheck

		#region OnBeforeCollapse
		/// <summary>
		/// Fires the BeforeCollapse event.
		/// </summary>
		/// <param name="e">The CancelableNodeEventArgs associated with the event.</param>
        protected virtual void OnBeforeCollapse(CancelableNodeEventArgs e)
		{
			if ( !this.Created )
				return;

			// Handlers may set Cancel on the args to keep the node expanded.
			if ( null == this.BeforeCollapseEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			this.BeforeCollapseEventDelegate( this, e );

		}
		#endregion OnBeforeCollapse

        #region OnBeforeDelete
		/// <summary>
		/// Fires the BeforeDelete event.
		/// </summary>
		/// <param name="e">The BeforeNodesDeletedEventArgs event arguments.</param>
        protected virtual void OnBeforeDelete(BeforeNodesDeletedEventArgs e)
		{
			if ( !this.Created )
				return;

			// Handlers may cancel the deletion or turn off the confirmation prompt;
			// DeleteSelectedNodes reads both after this returns.
			if ( null == this.BeforeDeleteEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltraTree.BeforeDelete" );

			this.BeforeDeleteEventDelegate( this, e );
		}
		#endregion OnBeforeDelete

		#region OnBeforeExpand
		/// <summary>
		/// Fires the BeforeExpand event.
		/// </summary>
		/// <param name="e">The CancelableNodeEventArgs associated with the event.</param>
		protected virtual void OnBeforeExpand( CancelableNodeEventArgs e )
		{
			if ( !this.Created )
				return;

			// Handlers may set Cancel on the args to keep the node collapsed.
			if ( null == this.BeforeExpandEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			this.BeforeExpandEventDelegate( this, e );

		}
		#endregion OnBeforeExpand

        #region OnValidateLabelEdit
		/// <summary>
		/// Fires the ValidateLabelEdit event.
		/// </summary>
		/// <param name="e">The ValidateLabelEditEventArgs instance containing the event data.</param>
		protected virtual void OnValidateLabelEdit( ValidateLabelEditEventArgs e )
		{
			if ( !this.Created )
				return;

			// Handlers may cancel the write-back or change LabelEditText; EndLabelEdit reads both
			// after this returns.
			if ( null == this.ValidateLabelEditDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrTreeView.OnValidateLabelEdit" );

			this.ValidateLabelEditDelegate( this, e );

		}

		#endregion OnValidateLabelEdit
		
        #region OnBeforeLabelEdit
		/// <summary>
		/// Fires the BeforeLabelEdit event.
		/// </summary>
		/// <param name="e">The CancelableNodeEventArgs associated with the event.</param>
		protected virtual void OnBeforeLabelEdit( CancelableNodeEventArgs e )
		{
			if ( !this.Created )
				return;

			// Handlers may cancel; BeginLabelEditInternal then clears the cached text and returns
			// false.
			if ( null == this.BeforeLabelEditEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			this.BeforeLabelEditEventDelegate( this, e );

		}
		#endregion OnBeforeLabelEdit

        #region OnBeforeSelect
		/// <summary>
		/// Fires the BeforeSelect event.
		/// </summary>
		/// <param name="e">The BeforeSelectEventArgs associated with the event.</param>
		protected virtual void OnBeforeSelect( BeforeSelectEventArgs e )
		{
			if ( !this.Created )
				return;

			// Handlers see the proposed selection and may cancel before any node changes state.
			if ( null == this.BeforeSelectEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			this.BeforeSelectEventDelegate( this, e );

		}
		#endregion OnBeforeSelect

        #region OnAfterDelete
		/// <summary>
        /// Fires the AfterDelete event.
        /// </summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected virtual void OnAfterDelete( EventArgs e )
        {
            if ( !this.Created )
                return;

			// Raised with EventArgs.Empty once the nodes have been removed and a replacement node
			// activated.
			if ( null == this.AfterDeleteEventDelegate )
				return;

			if ( null == e )
                throw new System.ArgumentNullException( "Event args", "No event args passed into UltraTree.OnAfterDelete" );

			this.AfterDeleteEventDelegate( this, e );

		}

		#endregion OnAfterDelete
        
        #region OnAfterExpand
		/// <summary>
		/// Fires the AfterExpand event.
		/// </summary>
		/// <param name="e">An object of <see cref="NodeEventArgs"/></param>
		protected virtual void OnAfterExpand(NodeEventArgs e)
		{
			if ( !this.Created )
				return;

			// Raised after the node has expanded.
			if ( null == this.AfterExpandEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			this.AfterExpandEventDelegate( this, e );
		}

		#endregion OnAfterExpand
		
        #region OnAfterSelect
		/// <summary>
        /// Fires the AfterSelect event.
        /// </summary>
        /// <param name="e">An instance of <see cref="SelectEventArgs"/></param>
		protected virtual void OnAfterSelect( SelectEventArgs e )
		{
			if ( !this.Created )
				return;

			if ( null == this.AfterSelectEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			// After the handlers run, only newly selected nodes that have a selected appearance
			// are resized and redrawn.
			this.AfterSelectEventDelegate( this, e );

			// Node selection appearance may be the same as their normal appearance
			// so dirty the nodes only if they have Selected appearance.
			//
			if ( e.NewSelections.Count == 0 )
				return;

			bool dirtyElements = false;
			foreach ( UltraTreeNode node in e.NewSelections )
			{
				if ( node.HasSelectedNodeAppearance )
				{
					dirtyElements = true;
					node.RecalcSize = true;
				}
			}

			if ( dirtyElements && null != this.UIElement )
				this.UIElement.DirtyChildElements();
		}

		#endregion OnAfterSelect
		
        #region OnAfterCheck
		/// <summary>
		/// Fires the AfterCheck event.
		/// </summary>
		/// <param name="e">An object of <see cref="NodeEventArgs"/></param>
		protected virtual void OnAfterCheck(NodeEventArgs e)
		{
			if ( !this.Created )
				return;

			if ( null == this.AfterCheckEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			// Raised after the node's check state has changed.
			this.AfterCheckEventDelegate( this, e );
		}
		#endregion OnAfterCheck

		#region OnAfterLabelEdit
		/// <summary>
        /// Fires the AfterLabelEdit event.
		/// </summary>
		/// <param name="e">An object of <see cref="NodeEventArgs"/></param>
		protected virtual void OnAfterLabelEdit(NodeEventArgs e)
		{
			if ( !this.Created )
				return;

			if ( null == this.AfterLabelEditEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			// Raised at the end of EndLabelEdit, whether or not the text changed.
			this.AfterLabelEditEventDelegate( this, e );
		}
		#endregion OnAfterLabelEdit

		#region OnAfterActivate
		/// <summary>
		/// Fires AfterActivate event.
		/// </summary>
		/// <param name="e">An object of <see cref="NodeEventArgs"/></param>
		protected virtual void OnAfterActivate(NodeEventArgs e)
		{
			if ( !this.Created )
				return;

			if ( null == this.AfterActivateEventDelegate )
				return;

			if ( null == e )
				throw new System.ArgumentNullException( "Event args", "No event args passed into UltrGrid.OnBeforeRowRegionRemoved" );

			// Raised after the active node has changed, even when nothing needed redrawing.
			this.AfterActivateEventDelegate( this, e );
		}

		/// <summary>
		/// Called when initiating a selection via dragging a node. Fires the SelectionDragStart event.
		/// </summary>
		protected virtual void OnSelectionDragStart( )
		{
			if ( !this.Created )
				return;

			if ( null == this.SelectionDragStartDelegate )
				return;

			// Handlers receive null instead of EventArgs.
			this.SelectionDragStartDelegate( this, null );
		}
		#endregion OnAfterActivate

		#region CollapseAll

		/// <summary>
		/// Collapses all the nodes of the UltraTree.
		/// </summary>
		public void CollapseAll()
		{
			// collapse all the nodes
			this.SetExpandedRecursive( this.nodes, false );

            // Make sure that the first node is active and in view.
			this.PerformAction( UltraTreeAction.FirstNodeNoSelect, false, true );
        }

		#endregion CollapseAll

		#region ExpandAll

		/// <summary>
		/// Expands all nodes in the tree.
		/// </summary>
		/// <param name="expand">Determines which nodes are expanded.</param>
		public void ExpandAll( ExpandAllType expand )
        {
			// The root collection expands its nodes according to the requested type.
			this.Nodes.ExpandAll( expand );

			// Dirty the tree so the node bounds will get calculated.
			//
			this.UIElement.DirtyChildElements( true );

			// Update the tree so the bounds of the nodes gets calculated and
			// preserve the top node's scroll position.
			//
			this.Update( );
			// Update forces a synchronous paint so node bounds exist before the scroll position is
			// recomputed from TopNode's row index.
			if ( this.TopNode != null )
			{
				int scrollPos = this.visibleNodes.IndexOf( this.TopNode );
				this.ScrollbarControl.VScrollPosition = scrollPos;
			}
		}

		/// <summary>
		/// Expands the UltraTree and all of its children.
		/// </summary>
		public void ExpandAll()
		{
			// The parameterless form expands only nodes that have children.
			this.ExpandAll( ExpandAllType.OnlyNodesWithChildren );
		}

		internal void SetExpandedRecursive( TreeNodesCollection nodes, bool expand )
		{
			// loop through the child nodes recursively
			for (int i = 0; i < nodes.Count; i++ )
			{
				// Children are visited even under nodes just collapsed, so all descendants end up
				// in the same state.
				if ( expand )
				{
					nodes[i].Expanded = true;
				}
				else
				{
					nodes[i].Expanded = false;
				}

                SetExpandedRecursive( nodes[i].Nodes, expand );

			}
		}
		#endregion // ExpandAll

		#region RaiseTreeEvent

		internal void RaiseTreeEvent( TreeEventIds id, EventArgs e )
		{
			// Central dispatch: events disabled in the manager and undefined ids are dropped.
			// Otherwise the id is marked in progress around the handler call, inside try/finally
			// so an exception in a handler still clears the mark. The InProgress checks in
			// BeginLabelEditInternal and EndLabelEdit depend on this marking.
			if ( ! this.EventManager.ShouldRaise( id ) )
				return;

			if ( ! Enum.IsDefined( typeof( TreeEventIds ), id ) )
				return;

			this.EventManager.BeginInProgress( id );

			try
			{
				switch ( id )
				{
					case TreeEventIds.AfterActivate:
						this.OnAfterActivate( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterCheck:
						this.OnAfterCheck( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterCollapse:
						this.OnAfterCollapse( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterDelete:
						this.OnAfterDelete( e );
						break;
					case TreeEventIds.AfterExpand:
						this.OnAfterExpand( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterLabelEdit:
						this.OnAfterLabelEdit( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterSelect:
						this.OnAfterSelect( (SelectEventArgs)e );
						break;
					case TreeEventIds.BeforeActivate:
						this.OnBeforeActivate( (CancelableNodeEventArgs)e );
						break;
					case TreeEventIds.BeforeCheck:
						this.OnBeforeCheck( (BeforeCheckEventArgs)e );
						break;
					case TreeEventIds.BeforeCollapse:
						this.OnBeforeCollapse( (CancelableNodeEventArgs)e );
						break;
					case TreeEventIds.BeforeDelete:
						this.OnBeforeDelete( (BeforeNodesDeletedEventArgs)e );
						break;
					case TreeEventIds.BeforeExpand:
						this.OnBeforeExpand( (CancelableNodeEventArgs)e );
						break;
					case TreeEventIds.BeforeLabelEdit:
						this.OnBeforeLabelEdit( (CancelableNodeEventArgs)e );
						break;
					case TreeEventIds.BeforeSelect:
						this.OnBeforeSelect( (BeforeSelectEventArgs)e );
						break;
					case TreeEventIds.SelectionDragStart:
						this.OnSelectionDragStart();
						break;
					case TreeEventIds.ValidateLabelEdit:
						this.OnValidateLabelEdit( (ValidateLabelEditEventArgs)e );
						break;
					case TreeEventIds.Scroll:
						this.OnScroll( (TreeScrollEventArgs)e );
						break;
				}
			}
			finally
			{
				this.EventManager.EndInProgress( id );
			}
		}

		#endregion // RaiseTreeEvent

		#region Focus handling

		/// <summary>
		/// Invoked when the control receives focus.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnGotFocus( EventArgs e )
		{
			// Repaints on gaining focus when the selection is hidden while unfocused, so it
			// becomes visible again.
			if ( this.hideSelection && null != this.selectedNodes && this.SelectedNodes.Count > 0 )
				this.Invalidate();

			base.OnGotFocus( e );
		}

		internal void InvalidateHiddenSelection()
		{
			// Same test as OnGotFocus; called from OnLeave.
			if ( this.hideSelection && null != this.selectedNodes && this.SelectedNodes.Count > 0 )
				this.Invalidate();
		}

		#endregion // Focus handling
        
		#region ImageSizeResolved 

		internal Size ImageSizeResolved
		{
			get
			{
				// Falls back to 16 by 16 pixels when the override leaves the image size unset.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeImageSize() ) 
					return this.overrideObject.ImageSize;
				else
					return new Size( defaultNodeHeight, defaultNodeHeight );
			}
		}

		#endregion ImageSizeResolved 

		#region ReserveCheckBoxSpaceResolved
		
        internal bool ReserveCheckBoxSpaceResolved
		{
			get
			{
				// False unless the override explicitly sets ReserveCheckBoxSpace to True.
				if( this.HasOverride && this.overrideObject.ShouldSerializeReserveCheckBoxSpace() )
				{
					if ( this.overrideObject.ReserveCheckBoxSpace == DefaultableBoolean.True )
						return true;
					else
						return false;
				}
				else
					return false;
			}
		}
		#endregion ReserveCheckBoxSpaceResolved

		#region ReserveImageSpaceResolved
		/// <summary>
		/// Represents the resoved boolean value of the ReserveImageSpace.
		/// </summary>
		internal bool ReserveImageSpaceResolved
		{
			get
			{
				// False unless the override explicitly sets ReserveImageSpace to True.
				if( this.HasOverride && this.overrideObject.ShouldSerializeReserveImageSpace() )
				{
					if ( this.overrideObject.ReserveImageSpace == DefaultableBoolean.True )
						return true;
					else
						return false;
				}
				else
					return false;
			}
		}
		#endregion ReserveImageSpaceResolved

		#region SortResolved
		/// <summary>
		/// Represents the Resolved <see cref="Override.Sort"/> setting..
		/// </summary>
		internal SortType SortResolved
		{
			get
			{
				// SortType.None when the override leaves Sort unset, so nothing is sorted by
				// default.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeSort() )
					return this.overrideObject.Sort;
				else
					return SortType.None;
			}
		}
		#endregion SortResolved

        #region SortComparerResolved
        
        /// <summary>
        /// Represents the resolved SortComparer
        /// </summary>
        internal System.Collections.IComparer SortComparerResolved
        {
            get
            {
                // The comparer is reported only when Sort has been set on the override; a comparer
                // on its own resolves to null.
                if ( this.HasOverride && this.overrideObject.ShouldSerializeSort() )
                    return this.overrideObject.SortComparer;
                else
                    return null;
            }
        }        
        #endregion SortComparerResolved

		#region NodeStyleResolved
		/// <summary>
		/// Represents the Resolved <see cref="Override.NodeStyle"/> value.
		/// </summary>
		internal NodeStyle NodeStyleResolved
		{
			get
			{
				// Falls back to NodeStyle.Standard.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeNodeStyle() )
					return this.overrideObject.NodeStyle;
				else
					return NodeStyle.Standard;
			}
		}
		#endregion NodeStyleResolved

		#region LowestNodeBottom
		internal int LowestNodeBottom
		{
			get
			{
				// Height spanned by the visible nodes, from the first one's top to the last one's
				// bottom. Example: first top at -40 and last bottom at 200 gives 240. Zero when
				// there is no TopNode.
				int currentNodeBottom = 0;
				if ( this.BottomVisibleNode != null && this.LastVisibleNode != null )
				{
					currentNodeBottom = this.LastVisibleNode.Bounds.Bottom - ((UltraTreeNode)this.visibleNodes[0]).Bounds.Top;
				}
				return currentNodeBottom;
			}
		}
		#endregion LowestNodeBottom

		#region RightMostNodePosition (Property)
		/// <summary>
		/// Returns the right most position of the nodes, including the expanded descendants of
		/// the root nodes, offset by the horizontal scroll position.
		/// </summary>
		internal int RightMostNodePosition
		{
			get
			{
				// Widest right edge over the root nodes and, for expanded roots, their
				// RightMostPosition, plus the horizontal scroll offset so the result is in content
				// coordinates. Example: right edge 180 scrolled by 40 gives 220.
				int intPos = 0;
				int MostPos = 0;
                int nodeCount = this.Nodes.Count;

				if ( nodeCount > 0 )
				{					
					// Look at all nodes on level 0, check expanded condition
					for ( int i = 0; i < nodeCount; i++ )
					{
						MostPos = this.Nodes[i].Bounds.Right > MostPos ? this.Nodes[i].Bounds.Right : MostPos;
						if ( this.Nodes[i].Expanded )
						{
							intPos = this.Nodes[i].RightMostPosition;
							MostPos = intPos > MostPos ? intPos : MostPos;
						}
					}

					// add on the offset of the scrollbar
					MostPos += this.ScrollbarControl.HScrollPosition;
				}

				return MostPos;
			}
		}
		#endregion RightMostNodePosition (Property)

		#region IsVerticalScrollShown
		internal bool IsVerticalScrollShown
		{
			get
			{
				// Show and Hide are absolute; ShowIfNeeded shows the bar only when some visible
				// node lies outside the view.
				if ( this.Scrollable == Scrollbar.Show )
				{
					return true;
				}
				else if ( this.Scrollable == Scrollbar.Hide )
				{
					return false;
				}
				else if ( this.Scrollable == Scrollbar.ShowIfNeeded )
				{
					// Return whether or not all visible nodes are within the visible area.
                    //
					if ( ! this.AllVisibleAreNodesInView )
						return true;
				}

				return false;
			}
		}
		#endregion // IsVerticalScrollShown

		#region IsHorizontalScrollShown

		internal bool IsHorizontalScrollShown
		{
			get
			{
				if ( Scrollbar.Show == this.Scrollable )
				{
					return true;
				}
				else if ( Scrollbar.Hide == this.Scrollable )
				{
					return false;
				}
				else if ( Scrollbar.ShowIfNeeded == this.Scrollable )
				{
					// In ShowIfNeeded mode the vertical bar's width is added first, so content
					// that would fit without a vertical bar still triggers the horizontal bar when
					// one is shown. Example: content 190, bar 17, inside width 200 gives 207,
					// which is at least 200.
					int vScrollWidth = 0;
					if ( this.IsVerticalScrollShown )
						vScrollWidth = this.ScrollbarControl.VScrollRect.Width;

					if ( this.RightMostNodePosition + vScrollWidth >= this.UIElement.RectInsideBorders.Width )
					{
						return true;
					}

				}

				return false;
			}
		}
		#endregion // IsHorizontalScrollShown 

		#region SetScrollBarVisible
		
		internal void SetScrollBarVisible( ScrollBarType scrollbar, bool enabled )
		{
			// Requests are ignored for a bar whose enable flag is off; any other bar type throws.
			if ( ScrollBarType.vertical == scrollbar )
			{
				if ( this.enableVerticalScrollbar )
					this.ScrollbarControl.ApplyVerticalScroll( enabled );
			}
			else if ( ScrollBarType.horizontal == scrollbar )
			{
				if ( this.enableHorizontalScrollbar )
					this.ScrollbarControl.ApplyHorizontalScroll( enabled );
			}
			else
			{ 
				throw new ArgumentException( "Invalid ScrollBarType parameter" );
			}
			
		}
		#endregion SetScrollBarVisible

        #region Private Properties
		internal int NextHandle
		{
			get
			{
				// Locking on the type serializes increments across all trees, since the counter is
				// static.
				lock ( typeof( UltraTree ) )
				{
					UltraTree.nextHandle = UltraTree.nextHandle + 1;
					return UltraTree.nextHandle;
				}
			}
		}

		#endregion //Private Properties

        #region ViewableArea (Property)

		internal Rectangle ViewableArea
		{
			get
			{
				// The inside-border rectangle, less the height of the horizontal scroll bar
				// rectangle and the width of the vertical one.
				Rectangle rect = ((IScrollBarHost)this).RectInsideBorders;
				rect.Height -= this.ScrollbarControl.HScrollRect.Height;
				rect.Width -= this.ScrollbarControl.VScrollRect.Width;
				return rect;
			}
        }

        #endregion ViewableArea (Property)

		#region DisplayRectangle
		///<summary>
		/// Gets the size and location of the client area of the control for scrolling
		///</summary>
		[LocalizedCategory("LC_Data")]
        [LocalizedDescription("LD_UltraTree_P_DisplayRectangle")]
		public override Rectangle DisplayRectangle
		{
			get
			{
				// Empty until the node client area element exists; afterwards it is that element's
				// rectangle.
				NodeClientAreaUIElement clientAreaElement = 
					this.ControlUIElement.GetDescendant( typeof( NodeClientAreaUIElement ) ) as NodeClientAreaUIElement;

				if ( null == clientAreaElement )
					return new Rectangle( 0, 0, 0, 0 );

				return clientAreaElement.Rect;
			}
		}

		#endregion DisplayRectangle

		#region LabelEditResolved

		internal bool LabelEditResolved
		{
			get
			{
				// False unless the override explicitly sets LabelEdit to True.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeLabelEdit() )
				{
					if ( this.overrideObject.LabelEdit == DefaultableBoolean.True )
						return true;
					else
						return false;
				}
				else
					return false;
			}
		}

		#endregion // LabelEditResolved

		#region Node keys

		internal void RegisterNodeKey( UltraTreeNode node, bool recursive )
		{
			// Empty keys are not registered, so any number of nodes may have one.
			// HybridDictionary.Add throws for a key already present, so a duplicate key fails to
			// register.
			if ( node.Key != "" )
				this.TreeNodeKeys.Add( node.Key, node );

			if ( recursive && null != node.Nodes && node.Nodes.Count > 0 )
			{
				foreach ( UltraTreeNode childNode in node.Nodes )
					this.RegisterNodeKey( childNode, true );
			}
		}

		internal void UnregisterNodeKey( UltraTreeNode node, bool recursive )
		{
			// Removes only the node's key entry; with recursive true the whole subtree's keys go
			// too.
			if ( node.Key != "" )
				this.TreeNodeKeys.Remove( node.Key );

			if ( recursive && null != node.Nodes && node.Nodes.Count > 0 )
			{
				foreach ( UltraTreeNode childNode in node.Nodes )
					this.UnregisterNodeKey( childNode, true );
			}
		}

		internal HybridDictionary TreeNodeKeys
		{
			get
			{
				// Created on first registration.
				if ( null == this.treeNodeKeys )
					this.treeNodeKeys = new HybridDictionary();

				return this.treeNodeKeys;
			}
		}

		internal void ValidateUniqueKey( string key )
		{
			// Throws an ArgumentException naming the key when it is already registered; with no
			// dictionary yet every key is accepted.
			if ( null != this.treeNodeKeys && this.treeNodeKeys.Contains( key ) )
				throw new ArgumentException( ResourceStringManager.GetString("LE_ArgumentException_28"), key );
		}

		/// <summary>
		/// Returns the node with the specified key or null if there is no such node.
		/// </summary>
		/// <param name="key">The key of the node.</param>
		/// <returns>The node with the specified key.</returns>
		public UltraTreeNode GetNodeByKey( string key )
		{
			// The HybridDictionary indexer returns null for a missing key, so unknown keys give
			// null rather than throwing.
			if ( null != this.treeNodeKeys )
				return (UltraTreeNode)this.treeNodeKeys[ key ];

			return null;
		}

		#endregion // Node keys

		#region MarkNodesForRecalc

		internal void MarkNodesForRecalc( TreeNodesCollection nodes )
		{
			// Flags the collection and every descendant, expanded or not, so sizes are recomputed
			// on the next layout.
			if ( null == nodes || nodes.Count <= 0 )
				return;

			foreach ( UltraTreeNode node in nodes )
			{
				node.RecalcSize = true;
				this.MarkNodesForRecalc( node.Nodes );
			}
		}

		#endregion // MarkNodesForRecalc

		#region Other resolved properties

		internal ShowExpansionIndicator ShowExpansionIndicatorResolved
		{
			get
			{
				// Each resolved property in this group returns the override's value when it has
				// been set and otherwise a fixed default; here CheckOnDisplay.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeShowExpansionIndicator() )
					return this.overrideObject.ShowExpansionIndicator;

				return ShowExpansionIndicator.CheckOnDisplay;
			}
		}

		internal bool HotTrackingResolved
		{
			get
			{
				// False unless the override explicitly sets HotTracking to True.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeHotTracking() )
				{
					if ( this.overrideObject.HotTracking == DefaultableBoolean.True )
						return true;

					return false;
				}

				return false;
			}
		}

		internal bool AllowDeleteResolved
		{
			get
			{
				// False unless the override explicitly sets AllowDelete to True, so deletion is
				// off by default.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeAllowDelete() )
				{
					if ( this.overrideObject.AllowDelete == DefaultableBoolean.True )
						return true;

					return false;
				}

				return false;
			}
		}

		internal NodeDoubleClickAction NodeDoubleClickActionResolved
		{
			get
			{
				// Double-clicking toggles expansion by default.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeNodeDoubleClickAction() )
					return this.overrideObject.NodeDoubleClickAction;

				return NodeDoubleClickAction.ToggleExpansion;
			}
		}

		internal AllowAutoDragExpand AllowAutoDragExpandResolved
		{
			get
			{
				// Expanding on drag hover is the default.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeAllowAutoDragExpand() )
					return this.overrideObject.AllowAutoDragExpand;

				return AllowAutoDragExpand.ExpandOnDragHover;
			}
		}

		internal DefaultableBoolean DrawImageBackgroundResolved
		{
			get
			{
				// Image backgrounds are not drawn by default.
				if ( this.HasOverride && this.overrideObject.ShouldSerializeDrawImageBackground() )
					return this.overrideObject.DrawImageBackground;

				return DefaultableBoolean.False;
			}
		}

		internal TipStyleNode TipStyleNodeResolved
		{
			get
			{
				if ( this.HasOverride && this.overrideObject.ShouldSerializeTipStyleNode() )
					return this.overrideObject.TipStyleNode;

				// Node tips are shown by default.
				return TipStyleNode.Show;
			}
		}

		#endregion // Other resolved properties

		#region ImagePadding

		/// <summary>
		/// Gets or sets the padding around the node images.
		/// </summary>
		[ LocalizedDescription("LD_UltraTree_P_ImagePadding") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int ImagePadding
		{
			get { return this.imagePadding; }
			set
			{
				// Any value is accepted; a change flags every node for size recalculation.
				if ( value != this.imagePadding )
				{
					this.imagePadding = value;
					this.MarkNodesForRecalc( this.Nodes );
					this.NotifyPropChange( PropertyIds.ImagePadding );
				}
			}
		}

		/// <summary>
		/// Returns true if the ImagePadding property has been set to a non-default value.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		protected bool ShouldSerializeImagePadding()
		{
			// The default padding is 3 pixels.
			return this.ImagePadding != defaultImagePadding;
		}

		/// <summary>
		/// Resets ImagePadding to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetImagePadding()
		{
			// Resets through the property, so nodes are flagged for recalculation.
			this.ImagePadding = defaultImagePadding;
			this.NotifyPropChange( PropertyIds.ImagePadding );
		}

		#endregion // ImagePadding

		#region DeleteSelectedNodes

		internal void DeleteSelectedNodes( SelectedNodesCollection nodesToDelete )
		{
			// The node to activate is chosen before anything is removed, because removal can
			// detach the active node.
			UltraTreeNode nodeToActivate = this.FindNodeToActivateAfterDelete( this.ActiveNode );

			if ( this.hideSelection )
				this.Invalidate();

			if ( null == nodesToDelete || nodesToDelete.Count < 1 )
				return;

			// Only nodes whose AllowDeleteResolved is true are offered to BeforeDelete; if none
			// qualify, nothing happens and no events are raised.
			bool displayPromptMsg = true;
			ArrayList deletableNodes = new ArrayList( 5 );
			int i;
			for ( i = 0; i < nodesToDelete.Count; i++ )
			{
				if ( nodesToDelete[i].AllowDeleteResolved )
					deletableNodes.Add( nodesToDelete[i] );
			}

			if ( deletableNodes.Count < 1 )
				return;

			BeforeNodesDeletedEventArgs e = new BeforeNodesDeletedEventArgs( (UltraTreeNode[])deletableNodes.ToArray( typeof( UltraTreeNode ) ), displayPromptMsg );
			this.RaiseTreeEvent( TreeEventIds.BeforeDelete, e );

			if ( e.Cancel )
				return;

			// Asks for confirmation with a Yes/No box showing the node count unless a handler
			// turned the prompt off; any answer other than Yes aborts.
			if ( e.DisplayPromptMsg )
			{
				string message = ResourceStringManager.GetFormattedString( "BeforeNodesDeletedMessage", new object[] { deletableNodes.Count } );
				DialogResult result = System.Windows.Forms.MessageBox.Show( message, ResourceStringManager.GetString( "BeforeNodesDeletedTitle" ), MessageBoxButtons.YesNo, MessageBoxIcon.Question );

				if ( result != DialogResult.Yes )
					return;
			}

			// Nodes are removed from last to first.
			for ( i = deletableNodes.Count - 1; i >= 0; i-- )
				((UltraTreeNode)deletableNodes[i]).Remove();

			if ( null != nodeToActivate )
				this.ActiveNode = nodeToActivate;

			this.RaiseTreeEvent( TreeEventIds.AfterDelete, EventArgs.Empty );
			this.UIElement.DirtyChildElements();
		}

		internal UltraTreeNode FindNodeToActivateAfterDelete( UltraTreeNode node )
		{
			// Keeps the node when neither it nor an ancestor is selected. Otherwise it tries the
			// next activatable sibling, then the previous one, and finally repeats from the
			// parent. Climbing past a root returns null.
			UltraTreeNode originalNode = node;

			if ( null == node )
				return null;

			if ( ! this.IsNodeOrAncestorSelected( node ) )
				return node;

			node = node.GetActivateableSibling( NodePosition.Next );
			if ( null != node && ! this.IsNodeOrAncestorSelected( node ) )
				return node;

			node = originalNode;
			node = node.GetActivateableSibling( NodePosition.Previous );
			if ( null != node && ! this.IsNodeOrAncestorSelected( node ) )
				return node;

			node = originalNode;
			node = node.Parent;
			return this.FindNodeToActivateAfterDelete( node );
		}

		internal bool IsNodeOrAncestorSelected( UltraTreeNode node )
		{
			// Checks the node against the selection, then walks up the ancestors reading each
			// one's Selected flag.
			foreach ( UltraTreeNode selectedNode in this.SelectedNodes )
			{
				if ( node == selectedNode )
					return true;
			}

			while ( null != node )
			{
				node = node.Parent;
				if ( null != node && node.Selected )
					return true;
			}

			return false;
		}

		#endregion // DeleteSelectedNodes

		#region AllowKeyboardSearch

		/// <summary>
		/// Specifies whether typing characters selects the next node whose text starts with them.
		/// </summary>
		[ LocalizedCategory("LC_Behavior") ]
		[ LocalizedDescription("LD_Ultratree_P_AllowKeyboardSearch") ]
		public bool AllowKeyboardSearch
		{
			get { return this.allowKeyboardSearch; }
			set
			{
				// Read by OnKeyPress before any type-ahead work; notifies even when the value did
				// not change.
				this.allowKeyboardSearch = value;
				this.NotifyPropChange( PropertyIds.AllowKeyboardSearch );
			}
		}

		/// <summary>
		/// Returns true if the AllowKeyboardSearch property has been set to a non-default value.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		protected bool ShouldSerializeAllowKeyboardSearch()
		{
			// The default is true, so only false persists.
			return ! this.allowKeyboardSearch;
		}

		/// <summary>
		/// Resets AllowKeyboardSearch to its default value which is true.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAllowKeyboardSearch()
		{
			// Writes the field without raising a property change.
			this.allowKeyboardSearch = true;
		}

		#endregion // AllowKeyboardSearch

		#region AllowAutoDragScrolling

		/// <summary>
		/// Specifies whether the tree scrolls automatically when dragging over its top or bottom edge.
		/// </summary>
		[ LocalizedDescription("LD_Ultratree_P_AllowAutoDragScrolling") ]
		[ LocalizedCategory("LC_Behavior") ]
		public bool AllowAutoDragScrolling
		{
			get { return this.allowAutoDragScrolling; }
			set
			{
				// Read by OnDragOver before edge scrolling.
				this.allowAutoDragScrolling = value;
				this.NotifyPropChange( PropertyIds.AllowAutoDragScrolling );
			}
		}

		/// <summary>
		/// Returns true if the AllowAutoDragScrolling property has been set to a non-default value.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		protected bool ShouldSerializeAllowAutoDragScrolling()
		{
			// The default is true, so only false persists.
			return ! this.allowAutoDragScrolling;
		}

		/// <summary>
		/// Resets AllowAutoDragScrolling to its default value which is true.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAllowAutoDragScrolling()
		{
			this.allowAutoDragScrolling = true;
		}

		#endregion // AllowAutoDragScrolling

		#region AutoDragExpandDelay

		/// <summary>
		/// Resets AutoDragExpandDelay to its default value which is 2000 milliseconds.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAutoDragExpandDelay()
		{
			// Resets to 2000 milliseconds without raising a property change.
			this.autoDragExpandDelay = defaultAutoDragExpandDelay;
		}

		/// <summary>
		/// Gets or sets the time in milliseconds that the mouse has to hover over a node during
		/// a drag operation before the node is expanded.
		/// </summary>
		[ LocalizedDescription("LD_UltraTree_P_AutoDragDelay") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int AutoDragExpandDelay
		{
			get { return this.autoDragExpandDelay; }
			set
			{
				if ( value != this.autoDragExpandDelay )
				{
					// Negative delays are rejected; zero is accepted and becomes a 1 ms timer
					// interval in OnDragOver.
					if ( value < 0 )
						throw new ArgumentException( "The AutoDragExpandDelay property cannot be set to a negative value." );

					this.autoDragExpandDelay = value;
					this.NotifyPropChange( PropertyIds.AutoDragExpandDelay );
				}
			}
		}

		/// <summary>
		/// Returns true if the AutoDragExpandDelay property has been set to a non-default value.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		protected bool ShouldSerializeAutoDragExpandDelay()
		{
			return this.autoDragExpandDelay != defaultAutoDragExpandDelay;
		}

		#endregion // AutoDragExpandDelay

		#region FullRowSelect

		/// <summary>
		/// Specifies whether the whole row of a node is highlighted when it is selected.
		/// </summary>
		[ LocalizedDescription("LD_UltraTree_P_FullRowSelect") ]
		[ LocalizedCategory("LC_Appearance") ]
		public bool FullRowSelect
		{
			get { return this.fullRowSelect; }
			set
			{
				if ( value != this.fullRowSelect )
				{
					// Notifies first, then dirties the elements so the wider highlight is drawn.
					this.fullRowSelect = value;
					this.NotifyPropChange( PropertyIds.FullRowSelect );
					this.ControlUIElement.DirtyChildElements();
				}
			}
		}

		/// <summary>
		/// Returns true if the FullRowSelect property has been set to a non-default value.
		/// </summary>
		/// <returns>True if property should be serialized, false otherwise.</returns>
		protected bool ShouldSerializeFullRowSelect()
		{
			bool nonDefaultValue = true;
			// The default is false, so only true persists.
			return this.fullRowSelect == nonDefaultValue;
		}

		/// <summary>
		/// Resets FullRowSelect to its default value which is false.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetFullRowSelect()
		{
			// Writes the field without raising a property change or redrawing.
			this.fullRowSelect = false;
		}

		internal bool IsInFullRowSelectMode
		{
			// Full-row mode applies only when neither connector lines nor root lines are drawn.
			get { return this.FullRowSelect && ! this.ShowLines && ! this.ShowRootLines; }
		}

		#endregion // FullRowSelect

		#region ProcessKeyboardNavigation
		/// <summary>
		/// Selects the specified node using the owning selection strategy. 
		/// </summary>
		/// <param name="node">The node to navigate to.</param>
		/// <param name="shift">Whether the shift key is considered pressed.</param>
		/// <param name="control">Whether the control key is considered pressed.</param>
		/// <returns>True if the operation succeeded, false otherwise. </returns>
		internal bool ProcessKeyboardNavigation( UltraTreeNode node, bool shift, bool control )
		{
			if ( null != node )
			{
                // Single-select strategies get the three-argument overload; other strategies get
                // control passed twice, once more as the fourth argument. A null node or no
                // strategy returns false.
                ISelectionStrategy strategy = ((ISelectionManager)this).GetSelectionStrategy(node);
                if (null != strategy)
                {
                    if (strategy.GetType() == typeof(SelectionStrategySingle) || strategy.GetType() == typeof(SelectionStrategySingleAutoDrag))
					{
						return strategy.ProcessKeyBoardItem( node, shift, control );
					}

					return strategy.ProcessKeyBoardItem( node, shift, control, control );
                }
			}

			return false;
		}
		#endregion // ProcessKeyboardNavigation

        #region OnDragOver

        /// <summary>
        /// Called in the context of a drag and drop when the mouse drags over the control.
        /// </summary>
		/// <param name="drgevent">An instance of DragEventArgs</param>
        protected override void OnDragOver( System.Windows.Forms.DragEventArgs drgevent )
        {
			// Automatically scroll vertically when the mouse is dragged over the top or 
			// the bottom of the viewable area and expand a node when the mouse hovers over it.
			//
			if ( this.HotTrackingNode != null )
				this.HotTrackingNode = null;

			// The scroll zone is 15 pixels inside the top and bottom of the client area. Each
			// DragOver call inside the zone scrolls one small step, so the scroll speed follows
			// how often DragOver fires.
			if( this.allowAutoDragScrolling )
			{
				Point pt = this.PointToClient( new Point( drgevent.X, drgevent.Y ) );
				if( pt.Y >= 0 )
				{
					if( pt.Y < this.DisplayRectangle.Top + 15 )
						this.ScrollbarControl.ScrollVerticalPage( ScrollEventType.SmallDecrement );
				}
				if( pt.Y <= this.DisplayRectangle.Bottom )
				{
					if( pt.Y > this.DisplayRectangle.Bottom - 15 )
						this.ScrollbarControl.ScrollVerticalPage( ScrollEventType.SmallIncrement );
				}
			}

			Point nodePoint = new Point( drgevent.X, drgevent.Y );
			nodePoint = this.PointToClient( nodePoint );
			// The node under the pointer, in client coordinates, decides whether the hover timer
			// needs arming.
			UltraTreeNode node = this.GetNodeFromPoint( nodePoint );

			// The timer is created or restarted only when the pointer reaches a different node, and
			// that node is remembered so the tick can check the pointer is still over it.
			if ( node != this.autoDragExpandNode )
			{
				if ( this.dragHoverTimer == null )
				{
					this.dragHoverTimer				= Utilities.CreateTimer();
					this.dragHoverTickHandler		= new EventHandler( this.OnDragHoverTimerTick );
					this.dragHoverTimer.Tick		+= this.dragHoverTickHandler;
					// A delay of zero becomes 1 ms, because a Windows Forms timer interval must be
					// positive.
					this.dragHoverTimer.Interval	= Math.Max( 1, this.autoDragExpandDelay );
				}
				this.autoDragExpandNode				= node;
				this.dragHoverTimer.Enabled			= false;
				this.dragHoverTimer.Enabled			= true;
			}
			
			base.OnDragOver( drgevent );
        }

        #endregion OnDragOver       
        
        #region OnMouseWheel

		/// <summary>
		/// Process mouse wheel events
		/// </summary>
		/// <param name="e">A <see cref="MouseEventArgs"/> that provides information about the control's mouse pointer.</param>
		protected override void OnMouseWheel(System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				// If all the visible nodes are in view then don't process the mouse
				// wheel messages.
				//
				if( this.AllVisibleAreNodesInView )
					return;

				// Each 120-unit notch moves TopNode by one row; wheel movement toward the user
				// gives a negative delta and scrolls down. Example: delta -240 gives -2 notches,
				// so the target row is TopNode's index plus 2.
				int numTicksScrolled							= e.Delta / 120;
				int newTopRow									= -1;

				if ( numTicksScrolled < 0 )
				{
					newTopRow = this.visibleNodes.IndexOf( this.TopNode ) - numTicksScrolled;    
					ScrollEventArgs args = new ScrollEventArgs( ScrollEventType.SmallIncrement, newTopRow );
					this.ScrollbarControl.OnVerticalScroll( args );
				}
				else // numTicksScrolled >= 0 )
				{
					newTopRow = this.visibleNodes.IndexOf( this.TopNode ) - numTicksScrolled;
					ScrollEventArgs args = new ScrollEventArgs( ScrollEventType.SmallDecrement, newTopRow );
					this.ScrollbarControl.OnVerticalScroll( args );
				}
            }
			finally
			{
				// The base handler runs in finally, even when there was nothing to scroll.
				base.OnMouseWheel(e);
			}
		}
		#endregion OnMouseWheel

		#region IsPointDesignTimeActive Implementation
		/// <summary>
        /// Returns true if the passed in point is in the active design time area of the tree
		/// </summary>
		/// <param name="pt">location from mouse down event.</param>
		/// <returns>Returns true if the passed in point is in the active design time area of the tree</returns>
		protected override bool IsPointDesignTimeActive( Point pt )
		{
            // Expansion indicators, option buttons and check boxes are active at design time.
            UIElement uiElement = this.ControlUIElement.ElementFromPoint( pt );
            // Expansion indicators, option buttons and check boxes react to clicks in the
            // designer; every other point is left to the base decision.
            if ( null != uiElement )
            {
                if ( uiElement is ExpansionIndicatorUIElement ||
                    null != uiElement.GetAncestor( typeof( OptionButtonUIElement ) )  ||
                    null != uiElement.GetAncestor( typeof( CheckBoxUIElement ) ) )
                {
                    return true;
                }
            }

			return base.IsPointDesignTimeActive( pt );
		}
		#endregion IsPointDesignTimeActive Implementation

		#region ScrollBarLook

		/// <summary>
		/// Properties used to customize the look of scroll bars.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription( "LD_UltraTree_P_ScrollBarLook" ) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public ScrollBarLook ScrollBarLook
		{
			get
			{
				// Recreated when missing or disposed. It is attached to existing scroll bars,
				// hooked for change notifications and given the appearances only when the scroll
				// bar control already exists.
				if ( null == this.scrollBarLook || this.scrollBarLook.Disposed )
				{ 
					
					this.scrollBarLook = new ScrollBarLook( this.Appearances );

					if ( null != this.scrollbarControl ) 
					{ 
						
						if ( null != this.scrollbarControl.VerticalScroll )
							this.scrollbarControl.VerticalScroll.ScrollBarLook = this.scrollBarLook;

						if ( null != this.scrollbarControl.HorizontalScroll )
							this.scrollbarControl.HorizontalScroll.ScrollBarLook = this.scrollBarLook;

						this.scrollBarLook.SubObjectPropChanged += this.SubObjectPropChangeHandler;

						this.scrollBarLook.InitializeAppearances( this.Appearances );
					}

				}
				
				return this.scrollBarLook;
			}
			set
			{
				// A replaced look is unhooked, the new one is pushed to any existing scroll bars,
				// hooked and given the tree's appearances.
				if ( this.scrollBarLook == value )
					return;

				if ( this.scrollBarLook != null )
					this.scrollBarLook.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

				this.scrollBarLook = value;
				
				if ( null != this.scrollbarControl )
				{ 
					if ( null != this.scrollbarControl.VerticalScroll )
						this.scrollbarControl.VerticalScroll.ScrollBarLook = this.scrollBarLook;

					if ( null != this.scrollbarControl.HorizontalScroll )
						this.scrollbarControl.HorizontalScroll.ScrollBarLook = this.scrollBarLook;
				}

				if ( null != this.scrollBarLook )
				{ 
					this.scrollBarLook.SubObjectPropChanged += this.SubObjectPropChangeHandler;

					this.scrollBarLook.InitializeAppearances( this.Appearances );
				}

				this.NotifyPropChange( PropertyIds.ScrollBarLook, null );	
			}
		}

		/// <summary>
		/// Gets or sets the font of the control.
		/// </summary>
		public override Font Font
		{
			get 
			{
				// Passes straight through to the base control.
				return base.Font;
			}
			set
			{
				base.Font = value;
			}
		}


		/// <summary>
		/// Used by the property grid to determine whether the property's value should be displayed in bold.
		/// </summary>
		/// <returns>True if any property on the object has been set to a non-default value.</returns>
		protected bool ShouldSerializeScrollBarLook()
		{
			// Persisted only when a look exists and reports changed values.
			return null != this.scrollBarLook && this.scrollBarLook.ShouldSerialize();
		}

		/// <summary>
		/// Used by the property grid to reset the property's value to its default setting
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetScrollBarLook()
		{
			// Resets the existing look in place, keeping it hooked.
			if ( null != this.scrollBarLook )
				this.scrollBarLook.Reset();
		}

		#endregion // ScrollBarLook

		#region ExpansionIndicator Related

		/// <summary>
		/// Reset the forced expansion indicator suppression flag for the root level nodes
		/// and all of their descendants.
		/// </summary>
		public void ResetExpansionIndicator() 
		{
			// Covers the root nodes and all their descendants.
			this.ResetExpansionIndicator( this.Nodes, true );
		}

		/// <summary>
		/// Reset the forced expansion indicator suppression flag for the nodes in specified
		/// level.
		/// </summary>
		/// <param name="level">The level of the nodes.</param>
		public void ResetExpansionIndicator( int level )
		{
			// Negative levels throw. Level 0 clears the flag on the root nodes; deeper levels are
			// handed to each root's ApplySuppressionAtLevel.
			if ( level < 0 )
				throw new ArgumentException( ResourceStringManager.GetString("LE_ArgumentException_29") );

			for ( int i = 0; i < this.Nodes.Count; i++ )
			{
				UltraTreeNode childNode = this.Nodes[i];
				if ( level > 0 )
					childNode.ApplySuppressionAtLevel( level );
				else
					childNode.ForceSuppresionOfExpansionIndicator = false;
			}

			this.UIElement.DirtyChildElements( );
		}

		/// <summary>
		/// Resets forced expansion indicator supression on the specified node.
		/// </summary>
		/// <param name="node">Node to change the expansion indicator on.</param>
		public void ResetExpansionIndicator( UltraTreeNode node )
		{
			// Null throws; otherwise only this node's flag is cleared before the elements are
			// dirtied.
			if ( null == node )
				throw new ArgumentException(ResourceStringManager.GetString("LE_ArgumentException_30") );

			node.ForceSuppresionOfExpansionIndicator = false;
			
			this.UIElement.DirtyChildElements( );
		}

		/// <summary>
		/// Resets forced expansion indicator suppression on the specified nodes and optinally
		/// on all its descendant nodes.
		/// </summary>
		/// <param name="nodesCollection">Nodes collection.</param>
		/// <param name="resetAllDescendants">If true, will reset expansion indicator override on
		/// all the descendants as well</param>
		public void ResetExpansionIndicator( TreeNodesCollection nodesCollection, bool resetAllDescendants )
		{
			if ( null == nodesCollection )
				throw new ArgumentException( ResourceStringManager.GetString("LE_ArgumentException_31") );

			// With resetAllDescendants each node clears its whole subtree; otherwise only the
			// nodes in the collection are cleared. A null collection throws.
			for ( int i = 0; i < nodesCollection.Count; i++ )
			{
				UltraTreeNode childNode = nodesCollection[i];
				if ( resetAllDescendants )
					childNode.ClearForceSuppression();
				else
					childNode.ForceSuppresionOfExpansionIndicator = false;
			}

			// Dirty the ui elements.
			//
			this.UIElement.DirtyChildElements( );
		}

		#endregion // ExpansionIndicator Related

		#region OnKeyboardTimerTick
		/// <summary>
		/// Clears the keyboard search string when the keyboard search timer elapses.
		/// </summary>
		/// <param name="sender">The timer.</param>
		/// <param name="args">An EventArgs that contains the event data.</param>
		protected void OnKeyboardTimerTick( object sender, EventArgs args )
		{
			// Detaches and drops the timer so the next typed character creates a fresh one, and
			// clears the search string.
			this.keyboardTimer.Enabled	= false;
			this.keyboardTimer.Tick		-= this.keyboardTimerTickHandler;
			this.keyboardTimer			= null;
			this.searchString			= "";
		}

		/// <summary>
		/// Expands the node under the mouse when the drag hover timer elapses.
		/// </summary>
		/// <param name="sender">The timer.</param>
		/// <param name="args">An EventArgs that contains the event data.</param>
		protected void OnDragHoverTimerTick( object sender, EventArgs args )
		{
			// The timer fires once: it is torn down before anything else, and the node expands
			// only if a drag is still running, the pointer is still over the remembered node and
			// that node allows auto drag expand.
			this.dragHoverTimer.Enabled = false;
			this.dragHoverTimer.Tick	-= this.dragHoverTickHandler;
			this.dragHoverTickHandler	= null;
			this.dragHoverTimer			= null;

			if( this.isDragging == false )
				return;

			Point pt = System.Windows.Forms.Cursor.Position;
			pt = this.PointToClient( pt );
			UltraTreeNode node = this.GetNodeFromPoint( pt );

			if( node != null && node == this.autoDragExpandNode && node.CanAutoDragExpand() )
				node.Expanded = true;
		}
		#endregion OnKeyboardTimerTick

		#region ToolTipControl

		internal ToolTip ToolTipControl
		{
			get
			{
				if ( null == this.toolTipValue )
				{
					// Created on first use, bound to this control: tips show at once, stay for 5
					// seconds and are not kept on top.
					this.toolTipValue = new ToolTip( this );
					this.toolTipValue.AutoPopDelay = 5000;
					this.toolTipValue.InitialDelay = 0;
					this.toolTipValue.TopMost = false;
				}

				return this.toolTipValue;
			}
		}

		#endregion // ToolTipControl

		internal void DispatchKeyDown( KeyEventArgs e )
		{
			// Reaches the base key-down handling directly, skipping this class's OnKeyDown
			// override.
			base.OnKeyDown( e );
		}

		#region AllVisibleAreNodesInView

		internal bool AllVisibleAreNodesInView
		{
			get
			{
				// With fewer than two visible nodes nothing can scroll; otherwise true only when
				// both the first and the last visible node are in view.
				if ( this.visibleNodes.Count < 2 )
					return true;

				UltraTreeNode firstNode = this.visibleNodes[0] as UltraTreeNode;
				UltraTreeNode lastNode = this.visibleNodes[ this.visibleNodes.Count - 1 ] as UltraTreeNode;

				if ( null != firstNode && null != lastNode )
				{
					if ( firstNode.IsInView && lastNode.IsInView )
						return true;
				}
				else
					return true;

				return false;
			}
		}

		#endregion // AllVisibleAreNodesInView

        #region ISilentTextBoxOwner Members

		void ISilentTextBoxOwner.OnKeyDown(KeyEventArgs a)
		{
			// Forwards the text box's key events to the base handlers, skipping this class's
			// type-ahead handling in OnKeyPress.
			base.OnKeyDown( a );
		}

        void ISilentTextBoxOwner.OnKeyPress(KeyPressEventArgs a)
		{
			base.OnKeyPress( a );
		}

        void ISilentTextBoxOwner.OnKeyUp(KeyEventArgs a)
		{
			this.OnKeyUp( a );
		}

        /// <summary>
        /// Called by the text box when it is checking to see
        /// if it should process the given dialog key.
        /// </summary>
        /// <param name="key">The key to check</param>
        /// <returns>True to proceed, false to stop</returns>
		bool ISilentTextBoxOwner.ShouldProcessDialogKey(Keys key)
		{
			// A key the tree claims as input is not processed as a dialog key by the text box.
			return !this.IsInputKey( key );
		}
		#endregion

        #region IImageListProvider.ImageList

        /// <summary>
        /// Gets the associated ImageList.
        /// </summary>
        System.Windows.Forms.ImageList IImageListProvider.ImageList
        {
            // Exposes the same list as the ImageList property to image consumers.
            get { return this.imageList; }
        }
        #endregion IImageListProvider.ImageList

        #region HasUnmanagedCodeRights
		internal static bool HasUnmanagedCodeRights
		{
			get
			{
				try
				{
					// Assert throws a SecurityException when this code lacks the permission, and
					// that is turned into false; the result chooses between the unmanaged and the
					// restricted label editor.
					SecurityPermission security = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );
					security.Assert();
					return true;
				}
				catch
				{
					return false;
				}
			}
		}
		#endregion // HasUnmanagedCodeRights
	}
	#endregion UltraTree class definition

}
