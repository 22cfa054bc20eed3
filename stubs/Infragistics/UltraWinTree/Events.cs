// Stands in for the tree's event delegates and the event data classes missing beside Events.cs.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
	public delegate void AfterNodeChangedEventHandler( object sender, NodeEventArgs e );
	public delegate void AfterNodeSelectEventHandler( object sender, SelectEventArgs e );
	public delegate void BeforeNodeChangedEventHandler( object sender, CancelableNodeEventArgs e );
	public delegate void BeforeNodeSelectEventHandler( object sender, BeforeSelectEventArgs e );
	public delegate void BeforeNodeDeleteChangedEventHandler( object sender, BeforeNodesDeletedEventArgs e );
	public delegate void BeforeCheckEventHandler( object sender, BeforeCheckEventArgs e );
	public delegate void ChangedEventHandler( object sender, EventArgs e );
	public delegate void ValidateLabelEditEventHandler( object sender, ValidateLabelEditEventArgs e );
	public delegate void TreeScrollEventHandler( object sender, TreeScrollEventArgs e );

	// Event data for a node action a handler may cancel.
	public class CancelableNodeEventArgs : CancelEventArgs
	{
		private UltraTreeNode treeNode;

		public CancelableNodeEventArgs( UltraTreeNode treeNode )
		{
			this.treeNode = treeNode;
		}

		public UltraTreeNode TreeNode { get { return this.treeNode; } }
	}

	// Event data for BeforeCheck; a handler may cancel or replace the proposed value.
	public class BeforeCheckEventArgs : CancelableNodeEventArgs
	{
		private CheckState newValue;

		public BeforeCheckEventArgs( UltraTreeNode treeNode ) : base( treeNode )
		{
		}

		public CheckState NewValue
		{
			get { return this.newValue; }
			set { this.newValue = value; }
		}
	}

	// Event data for the tree's Scroll event.
	public class TreeScrollEventArgs : EventArgs
	{
		private ScrollBarType scrollBarType;
		private ScrollEventArgs scrollEventArgs;

		public TreeScrollEventArgs( ScrollBarType scrollBarType, ScrollEventArgs scrollEventArgs )
		{
			this.scrollBarType = scrollBarType;
			this.scrollEventArgs = scrollEventArgs;
		}

		public ScrollBarType ScrollBarType { get { return this.scrollBarType; } }

		public ScrollEventArgs ScrollEventArgs { get { return this.scrollEventArgs; } }
	}
}
