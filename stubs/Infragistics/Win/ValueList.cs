// Stands in for the suite's value lists: an owner (a control or editor) activates a list, drops it
// down under its edit area, and is told when the selected item changes or the list closes.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
	// A list of items with a display text for each data value.
	public interface IValueList
	{
		bool Activate( IValueListOwner owner );
		void DeActivate( IValueListOwner owner );
		bool DropDown( Rectangle rect, int index, string text );
		void CloseUp();
		bool IsDroppedDown { get; }
		int SelectedItemIndex { get; set; }
		int ItemCount { get; }
		string GetText( int index );
		string GetText( object dataValue, ref int index );
		object GetValue( int index );
		object GetValue( string text, ref int index );
		object GetValue( string text, ref int index, int startIndex, bool partial );
	}

	public interface IValueListOwner
	{
		Control Control { get; }
		Control EditControl { get; }
		ImageList ImageList { get; }
		Size SizeOfImages { get; }
		bool IsDropDownList { get; }
		ValueListsCollection ValueLists { get; }
		void ResolveValueListAppearance( ref AppearanceData appData, AppearancePropFlags flags );
		void OnCloseUp();
		void OnSelectedItemChanged();
		void OnSelectionChangeCommitted();
		void OnListGotFocus();
	}

	public partial class ValueListItem : KeyedSubObjectBase
	{
		private object dataValue;
		private string displayText;

		public ValueListItem()
		{
		}

		public ValueListItem( object dataValue, string displayText )
		{
			this.dataValue = dataValue;
			this.displayText = displayText;
		}

		public object DataValue
		{
			get { return this.dataValue; }
			set { this.dataValue = value; this.NotifyPropChange( "DataValue" ); }
		}

		// The text shown for the item; the data value's text when none is set.
		public string DisplayText
		{
			get { return this.displayText != null ? this.displayText : ( this.dataValue != null ? this.dataValue.ToString() : string.Empty ); }
			set { this.displayText = value; this.NotifyPropChange( "DisplayText" ); }
		}

		public override string ToString()
		{
			return this.DisplayText;
		}
	}

	public partial class ValueListItemsCollection : KeyedSubObjectsCollectionBase, IList
	{
		public ValueListItem this[int index] { get { return (ValueListItem)this.GetItem( index ); } }

		public int Add( ValueListItem item )
		{
			item.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			int index = this.InternalAdd( item );
			this.NotifyPropChange( "Items" );
			return index;
		}

		public ValueListItem Add( object dataValue, string displayText )
		{
			ValueListItem item = new ValueListItem( dataValue, displayText );
			this.Add( item );
			return item;
		}

		public ValueListItem Add( object dataValue )
		{
			return this.Add( dataValue, null );
		}

		public void Insert( int index, ValueListItem item )
		{
			item.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			this.InternalInsert( index, item );
			this.NotifyPropChange( "Items" );
		}

		public void Remove( ValueListItem item )
		{
			item.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalRemove( item );
			this.NotifyPropChange( "Items" );
		}

		public void RemoveAt( int index )
		{
			this.Remove( this[index] );
		}

		public void Clear()
		{
			foreach ( ValueListItem item in this.All )
				item.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalClear();
			this.NotifyPropChange( "Items" );
		}

		protected override object[] CreateArray()
		{
			return new ValueListItem[this.Count];
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( "Items", propChange );
		}

		int IList.Add( object value ) { return this.Add( (ValueListItem)value ); }
		void IList.Insert( int index, object value ) { this.Insert( index, (ValueListItem)value ); }
		void IList.Remove( object value ) { this.Remove( (ValueListItem)value ); }
		bool IList.IsFixedSize { get { return false; } }
		object IList.this[int index] { get { return this[index]; } set { throw new NotSupportedException(); } }
	}

	// The list box a value list shows when dropped down.
	public partial class DropDownListBox : ListBox
	{
		private bool wasItemClicked;

		public DropDownListBox()
		{
			this.IntegralHeight = false;
			this.BorderStyle = BorderStyle.FixedSingle;
		}

		// Whether the list closed because an item was clicked.
		public bool WasItemClicked
		{
			get { return this.wasItemClicked; }
			set { this.wasItemClicked = value; }
		}

		protected override void OnMouseUp( MouseEventArgs e )
		{
			base.OnMouseUp( e );
			if ( e.Button == MouseButtons.Left && this.IndexFromPoint( e.Location ) >= 0 )
				this.wasItemClicked = true;
		}
	}

	public partial class ValueList : KeyedSubObjectBase, IValueList
	{
		private ValueListItemsCollection items;
		private IValueListOwner owner;
		private DropDownListBox listBox;
		private int selectedItemIndex = -1;
		private int maxDropDownItems = 8;

		public ValueList()
		{
		}

		public ValueList( string key ) : base( key )
		{
		}

		public ValueListItemsCollection ValueListItems
		{
			get
			{
				if ( this.items == null )
				{
					this.items = new ValueListItemsCollection();
					this.items.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.items;
			}
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( "ValueListItems", propChange );
		}

		public int ItemCount { get { return this.items == null ? 0 : this.items.Count; } }

		public int SelectedItemIndex
		{
			get { return this.selectedItemIndex; }
			set
			{
				if ( value < -1 || value >= this.ItemCount )
					throw new ArgumentOutOfRangeException( "value" );
				if ( value == this.selectedItemIndex )
					return;
				this.selectedItemIndex = value;
				if ( this.listBox != null && this.listBox.SelectedIndex != value )
					this.listBox.SelectedIndex = value;
				if ( this.owner != null )
					this.owner.OnSelectedItemChanged();
			}
		}

		public bool IsDroppedDown
		{
			get { return this.owner != null && this.listBox != null && this.listBox.Visible && DropDownManager.IsDroppedDown( this.owner.Control ); }
		}

		public bool Activate( IValueListOwner owner )
		{
			if ( this.owner != null && this.owner != owner )
				return false;
			this.owner = owner;
			return true;
		}

		public void DeActivate( IValueListOwner owner )
		{
			if ( this.owner != owner )
				return;
			if ( this.IsDroppedDown )
				this.CloseUp();
			this.owner = null;
		}

		// Shows the items below the rectangle (screen coordinates), the index item selected.
		public bool DropDown( Rectangle rect, int index, string text )
		{
			if ( this.owner == null || this.ItemCount == 0 )
				return false;
			if ( this.listBox == null )
			{
				this.listBox = new DropDownListBox();
				this.listBox.MouseUp += new MouseEventHandler( this.ListMouseUp );
				this.listBox.SelectedIndexChanged += new EventHandler( this.ListSelectedIndexChanged );
			}
			this.listBox.WasItemClicked = false;
			this.listBox.Items.Clear();
			foreach ( ValueListItem item in this.ValueListItems )
				this.listBox.Items.Add( item.DisplayText );
			if ( index < 0 && text != null )
				this.GetValue( text, ref index );
			this.listBox.SelectedIndex = index >= 0 && index < this.ItemCount ? index : -1;
			int height = Math.Min( this.ItemCount, this.maxDropDownItems ) * this.listBox.ItemHeight + 4;
			DropDownManager.DropDown( this.owner.Control, this.listBox, this.listBox, new EventHandler( this.ListClosed ),
				rect, new Size( rect.Width, height ), new Point( rect.Left, rect.Bottom ), false, true, true, false, DropDownPosition.BelowExclusionRect );
			return true;
		}

		public void CloseUp()
		{
			if ( this.owner != null && DropDownManager.IsDroppedDown( this.owner.Control ) )
				DropDownManager.CloseDropDown( this.owner.Control );
		}

		private void ListMouseUp( object sender, MouseEventArgs e )
		{
			if ( this.listBox.WasItemClicked )
				this.CloseUp();
		}

		private void ListSelectedIndexChanged( object sender, EventArgs e )
		{
			if ( this.listBox.SelectedIndex >= 0 )
				this.SelectedItemIndex = this.listBox.SelectedIndex;
		}

		private void ListClosed( object sender, EventArgs e )
		{
			if ( this.owner == null )
				return;
			if ( this.listBox.WasItemClicked )
				this.owner.OnSelectionChangeCommitted();
			this.owner.OnCloseUp();
		}

		public string GetText( int index )
		{
			return index >= 0 && index < this.ItemCount ? this.ValueListItems[index].DisplayText : null;
		}

		// The display text of the item with the data value; index receives its position or -1.
		public string GetText( object dataValue, ref int index )
		{
			for ( int i = 0; i < this.ItemCount; i++ )
			{
				if ( object.Equals( this.ValueListItems[i].DataValue, dataValue ) )
				{
					index = i;
					return this.ValueListItems[i].DisplayText;
				}
			}
			index = -1;
			return null;
		}

		public object GetValue( int index )
		{
			return index >= 0 && index < this.ItemCount ? this.ValueListItems[index].DataValue : null;
		}

		public object GetValue( string text, ref int index )
		{
			return this.GetValue( text, ref index, 0, false );
		}

		// The data value of the first item from startIndex whose text equals the text (or, when
		// partial, starts with it), ignoring case; index receives its position or -1.
		public object GetValue( string text, ref int index, int startIndex, bool partial )
		{
			for ( int i = Math.Max( 0, startIndex ); text != null && i < this.ItemCount; i++ )
			{
				string display = this.ValueListItems[i].DisplayText;
				if ( partial ? display.StartsWith( text, StringComparison.CurrentCultureIgnoreCase ) : string.Compare( display, text, StringComparison.CurrentCultureIgnoreCase ) == 0 )
				{
					index = i;
					return this.ValueListItems[i].DataValue;
				}
			}
			index = -1;
			return null;
		}

		protected override void OnDispose()
		{
			if ( this.listBox != null )
				this.listBox.Dispose();
			base.OnDispose();
		}
	}

	public partial class ValueListsCollection : KeyedSubObjectsCollectionBase
	{
		public ValueList this[int index] { get { return (ValueList)this.GetItem( index ); } }

		public ValueList this[string key] { get { return (ValueList)this.GetItem( key ); } }

		public ValueList Add( string key )
		{
			ValueList list = new ValueList( key );
			this.Add( list );
			return list;
		}

		public int Add( ValueList list )
		{
			list.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			int index = this.InternalAdd( list );
			this.NotifyPropChange( "ValueLists" );
			return index;
		}

		public void Remove( ValueList list )
		{
			list.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalRemove( list );
			this.NotifyPropChange( "ValueLists" );
		}

		public void Clear()
		{
			foreach ( ValueList list in this.All )
				list.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalClear();
			this.NotifyPropChange( "ValueLists" );
		}

		protected override object[] CreateArray()
		{
			return new ValueList[this.Count];
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( "ValueLists", propChange );
		}
	}
}
