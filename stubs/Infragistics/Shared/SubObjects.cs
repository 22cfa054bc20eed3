// Stands in for the suite's shared object model: disposable objects, sub-objects that report
// property changes to their listeners, and the sub-object collections with keyed lookup.
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;

namespace Infragistics.Shared
{
	public delegate void SubObjectPropChangeEventHandler( PropChangeInfo propChange );

	// One change notification; Trigger is the inner change that caused it, if any.
	public partial class PropChangeInfo
	{
		private object source;
		private object propId;
		private PropChangeInfo trigger;

		public PropChangeInfo( object source, object propId, PropChangeInfo trigger )
		{
			this.source = source;
			this.propId = propId;
			this.trigger = trigger;
		}

		public object Source { get { return this.source; } }
		public object PropId { get { return this.propId; } }
		public PropChangeInfo Trigger { get { return this.trigger; } }

		// The first change in the chain (this one included) with the given property id.
		public PropChangeInfo FindPropId( object propId )
		{
			for ( PropChangeInfo info = this; info != null; info = info.trigger )
			{
				if ( object.Equals( info.propId, propId ) )
					return info;
			}
			return null;
		}

		// The first change in the chain (this one included) raised by the given source; the change
		// that started the chain when no change is (so null finds the start).
		public PropChangeInfo FindTrigger( object source )
		{
			PropChangeInfo info = this;
			while ( info.source != source && info.trigger != null )
				info = info.trigger;
			return info;
		}
	}

	public abstract partial class DisposableObject : IDisposable
	{
		private bool disposed;

		public bool Disposed { get { return this.disposed; } }

		public void Dispose()
		{
			if ( this.disposed )
				return;
			this.disposed = true;
			this.OnDispose();
			GC.SuppressFinalize( this );
		}

		protected virtual void OnDispose()
		{
		}

		// True when the type's assembly carries the same public key as this assembly.
		public static bool HasSamePublicKey( Type type )
		{
			if ( type == null )
				return false;
			byte[] mine = typeof( DisposableObject ).Assembly.GetName().GetPublicKey() ?? new byte[0];
			byte[] theirs = type.Assembly.GetName().GetPublicKey() ?? new byte[0];
			if ( mine.Length != theirs.Length )
				return false;
			for ( int i = 0; i < mine.Length; i++ )
			{
				if ( mine[i] != theirs[i] )
					return false;
			}
			return true;
		}

		// Deep copy through binary serialization; the binder maps the stored types back.
		public static object CloneSerializableObject( object obj, SerializationBinder binder )
		{
			if ( obj == null )
				return null;
			BinaryFormatter formatter = new BinaryFormatter();
			using ( MemoryStream stream = new MemoryStream() )
			{
				formatter.Serialize( stream, obj );
				stream.Position = 0;
				formatter.Binder = binder;
				return formatter.Deserialize( stream );
			}
		}

		public static object CloneSerializableObject( object obj )
		{
			return CloneSerializableObject( obj, null );
		}
	}

	public abstract partial class SubObjectBase : DisposableObject
	{
		protected object tagValue;
		private SubObjectPropChangeEventHandler subObjectPropChangeHandler;

		public event SubObjectPropChangeEventHandler SubObjectPropChanged;

		protected SubObjectBase()
		{
		}

