// Stands in for the missing half of the partial UltraTree: its constructor and defaults, the
// scroll host members the ScrollbarControl calls, and the bookkeeping when nodes leave the tree.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinTree
{
	public partial class UltraTree : ScrollHostControl
	{
		public UltraTree()
		{
			this.ultraLicense = LicenseManager.Validate( typeof( UltraTree ), this ) as UltraLicense;

			this.imagePadding = defaultImagePadding;
			this.borderStyle = UIElementBorderStyle.Default;
			this.indent = defaultIndent;
			this.scrollable = Scrollbar.ShowIfNeeded;
			this.showLines = true;
			this.showRootLines = true;
			this.nodeConnectorColor = SystemColors.ControlDark;
			this.nodeConnectorStyle = NodeConnectorStyle.Default;
			this.hideSelection = true;
			this.leftImagesSize = new Size( defaultNodeHeight, defaultNodeHeight );
			this.rightImagesSize = new Size( defaultNodeHeight, defaultNodeHeight );
			this.pathSeparator = "\\";
			this.enableVerticalScrollbar = true;
			this.enableHorizontalScrollbar = true;
			this.allowKeyboardSearch = true;
			this.allowAutoDragScrolling = true;
			this.autoDragExpandDelay = defaultAutoDragExpandDelay;
			this.visibleNodes = new ArrayList();

			this.SetStyle( ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer
				| ControlStyles.ResizeRedraw | ControlStyles.Selectable, true );
		}

		private IUIElementDrawFilter drawFilter;

		// Consulted once each node row is drawn (TreeNodeUIElement).
		[ Browsable( false ) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public IUIElementDrawFilter DrawFilter
		{
			get { return this.drawFilter; }
			set
			{
				if ( value == this.drawFilter )
					return;
				this.drawFilter = value;
				this.Invalidate();
			}
		}

		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetLeftImagesSize()
		{
			this.LeftImagesSize = new Size( defaultNodeHeight, defaultNodeHeight );
		}

		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetRightImagesSize()
		{
			this.RightImagesSize = new Size( defaultNodeHeight, defaultNodeHeight );
		}

		// Forgets the node (and its descendants) wherever the tree still refers to it.
		internal void OnNodeRemoved( UltraTreeNode node )
		{
			if ( IsNodeOrDescendant( node, this.activeNode ) )
			{
				if ( this.activeNode.IsEditing )
					this.activeNode.EndEdit( true );
				this.activeNode = null;
			}

			if ( IsNodeOrDescendant( node, this.topNode ) )
				this.topNode = null;
			if ( IsNodeOrDescendant( node, this.hotTrackingNode ) )
				this.hotTrackingNode = null;
			if ( IsNodeOrDescendant( node, this.pivotNode ) )
				this.pivotNode = null;

			for ( int i = this.visibleNodes.Count - 1; i >= 0; i-- )
			{
				if ( IsNodeOrDescendant( node, (UltraTreeNode)this.visibleNodes[i] ) )
					this.visibleNodes.RemoveAt( i );
			}

			if ( this.selectedNodes != null )
			{
				foreach ( UltraTreeNode selected in this.selectedNodes.All )
				{
					if ( IsNodeOrDescendant( node, selected ) )
					{
						selected.SetSelectedInternal( false );
						this.selectedNodes.RemoveNode( selected );
					}
				}
			}

			if ( this.uiElement != null )
				this.uiElement.DirtyChildElements();
		}

		private static bool IsNodeOrDescendant( UltraTreeNode node, UltraTreeNode other )
		{
			return other != null && ( other == node || node.IsAncestorOf( other ) );
		}

		#region ScrollHostControl

		// Vertical positions are indices into visibleNodes, horizontal ones are pixels.
		int ScrollHostControl.GetScrollMaxLimit( ScrollBarType type )
		{
			return ( (IScrollBarHost)this ).GetRowScrollRegionExtent( type );
		}

		int ScrollHostControl.GetScrollSmallChange( ScrollBarType type )
		{
			return ( (IScrollBarHost)this ).GetSmallChange( type );
		}

		int ScrollHostControl.GetScrollLargeChange( ScrollBarType type )
		{
			return ( (IScrollBarHost)this ).GetScrollRegionExtent( type );
		}

		void ScrollHostControl.InvalidateScrollArea()
		{
			this.UIElement.DirtyChildElements();
		}

		void ScrollHostControl.OnScroll( ScrollBarType type, ScrollEventArgs e, ref int newValue )
		{
			( (IScrollBarHost)this ).HandleScrollEvent( type, e, ref newValue );
		}

		Rectangle ScrollHostControl.RectInsideBorders
		{
			get { return ( (IScrollBarHost)this ).RectInsideBorders; }
		}

		#endregion ScrollHostControl
	}
}
