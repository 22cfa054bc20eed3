// Stands in for the missing half of the partial UltraTreeNode: its constructors, moving a node to
// another collection, and the small state the fragment reads.
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
	public partial class UltraTreeNode
	{
		public UltraTreeNode( string key, string text ) : base( key != null ? key : string.Empty )
		{
			this.text = text;
			this._recalcsize = true;
			this.LabelEditTimer = new Timer();
		}

		// Copy of the source node and its descendants; the copy belongs to no tree yet.
		public UltraTreeNode( UltraTreeNode source ) : this( null, strBase )
		{
			this.CopyFrom( source );
		}

		private bool ShouldSerializeSelected()
		{
			return this.selected;
		}

		// Order in which the node joined its tree (see TreeNodesCollection.ResetSortOrder).
		internal int AddedIndex
		{
			get { return this.index; }
			set { this.index = value; }
		}

		// Moves the node into the collection at the index it gets once taken out of its own.
		public void Reposition( TreeNodesCollection newNodesCollection, int index )
		{
			UltraTree oldTree = this.Control;
			TreeNodesCollection oldNodes = this.ParentNodesCollection;

			if ( oldNodes != null )
				oldNodes.RemoveNode( this );

			if ( oldTree != null && oldTree != newNodesCollection.Control )
			{
				oldTree.OnNodeRemoved( this );
				this.AttachToControl( null, null );
			}

			newNodesCollection.InsertNode( index, this );
		}
	}
}
