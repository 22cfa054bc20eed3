/*
 * The tree's list of selected nodes. To outside callers it reports itself as read-only, and the
 * tree changes it only through the internal add, remove and insert methods. Clear deselects each
 * node rather than removing it from the list directly. SortSelectedNodes rebuilds the list in the
 * order the nodes appear in their nodes collection: it walks that collection, keeps the nodes
 * whose Selected flag is set, appends the selected nodes under other parents in their current
 * order, clears the list, re-adds them in that order, and then marks the
 * tree's UI for relayout.
 */
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// Nodes selected in the tree control.
	/// </summary>
	public class SelectedNodesCollection : Infragistics.Shared.SubObjectsCollectionBase
	{
		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		public SelectedNodesCollection () 
		{
		}
		#endregion 
		
		#region InitialCapacity

		/// <summary>
		/// Initial capacity of to create the underlying list object for the collection.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected override int InitialCapacity
		{
			get
			{
				// The underlying list starts with room for 50 nodes.
				return 50;
			}
		}
		#endregion // InitialCapacity 

		#region IsReadOnly

		/// <summary>
		/// Returns true if the underlying collection is readonly.
		/// </summary>
		public override bool IsReadOnly
		{
			get
			{
				// Reporting read-only keeps public callers from changing the list through the
				// collection interface. The internal methods below write to it directly.
				return true;
			}
		}
		#endregion IsReadOnly

		#region AddNode
		internal int AddNode( UltraTreeNode node )
		{
			// The node's position in the underlying list is returned.
			return this.List.Add( node );
		}
		#endregion AddNode

		#region RemoveNode
		internal void RemoveNode( UltraTreeNode node )
		{
			base.InternalRemove(node);
		}
		#endregion RemoveNode

		#region InsertNode
		internal void InsertNode( int index, UltraTreeNode node )
		{
			base.InternalInsert( index, node );
		}
		#endregion InsertNode

		#region GetEnumerator()

		/// <summary>
		/// Returns an enumerator for elements in this collection.
		/// </summary>
		/// <returns></returns>
		public NodeEnumerator GetEnumerator( )
		{
			return new NodeEnumerator( this );
		}
		#endregion // GetEnumerator()

		#region Item

		/// <summary>
		/// Gets an item based on ordinal position.
		/// </summary>
		public UltraTreeNode this[int index] 
		{
			get
			{
				return (UltraTreeNode)this.GetItem( index );
			}
		}
		#endregion Item

		#region Clear

		/// <summary>
		/// Clears the Nodes collection.
		/// </summary>
		public void Clear()
		{
			// Each node is deselected through its Selected property. Per the comment below, this
			// raises the SelectionChange event for every node rather than silently emptying the
			// list.
			NodeEnumerator enumerator = this.GetEnumerator();

			while ( enumerator.MoveNext() )
			{
				UltraTreeNode node = enumerator.Current;
		
				// this will fire the SelectionChange event.
				node.Selected = false;
			}
		}	
		#endregion // Clear

		#region SortSelectedNodes
        /// <summary>
        /// Sorts the nodes by their position.
        /// </summary>
        internal void SortSelectedNodes()
        {
            // An empty list returns immediately, which also keeps this[0] from being read when
            // there is no item.
            if (this.Count == 0)
                return;

            // Need to access all parents, but the base collection class dosen't give us 
            // the option to access the collection of its items, so need to create 
            // a temp array.
            //
            UltraTree tree = this[0].Control;

            // The nodes are gathered in a temporary collection first, because the list is cleared
            // before they are re-added.
            SelectedNodesCollection newList = new SelectedNodesCollection();
            TreeNodesCollection nodesInPosition = null;

            // A root-level first node means the tree's root Nodes are scanned. Otherwise, that
            // node's parent's child collection is scanned.
            if (this[0].Level == 0)
                nodesInPosition = tree.Nodes;
            else
                nodesInPosition = this[0].Parent.Nodes;

            // For each pos nodes see if its selected. If so add it to our new
            // sorted list.
            //
            NodeEnumerator enum2 = nodesInPosition.GetEnumerator();
            while (enum2.MoveNext())
            {
                // Only the collection picked above is walked, so the rebuilt order is that
                // collection's order. For example, with siblings A, B, C, D and a list of [D, B],
                // the result is [B, D].
                UltraTreeNode node = enum2.Current;

                // Dont resort unselected nodes
                //
                if (node.Selected)
                    newList.AddNode(node);
            }

            // Selected nodes under other parents are kept, after the scanned ones, in their
            // current relative order.
            //
            NodeEnumerator enumOthers = this.GetEnumerator();
            while (enumOthers.MoveNext())
            {
                if (enumOthers.Current.Parent != this[0].Parent)
                    newList.AddNode(enumOthers.Current);
            }

            // Clear all the nodes since we know we have
            // everything selected in our newList
            //
            this.InternalClear();

            // Add all of the selected nodes back into our
            // ordered list.
            //
            enum2 = newList.GetEnumerator();
            while (enum2.MoveNext())
            {
                UltraTreeNode node = enum2.Current;
                // The nodes are re-added with AddNode, which appends, so the list ends in scan
                // order.
                this.AddNode(node);
            }

            // Force UI to update
            //
            tree.UIElement.DirtyChildElements();
        }
        #endregion // SortSelectedNodes

        #region SortByPosition
        /// <summary>
        /// Sorts the nodes by their position.
        /// </summary>
        public void SortByPosition()
        {
            // This is the public entry point to the same sort the tree runs internally.
            this.SortSelectedNodes();
        }
        #endregion // SortByPosition



    } // SelectedNodesCollection
}
