/*
 * A docked strip control that shows the tabs of auto-hidden panes, with one UnpinnedTabInfo group
 * per parent DockableGroupPane. AddTab moves a pane's tab out of its group's own TabInfo into the
 * matching strip group, creating that group when needed. RemoveTab moves the tab back and disposes
 * a group once it is empty. Both end in UpdateTabAreaSize, which gives every group the same tab
 * height, sets the strip's thickness and hides the strip when it is empty. Property changes on a
 * group reach OnSubObjectPropChanged, which marks the UI element for re-layout.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Win.UltraWinDock.Design;
using Infragistics.Win.UltraWinTabs;
using System.ComponentModel.Design;

namespace Infragistics.Win.UltraWinDock
{
    /// <summary>
	/// Internal control for displaying unpinned tabs. 
	/// </summary>
	/// <remarks>
	/// <p class="body">This internal class gets added to various docked areas
	/// based on where the unpinned tabs are located at that time.</p>
	/// </remarks>	
	/// <seealso cref="TabGroupUIElement"/>
	[ToolboxItem(false)]
	[Designer(typeof(UnpinnedTabAreaControlDesigner), typeof(IDesigner))]
	public class UnpinnedTabArea : DockControlBase, IDockingArea, IUltraControlElement
    {
		/// <summary>
		/// EdgePadding is added to the strip's thickness, and the UI element also uses it as a
		/// content offset. TabSpacing is the gap between consecutive groups along the strip.
		/// </summary>
		internal const int	EdgePadding		= 2;
        internal const int	TabSpacing		= 11;

		/// <summary>
		/// Initializes a new instance of the UnpinnedTabArea class.
		/// </summary>
		public UnpinnedTabArea() : base()
		{
			// Fixed width and height plus the non-selectable style make the strip a passive
			// display.
			this.SetStyle( ControlStyles.FixedHeight, true);
			this.SetStyle( ControlStyles.FixedWidth, true);
			this.SetStyle( ControlStyles.Selectable, false);
			this.SetStyle( ControlStyles.StandardClick, true );
			this.SetStyle( ControlStyles.StandardDoubleClick, false );
			this.UpdateStyles();
		}

		// get the UIElement reference of the the area
		private UnpinnedTabAreaUIElement	controlUIElement = null;

		// collection of tab groups
		private UnpinnedTabInfoCollection	tabGroups = null;

		/// <summary>
		/// Gets the associated UI element that displays this control.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			get 
			{
				// Created lazily, and only once an Owner exists. Until then the property returns
				// null.
				if (this.controlUIElement == null && this.Owner!=null)
					this.controlUIElement = new UnpinnedTabAreaUIElement(this, this.Owner as UltraDockManager );
				return this.controlUIElement;
			}
		}

		internal UnpinnedTabInfoCollection TabGroups
		{
			get
			{
				if (this.tabGroups == null)
					this.tabGroups = new UnpinnedTabInfoCollection();
				return this.tabGroups;
			}
		}

		/// <summary>
		/// Strips docked left or right run vertically, so their thickness is Width instead of
		/// Height.
		/// </summary>
		internal bool	IsVertical
		{
			get
			{
				return Dock == DockStyle.Left ||
					Dock == DockStyle.Right;
			}
		}

		/// <summary>
		/// Returns the instance of the dock manager associated with the control or null.
		/// </summary>
		[Browsable(false)]
		public UltraDockManager Manager
		{
			get { return this.Owner as UltraDockManager; }
		}

		/// <summary>
		/// Called when a property of an object that is a subobject of the main flags object was changed.
		/// </summary>
		/// <param name="propChange">Class used to communicate information regarding the property change</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			this.ControlUIElement.DirtyChildElements(true);
		}

		internal void AddTab( DockableControlPane pane )
		{
			// Groups are keyed by the pane's parent, so all unpinned panes of one group share one
			// tab group in the strip.
			DockableGroupPane group = pane.Parent;

			UnpinnedTabInfo tabGroup = this.TabGroups.FindTabInfo( group );
			if ( null == tabGroup )
			{
				tabGroup = new UnpinnedTabInfo( group );
				// Tabs are placed on the side opposite the docked edge. For example, a left-docked
				// strip gets TabLocation.Right.
				switch ( this.Dock )
				{
					case DockStyle.Left:
						tabGroup.Settings.TabLocation = TabLocation.Right;
						break;
					case DockStyle.Right:
						tabGroup.Settings.TabLocation = TabLocation.Left;
						break;
					case DockStyle.Top:
						tabGroup.Settings.TabLocation = TabLocation.Bottom;
						break;
					case DockStyle.Bottom:
						tabGroup.Settings.TabLocation = TabLocation.Top;
						break;
				}
				tabGroup.Settings.AutoSelectDelay = 250;
				tabGroup.AssociatedControl = this;
                ((SubObjectBase)tabGroup).SubObjectPropChanged += this.SubObjectPropChangeHandler;
				this.TabGroups.AddTabInfo( tabGroup );
			}
			
			// The tab leaves its original group first. The Contains check keeps a repeated AddTab
			// from adding it to the strip group twice.
			group.TabInfo.Tabs.Remove( pane.Tab );
			if ( !tabGroup.Tabs.Contains(pane.Tab) )
			{
				tabGroup.Tabs.Add( pane.Tab );
			}

			this.UpdateTabAreaSize( );
		}

		internal void RemoveTab( DockableControlPane pane )
		{
			DockableGroupPane group = pane.Parent;

			UnpinnedTabInfo tabGroup = this.TabGroups.FindTabInfo( group );
			// When the last tab leaves, the group is removed, unhooked and disposed, so a later
			// AddTab for that parent creates a fresh group.
			tabGroup.Tabs.Remove( pane.Tab );
			if ( 0 == tabGroup.Tabs.Count )
			{
				this.TabGroups.RemoveTabInfo( tabGroup );
                ((SubObjectBase)tabGroup).SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                ((DisposableObject)tabGroup).Dispose();
			}

			// The tab goes back into its group's TabInfo at the index that group.FindFlagIndex
			// returns for the pane.
			int index = group.FindFlagIndex(pane);
			group.TabInfo.Tabs.Insert( pane.Tab, index );

			this.UpdateTabAreaSize( );
		}

		internal void UpdateTabAreaSize( )
		{
			// When no groups remain, the thickness is set to 0 along the strip's axis and the
			// control is hidden.
			if ( 0 == this.TabGroups.Count )
			{
				// hide the unpinned tab area
				if (this.IsVertical)
					this.Width = 0;
				else
					this.Height = 0;
				this.Visible = false;
				return;
			}

			// Call get required size on all the tab groups so the size of each
			// tab is up to date. Since tabs have been moved from other panes to the
			// unpinned tab areas, the size of the tabs could've changed since they
			// would need to fit all of them on one line. Ultimately it's the height
			// of the tab area that the requiredHeight variable below computes.
			// 
			int requiredHeight = 0;
			foreach ( UnpinnedTabInfo tabGroupInfo in this.TabGroups )
			{
				// Each group is measured after its TabHeight is set to -1, and then every group
				// gets the largest result. For example, extents of 20 and 24 give all groups
				// TabHeight 24.
				tabGroupInfo.Settings.TabHeight = -1;
				requiredHeight = Math.Max( tabGroupInfo.GetRequiredExtent( ), requiredHeight );
			}

			// Set the settings to the computed value
			// 
			foreach ( UnpinnedTabInfo tabGroupInfo in this.TabGroups )
			{
				tabGroupInfo.Settings.TabHeight = requiredHeight;
			}

			// Add the edge padding
			requiredHeight += EdgePadding;

			// Factor in the border
			UIElementBorderWidths borders = DrawUtility.CalculateBorderWidths( this.Manager.BorderStyleUnpinnedTabAreaResolved, Border3DSide.Top | Border3DSide.Bottom | Border3DSide.Left | Border3DSide.Right | Border3DSide.Middle, this.ControlUIElement );
			if ( this.IsVertical )
			{
				requiredHeight += borders.Left + borders.Right;
				this.Width = requiredHeight;
			}
			else
			{
				requiredHeight += borders.Top + borders.Bottom;
				this.Height = requiredHeight;
			}

			// Make the tab area visible if necessary
			this.Visible = this.Manager.IsUnpinnedTabAreaNeeded(this);

			// Make sure the ui element is positioned properly
			this.ControlUIElement.DirtyChildElements( );
		}

		/// <summary>
		/// Returns true when the pane's parent has a group in this strip, whether or not that
		/// pane's own tab is in it.
		/// </summary>
		internal bool ContainsTab( DockableControlPane pane )
		{
			DockableGroupPane group = pane.Parent;
			return null != this.TabGroups.FindTabInfo(group);
		}


		#region IDockingArea interface implementation

		/// <summary>
		/// The docking area manager gets different priorities for vertical and horizontal strips.
		/// Fill and None return 0.
		/// </summary>
		int IDockingArea.PriorityLevel
		{
			get
			{
				switch ( this.Dock )
				{
					case DockStyle.Left:
					case DockStyle.Right:
						return DockingAreaManager.PRIORITY_LEVEL_UNPINNED_TAB_AREA_VERTICAL;
					case DockStyle.Top:
					case DockStyle.Bottom:
						return DockingAreaManager.PRIORITY_LEVEL_UNPINNED_TAB_AREA_HORIZONTAL;
				}
				return 0;
			}
		}

		Infragistics.Win.ControlUIElementBase IUltraControlElement.MainUIElement
		{
			get { return this.ControlUIElement; }
		}


		#endregion IDockingArea interface implementation

    }
}
