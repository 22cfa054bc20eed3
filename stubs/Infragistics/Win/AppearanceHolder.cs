// Stands in for the suite's appearance holder (an owner's lazily created appearance whose changes
// are passed on unchanged) and the keyed appearances collection.
using System;
using System.ComponentModel;
using Infragistics.Shared;

namespace Infragistics.Win
{
	public partial class AppearanceHolder : SubObjectBase
	{
		private AppearanceBase appearance;
		private AppearancesCollection collection;

		public AppearancesCollection Collection
		{
			get { return this.collection; }
			set { this.collection = value; }
		}

		public bool HasAppearance { get { return this.appearance != null; } }

		public AppearanceBase RootAppearance { get { return this.appearance; } }

		public AppearanceBase Appearance
		{
			get
			{
				if ( this.appearance == null )
					this.Hook( new Appearance() );
				return this.appearance;
			}
			set
			{
				if ( value == this.appearance )
					return;
				this.Unhook();
				if ( value != null )
					this.Hook( value );
			}
		}

		private void Hook( AppearanceBase value )
		{
			this.appearance = value;
			this.appearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
		}

		private void Unhook()
		{
			if ( this.appearance != null )
				this.appearance.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.appearance = null;
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.RaisePropChange( propChange );
		}

		public override bool ShouldSerialize()
		{
			return this.appearance != null && this.appearance.ShouldSerialize();
		}

		public void Reset()
		{
			this.Unhook();
		}

		public AppearanceHolder Clone()
		{
			AppearanceHolder clone = new AppearanceHolder();
			clone.InitializeFrom( this );
			return clone;
		}

		public void InitializeFrom( AppearanceHolder source )
		{
			this.collection = source.collection;
			this.Appearance = source.appearance;
		}

		protected override void OnDispose()
		{
			this.Unhook();
			base.OnDispose();
		}
	}

	public partial class AppearancesCollection : KeyedSubObjectsCollectionBase
	{
		private IImageListProvider imageListProvider;

		public AppearancesCollection( IImageListProvider imageListProvider )
		{
			this.imageListProvider = imageListProvider;
		}

		public AppearanceBase this[int index] { get { return (AppearanceBase)this.GetItem( index ); } }

		public AppearanceBase this[string key] { get { return (AppearanceBase)this.GetItem( key ); } }

		public int Add( AppearanceBase appearance )
		{
			if ( appearance == null )
				throw new ArgumentNullException( "appearance" );
			int index = this.InternalAdd( appearance );
			appearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			this.NotifyPropChange( AppearancePropIds.Key );
			return index;
		}

		public AppearanceBase Add( string key )
		{
			Appearance appearance = new Appearance( key );
			this.Add( appearance );
			return appearance;
		}

		public void Remove( AppearanceBase appearance )
		{
			if ( appearance == null || !this.Contains( appearance ) )
				return;
			appearance.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalRemove( appearance );
			this.NotifyPropChange( AppearancePropIds.Key );
		}

		public void Clear()
		{
			foreach ( AppearanceBase appearance in this.All )
				appearance.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalClear();
			this.NotifyPropChange( AppearancePropIds.Key );
		}

		protected override object[] CreateArray()
		{
			return new AppearanceBase[this.Count];
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( propChange.PropId, propChange );
		}
	}
}