		// Hook this into the SubObjectPropChanged event of owned sub-objects.
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if ( this.subObjectPropChangeHandler == null )
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );
				return this.subObjectPropChangeHandler;
			}
		}

		protected virtual void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
		}

		protected virtual void NotifyPropChange( object propId, PropChangeInfo trigger )
		{
			SubObjectPropChangeEventHandler handler = this.SubObjectPropChanged;
			if ( handler != null )
				handler( new PropChangeInfo( this, propId, trigger ) );
		}

		// Forgets the listeners, for a copy made with MemberwiseClone.
		internal void ResetListeners()
		{
			this.SubObjectPropChanged = null;
		}

		// Passes a listened-to change on unchanged.
		internal void RaisePropChange( PropChangeInfo propChange )
		{
			SubObjectPropChangeEventHandler handler = this.SubObjectPropChanged;
			if ( handler != null )
				handler( propChange );
		}

		protected void NotifyPropChange( object propId )
		{
			this.NotifyPropChange( propId, null );
		}

		public object Tag
		{
			get { return this.tagValue; }
			set { this.tagValue = value; }
		}

		public bool ShouldSerializeTag()
		{
			return this.tagValue != null && this.tagValue.GetType().IsSerializable;
		}

		public void ResetTag()
		{
			this.tagValue = null;
		}

		protected void SerializeTag( SerializationInfo info )
		{
			if ( this.ShouldSerializeTag() )
				info.AddValue( "Tag", this.tagValue );
		}

		protected void DeserializeTag( SerializationEntry entry )
		{
			this.tagValue = entry.Value;
		}

		public virtual bool ShouldSerialize()
		{
			return this.ShouldSerializeTag();
		}

		protected override void OnDispose()
		{
			this.SubObjectPropChanged = null;
			base.OnDispose();
		}
	}

	public interface IKeyedSubObject
	{
		string Key { get; set; }
		void OnAddedToCollection( KeyedSubObjectsCollectionBase collection );
		void OnRemovedFromCollection( KeyedSubObjectsCollectionBase collection );
	}

	public interface IKeyedSubObjectEx : IKeyedSubObject
	{
		string KeyLowercaseInterned { get; }
	}

	public abstract partial class KeyedSubObjectBase : SubObjectBase, IKeyedSubObjectEx
	{
		private string key;
		private KeyedSubObjectsCollectionBase primaryCollection;

		protected KeyedSubObjectBase()
		{
		}

		protected KeyedSubObjectBase( string key )
		{
			this.key = key;
		}

		public virtual string Key
		{
			get { return this.key; }
			set
			{
				if ( value == this.key )
					return;
				if ( value != null && value.Length > 0 && this.primaryCollection != null
					&& !this.primaryCollection.AllowDuplicateKeys && this.primaryCollection.Exists( value )
					&& this.primaryCollection.GetItemByKey( value ) != this )
					throw new ArgumentException( ResourceStrings.GetString( "LE_ArgumentException_KeyExists" ), "value" );
				this.key = value;
				this.NotifyPropChange( "Key" );
			}
		}

		public bool ShouldSerializeKey()
		{
			return this.key != null && this.key.Length > 0;
		}

		public void ResetKey()
		{
			this.Key = null;
		}

		// The first collection this object was added to.
		public KeyedSubObjectsCollectionBase PrimaryCollection
		{
			get { return this.primaryCollection; }
			set { this.primaryCollection = value; }
		}

		protected virtual void OnAddedToCollection( KeyedSubObjectsCollectionBase collection )
		{
			if ( this.primaryCollection == null )
				this.primaryCollection = collection;
		}

		protected virtual void OnRemovedFromCollection( KeyedSubObjectsCollectionBase collection )
		{
			if ( this.primaryCollection == collection )
				this.primaryCollection = null;
		}

		void IKeyedSubObject.OnAddedToCollection( KeyedSubObjectsCollectionBase collection )
		{
			this.OnAddedToCollection( collection );
		}

		void IKeyedSubObject.OnRemovedFromCollection( KeyedSubObjectsCollectionBase collection )
		{
			this.OnRemovedFromCollection( collection );
		}

		string IKeyedSubObjectEx.KeyLowercaseInterned
		{
			get { return this.key == null ? null : string.Intern( this.key.ToLowerInvariant() ); }
		}

		public override string ToString()
		{
			return this.key != null ? this.key : base.ToString();
		}
	}

	// A sub-object holding an ordered list of items.
	public abstract partial class DisposableObjectCollectionBase : SubObjectBase, ICollection
	{
		private ArrayList list;

		protected virtual int InitialCapacity { get { return 10; } }

		public virtual bool IsReadOnly { get { return false; } }

		protected ArrayList List
		{
			get
			{
				if ( this.list == null )
					this.list = new ArrayList( Math.Max( 0, this.InitialCapacity ) );
				return this.list;
			}
		}

		public virtual int Count { get { return this.list == null ? 0 : this.list.Count; } }

		public virtual object GetItem( int index )
		{
			return this.List[index];
		}

		public bool Contains( object value )
		{
			return this.list != null && this.list.Contains( value );
		}

		public int IndexOf( object value )
		{
			return this.list == null ? -1 : this.list.IndexOf( value );
		}

		protected virtual object[] CreateArray()
		{
			return new object[this.Count];
		}

		public virtual object[] All
		{
			get
			{
				object[] array = this.CreateArray();
				this.List.CopyTo( array, 0 );
				return array;
			}
			set
			{
				this.List.Clear();
				if ( value != null )
					this.List.AddRange( value );
			}
		}

		public void CopyTo( Array array, int index )
		{
			this.List.CopyTo( array, index );
		}

		public bool IsSynchronized { get { return false; } }

		public object SyncRoot { get { return this.List.SyncRoot; } }

		public IEnumerator GetEnumerator()
		{
			return this.List.GetEnumerator();
		}

		protected override void OnDispose()
		{
			if ( this.list != null )
			{
				foreach ( object item in this.list )
				{
					IDisposable disposable = item as IDisposable;
					if ( disposable != null )
						disposable.Dispose();
				}
				this.list.Clear();
			}
			base.OnDispose();
		}
	}

	public abstract partial class SubObjectsCollectionBase : DisposableObjectCollectionBase
	{
		protected int InternalAdd( object value )
		{
			return this.List.Add( value );
		}

		protected void InternalAddRange( object[] values )
		{
			for ( int i = 0; i < values.Length; i++ )
				this.InternalAdd( values[i] );
		}

		protected virtual void InternalInsert( int index, object value )
		{
			this.List.Insert( index, value );
		}

		protected virtual void InternalRemove( object value )
		{
			this.List.Remove( value );
		}

		protected void InternalRemove( int index )
		{
			this.InternalRemove( this.List[index] );
		}

		protected virtual void InternalClear()
		{
			this.List.Clear();
		}
	}

	// A collection whose items can also be found by their (case-insensitive) key.
	public abstract partial class KeyedSubObjectsCollectionBase : SubObjectsCollectionBase
	{
		public virtual bool AllowDuplicateKeys { get { return false; } }

		public bool Exists( string key )
		{
			return this.IndexOf( key ) >= 0;
		}

		public virtual int IndexOf( string key )
		{
			if ( key == null || key.Length == 0 )
				return -1;
			for ( int i = 0; i < this.Count; i++ )
			{
				IKeyedSubObject item = this.List[i] as IKeyedSubObject;
				if ( item != null && string.Compare( item.Key, key, StringComparison.OrdinalIgnoreCase ) == 0 )
					return i;
			}
			return -1;
		}

		protected virtual IKeyedSubObject GetItem( string key )
		{
			int index = this.IndexOf( key );
			if ( index < 0 )
				throw new ArgumentException( ResourceStrings.GetString( "LE_ArgumentException_KeyNotFound" ), "key" );
			return (IKeyedSubObject)this.List[index];
		}

		internal IKeyedSubObject GetItemByKey( string key )
		{
			return this.GetItem( key );
		}

		protected void ValidateKey( IKeyedSubObject item )
		{
			if ( item != null && !this.AllowDuplicateKeys && item.Key != null && item.Key.Length > 0 && this.Exists( item.Key ) )
				throw new ArgumentException( ResourceStrings.GetString( "LE_ArgumentException_KeyExists" ), "key" );
		}

		protected new int InternalAdd( object value )
		{
			this.ValidateKey( value as IKeyedSubObject );
			int index = base.InternalAdd( value );
			IKeyedSubObject item = value as IKeyedSubObject;
			if ( item != null )
				item.OnAddedToCollection( this );
			return index;
		}

		protected override void InternalInsert( int index, object value )
		{
			this.ValidateKey( value as IKeyedSubObject );
			base.InternalInsert( index, value );
			IKeyedSubObject item = value as IKeyedSubObject;
			if ( item != null )
				item.OnAddedToCollection( this );
		}

		protected override void InternalRemove( object value )
		{
			base.InternalRemove( value );
			IKeyedSubObject item = value as IKeyedSubObject;
			if ( item != null )
				item.OnRemovedFromCollection( this );
		}

		protected override void InternalClear()
		{
			object[] items = this.List.ToArray();
			base.InternalClear();
			foreach ( object value in items )
			{
				IKeyedSubObject item = value as IKeyedSubObject;
				if ( item != null )
					item.OnRemovedFromCollection( this );
			}
		}
	}

	// Enumerates a collection's items; Current is typed by the derived enumerators.
	public abstract partial class DisposableObjectEnumeratorBase : IEnumerator
	{
		private ICollection collection;
		private IEnumerator inner;

		protected DisposableObjectEnumeratorBase( ICollection collection )
		{
			this.collection = collection;
			this.inner = new ArrayList( collection ).GetEnumerator();
		}

		public object Current { get { return this.inner.Current; } }

		public bool MoveNext()
		{
			return this.inner.MoveNext();
		}

		public void Reset()
		{
			this.inner = new ArrayList( this.collection ).GetEnumerator();
		}
	}

	public interface ISelectableItem
	{
		bool IsSelected { get; }
		bool IsTabStop { get; }
	}
}
