// Stands in for the tree's node collections (root nodes, child nodes, per-level overrides) and
// the typed node enumerator.
using System;
using System.Collections;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTree
{
	public class TreeNodesCollection : KeyedSubObjectsCollectionBase
	{
		private UltraTree control;
		private UltraTreeNode parentNode;
		private Override overrideObject;

		public TreeNodesCollection( UltraTree control, UltraTreeNode parentNode )
		{
			this.control = control;
			this.parentNode = parentNode;
		}

		public UltraTree Control { get { return this.control; } }

		public UltraTreeNode this[int index] { get { return (UltraTreeNode)this.GetItem( index ); } }

		public UltraTreeNode this[string key] { get { return (UltraTreeNode)this.GetItem( key ); } }

		public new NodeEnumerator GetEnumerator()
		{
			return new NodeEnumerator( this );
		}

		// Adds a node whose text is its key.
		public UltraTreeNode Add( string key )
		{
			return this.Add( key, key );
		}

		public UltraTreeNode Add( string key, string text )
		{
			UltraTreeNode node = new UltraTreeNode( key, text );
			this.InsertNode( this.Count, node );
			return node;
		}

		internal void InsertNode( int index, UltraTreeNode node )
		{
			if ( this.control != null && node.Key != null && node.Key.Length > 0 )
				this.control.ValidateUniqueKey( node.Key );

			if ( this.control != null && node.AddedIndex < 0 )
				node.AddedIndex = this.control.AllocateNodeIndex();

			this.InternalInsert( Math.Min( index, this.Count ), node );
			node.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			node.AttachToControl( this.control, this.parentNode );
			node.ComputeLevel( this.parentNode );

			if ( this.control != null )
				this.control.RegisterNodeKey( node, true );

			this.NotifyPropChange( PropertyIds.Nodes );
			this.EnsureSortProcessed();
		}

		public void Remove( UltraTreeNode node )
		{
			if ( !this.Contains( node ) )
				return;

			if ( this.control != null )
				this.control.OnNodeRemoved( node );

			this.RemoveNode( node );
			node.AttachToControl( null, null );
		}

		// Takes the node out without detaching it (used when a node moves).
		internal void RemoveNode( UltraTreeNode node )
		{
			if ( this.control != null )
				this.control.UnregisterNodeKey( node, true );

			node.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalRemove( node );
			this.NotifyPropChange( PropertyIds.Nodes );
		}

		public void Clear()
		{
			foreach ( UltraTreeNode node in this.List.ToArray() )
				this.Remove( node );
		}

		internal void Reset()
		{
			this.Clear();

			if ( this.overrideObject != null )
				this.overrideObject.Reset();
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			if ( propChange.Source == this.overrideObject )
			{
				if ( PropertyIds.Sort.Equals( propChange.PropId ) || PropertyIds.SortComparer.Equals( propChange.PropId ) )
					this.EnsureSortProcessed();

				this.NotifyPropChange( PropertyIds.Override, propChange );
			}
			else
				this.NotifyPropChange( PropertyIds.Nodes, propChange );
		}

		#region Override

		public Override Override
		{
			get
			{
				if ( this.overrideObject == null )
				{
					this.overrideObject = new Override( this.control );
					this.overrideObject.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.overrideObject;
			}
			set
			{
				if ( value == this.overrideObject )
					return;

				if ( this.overrideObject != null )
					this.overrideObject.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

				this.overrideObject = value;

				if ( this.overrideObject != null )
				{
					this.overrideObject.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					this.overrideObject.AttachTree( this.control );
				}

				this.NotifyPropChange( PropertyIds.Override );
			}
		}

		public bool HasOverride { get { return this.overrideObject != null; } }

		#endregion Override

		#region Sorting

		// Level of the nodes held here.
		private int NodesLevel { get { return this.parentNode == null ? 0 : this.parentNode.Level + 1; } }

		// The collection's override, then the parent node's, the level's and the tree's.
		internal SortType SortResolved
		{
			get
			{
				if ( this.HasOverride && this.overrideObject.ShouldSerializeSort() )
					return this.overrideObject.Sort;

				if ( this.parentNode != null && this.parentNode.HasOverride && this.parentNode.Override.ShouldSerializeSort() )
					return this.parentNode.Override.Sort;

				if ( this.control != null && this.control.HasNodeLevelOverride( this.NodesLevel ) &&
					this.control.NodeLevelOverrides[this.NodesLevel].ShouldSerializeSort() )
					return this.control.NodeLevelOverrides[this.NodesLevel].Sort;

				if ( this.control != null )
					return this.control.SortResolved;

				return SortType.None;
			}
		}

		private IComparer SortComparerResolved
		{
			get
			{
				if ( this.HasOverride && this.overrideObject.ShouldSerializeSortComparer() )
					return this.overrideObject.SortComparer;

				if ( this.parentNode != null && this.parentNode.HasOverride && this.parentNode.Override.ShouldSerializeSortComparer() )
					return this.parentNode.Override.SortComparer;

				if ( this.control != null && this.control.HasNodeLevelOverride( this.NodesLevel ) &&
					this.control.NodeLevelOverrides[this.NodesLevel].ShouldSerializeSortComparer() )
					return this.control.NodeLevelOverrides[this.NodesLevel].SortComparer;

				if ( this.control != null )
					return this.control.SortComparerResolved;

				return null;
			}
		}

		internal void EnsureSortProcessed()
		{
			if ( this.SortResolved == SortType.Ascending || this.SortResolved == SortType.Descending )
				this.DoActualSort();
		}

		// Stable sort by the resolved comparer (by text when there is none).
		internal void DoActualSort()
		{
			IComparer comparer = this.SortComparerResolved;
			int direction = this.SortResolved == SortType.Descending ? -1 : 1;

			this.SortBy( delegate( UltraTreeNode x, UltraTreeNode y )
			{
				return direction * ( comparer != null ? comparer.Compare( x, y ) : ( (IComparable)x ).CompareTo( y ) );
			} );
		}

		// Puts the nodes back in the order they were added to the tree.
		internal void ResetSortOrder()
		{
			this.SortBy( delegate( UltraTreeNode x, UltraTreeNode y ) { return x.AddedIndex.CompareTo( y.AddedIndex ); } );
		}

		private void SortBy( Comparison<UltraTreeNode> comparison )
		{
			if ( this.Count < 2 )
				return;

			ArrayList list = this.List;
			UltraTreeNode[] nodes = (UltraTreeNode[])list.ToArray( typeof( UltraTreeNode ) );
			int[] keys = new int[nodes.Length];
			for ( int i = 0; i < keys.Length; i++ )
				keys[i] = i;

			Array.Sort( keys, delegate( int a, int b )
			{
				int result = comparison( nodes[a], nodes[b] );
				return result != 0 ? result : a.CompareTo( b );
			} );

			for ( int i = 0; i < keys.Length; i++ )
				list[i] = nodes[keys[i]];

			if ( this.control != null )
				this.control.UIElement.DirtyChildElements();
		}

		#endregion Sorting

		#region Expansion

		public void ExpandAll( ExpandAllType expand )
		{
			this.OnExpandAll( expand );
		}

		internal void OnExpandAll( ExpandAllType expand )
		{
			foreach ( UltraTreeNode node in this.List.ToArray() )
				node.ExpandAll( expand );
		}

		internal void _InitForceSupOfExpInd()
		{
			foreach ( UltraTreeNode node in this.List )
				node.ClearForceSuppression();
		}

		internal void _InitForceSupOfExpInd( int level )
		{
			foreach ( UltraTreeNode node in this.List )
				node.ApplySuppressionAtLevel( level );
		}

		#endregion Expansion

		// Checks the option button node at the index and unchecks the other option buttons.
		internal int CheckedOptionButtonIndex
		{
			set
			{
				for ( int i = 0; i < this.Count; i++ )
				{
					if ( this[i].IsStyleOptionButton )
						this[i].OptionButtonCheckState = i == value ? CheckState.Checked : CheckState.Unchecked;
				}

				if ( this.control != null )
					this.control.Invalidate();
			}
		}

		#region Attaching

		// Binds the collection and its subtree to a tree and parent node.
		internal void InitializeControl( UltraTree tree, UltraTreeNode parent )
		{
			this.control = tree;
			this.parentNode = parent;

			if ( this.overrideObject != null && tree != null )
				this.overrideObject.AttachTree( tree );

			foreach ( UltraTreeNode node in this.List )
			{
				node.AttachToControl( tree, parent );
				node.ComputeLevel( parent );
			}
		}

		// Makes this the root collection of the tree.
		internal void InitializeParent( UltraTree tree )
		{
			this.InitializeControl( tree, null );

			foreach ( UltraTreeNode node in this.List )
				tree.RegisterNodeKey( node, true );
		}

		// Replaces the nodes by copies of the source's nodes.
		internal void InitFrom( TreeNodesCollection source )
		{
			this.Clear();

			foreach ( UltraTreeNode node in source.List.ToArray() )
				this.InsertNode( this.Count, new UltraTreeNode( node ) );
		}

		internal void DeepCloneFrom( TreeNodesCollection source )
		{
			this.InitFrom( source );
		}

		#endregion Attaching
	}

	public class NodeEnumerator : DisposableObjectEnumeratorBase
	{
		public NodeEnumerator( DisposableObjectCollectionBase nodes ) : base( nodes )
		{
		}

		public new UltraTreeNode Current { get { return (UltraTreeNode)base.Current; } }
	}

	// Overrides that apply to the nodes of one level; reading an index creates the levels up to it.
	public class NodeLevelOverridesCollection : SubObjectsCollectionBase
	{
		private UltraTree control;

		public NodeLevelOverridesCollection( UltraTree control )
		{
			this.control = control;
		}

		public Override this[int level]
		{
			get
			{
				while ( this.Count <= level )
				{
					Override levelOverride = new Override( this.control );
					levelOverride.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					this.InternalAdd( levelOverride );
				}

				return (Override)this.GetItem( level );
			}
		}

		public override bool ShouldSerialize()
		{
			foreach ( Override levelOverride in this.List )
			{
				if ( levelOverride.ShouldSerialize() )
					return true;
			}
			return false;
		}

		public void Clear()
		{
			foreach ( Override levelOverride in this.List )
				levelOverride.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

			this.InternalClear();
			this.NotifyPropChange( PropertyIds.NodeLevelOverrides );
		}

		// Passes an override's change on under its own id, so the tree re-sorts or re-measures.
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( propChange.PropId, propChange );
		}
	}
}
