/*
 * Keyed list of UnpinnedTabInfo groups. Add and insert ignore an item that is already present, and
 * remove ignores an item that is absent. A group pane is found by comparing each entry's Key with
 * the pane's InternalIdString.
 */
using System;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Collection of the unpinned tab groups displayed by an <see cref="UnpinnedTabArea"/>.
	/// </summary>
	internal class UnpinnedTabInfoCollection : KeyedSubObjectsCollectionBase
	{
		/// <summary>
		/// Stays at 3 unless the capacity constructor is used, and the base class reads it through
		/// InitialCapacity.
		/// </summary>
		private int initialCapacity = 3;

		internal UnpinnedTabInfoCollection()
		{
		}

		internal UnpinnedTabInfoCollection( int initialCapacity ) : this()
		{
			this.initialCapacity = initialCapacity;
		}

		/// <summary>
		/// Returns false since the collection can be modified.
		/// </summary>
		public override bool IsReadOnly
		{
			get { return false; }
		}

		/// <summary>
		/// Returns the initial capacity of the collection.
		/// </summary>
		protected override int InitialCapacity
		{
			get { return this.initialCapacity; }
		}

		/// <summary>
		/// The 'as' cast means this returns null for any stored item that is not an
		/// UnpinnedTabInfo.
		/// </summary>
		internal UnpinnedTabInfo this[ int index ]
		{
			get { return this.GetItem( index ) as UnpinnedTabInfo; }
		}

		internal UnpinnedTabInfo this[ string key ]
		{
			get { return this.GetItem( key ) as UnpinnedTabInfo; }
		}

		internal void AddTabInfo( UnpinnedTabInfo tabInfo )
		{
			// Appends at Count through InsertTabInfo, so the duplicate check applies to adds too.
			this.InsertTabInfo( this.Count, tabInfo );
		}

		internal void RemoveTabInfo( UnpinnedTabInfo tabInfo )
		{
			if ( !this.Contains( tabInfo ) )
				return;

			this.InternalRemove( tabInfo );
		}

		internal void RemoveTabInfoAt( int index )
		{
			// Goes through RemoveTabInfo, so the Contains check applies here as well.
			this.RemoveTabInfo( this[ index ] );
		}

		internal void ClearTabInfos( )
		{
			this.InternalClear();
		}

		internal void InsertTabInfo( int index, UnpinnedTabInfo tabInfo )
		{
			if ( this.Contains( tabInfo ) )
				return;

			this.InternalInsert( index, tabInfo );
		}

		/// <summary>
		/// A linear scan that throws for a null pane and returns null when no entry's Key equals
		/// the pane's InternalIdString.
		/// </summary>
		internal UnpinnedTabInfo FindTabInfo( DockableGroupPane groupPane )
		{
			if ( null == groupPane )
				throw new ArgumentNullException( ResourceStrings.GetString( "LE_V2_Exception_55" ) );

			foreach ( UnpinnedTabInfo tabInfo in this )
			{
				if ( tabInfo.Key == groupPane.InternalIdString )
					return tabInfo;
			}

			return null;
		}
	}
}
