// Stands in for the suite's key action mapping bases: a mapping pairs a key and modifier keys with
// an action, allowed only in states that hold all required and none of the disallowed bits.
using System;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
	public abstract partial class KeyActionMappingBase : SubObjectBase
	{
		private Keys keyCode;
		private Enum actionCode;
		private long stateDisallowed, stateRequired;
		private SpecialKeys specialKeysDisallowed, specialKeysRequired;

		protected KeyActionMappingBase( Keys keyCode, Enum actionCode, long stateDisallowed, long stateRequired, SpecialKeys specialKeysDisallowed, SpecialKeys specialKeysRequired )
		{
			this.keyCode = keyCode;
			this.actionCode = actionCode;
			this.stateDisallowed = stateDisallowed;
			this.stateRequired = stateRequired;
			this.specialKeysDisallowed = specialKeysDisallowed;
			this.specialKeysRequired = specialKeysRequired;
		}

		public Keys KeyCode
		{
			get { return this.keyCode; }
			set { this.keyCode = value; }
		}

		public Enum ActionCode
		{
			get { return this.actionCode; }
			set { this.actionCode = value; }
		}

		public long StateDisallowed
		{
			get { return this.stateDisallowed; }
			set { this.stateDisallowed = value; }
		}

		public long StateRequired
		{
			get { return this.stateRequired; }
			set { this.stateRequired = value; }
		}

		public SpecialKeys SpecialKeysDisallowed
		{
			get { return this.specialKeysDisallowed; }
			set { this.specialKeysDisallowed = value; }
		}

		public SpecialKeys SpecialKeysRequired
		{
			get { return this.specialKeysRequired; }
			set { this.specialKeysRequired = value; }
		}

		public bool Matches( Keys keyCode, SpecialKeys pressed, long state )
		{
			return keyCode == this.keyCode
				&& ( pressed & this.specialKeysRequired ) == this.specialKeysRequired
				&& ( pressed & this.specialKeysDisallowed ) == 0
				&& ( state & this.stateRequired ) == this.stateRequired
				&& ( state & this.stateDisallowed ) == 0;
		}
	}

	// The default mappings are loaded on first use.
	public abstract partial class KeyActionMappingsBase : KeyedSubObjectsCollectionBase
	{
		private int initialCapacity;
		private bool mappingsLoaded;

		protected KeyActionMappingsBase( int initialCapacity )
		{
			this.initialCapacity = initialCapacity;
		}

		protected override int InitialCapacity { get { return this.initialCapacity; } }

		public abstract void LoadDefaultMappings();

		public void VerifyMappingsAreLoaded()
		{
			if ( this.mappingsLoaded )
				return;
			this.mappingsLoaded = true;
			this.LoadDefaultMappings();
		}

		public int Add( KeyActionMappingBase mapping )
		{
			this.VerifyMappingsAreLoaded();
			return this.InternalAdd( mapping );
		}

		public void Remove( KeyActionMappingBase mapping )
		{
			this.VerifyMappingsAreLoaded();
			this.InternalRemove( mapping );
		}

		public void Clear()
		{
			this.mappingsLoaded = true;
			this.InternalClear();
		}

		public static SpecialKeys SpecialKeysFrom( Keys keyData )
		{
			SpecialKeys keys = SpecialKeys.None;
			if ( ( keyData & Keys.Shift ) != 0 ) keys |= SpecialKeys.Shift;
			if ( ( keyData & Keys.Control ) != 0 ) keys |= SpecialKeys.Ctrl;
			if ( ( keyData & Keys.Alt ) != 0 ) keys |= SpecialKeys.Alt;
			return keys;
		}

		public bool IsKeyMapped( Keys keyData, long currentState )
		{
			this.VerifyMappingsAreLoaded();
			Keys keyCode = keyData & Keys.KeyCode;
			SpecialKeys pressed = SpecialKeysFrom( keyData );
			for ( int i = 0; i < this.Count; i++ )
			{
				if ( ( (KeyActionMappingBase)this.List[i] ).Matches( keyCode, pressed, currentState ) )
					return true;
			}
			return false;
		}

		public bool IsActionAllowed( Enum actionCode, long currentState )
		{
			this.VerifyMappingsAreLoaded();
			for ( int i = 0; i < this.Count; i++ )
			{
				KeyActionMappingBase mapping = (KeyActionMappingBase)this.List[i];
				if ( object.Equals( mapping.ActionCode, actionCode ) && ( currentState & mapping.StateRequired ) == mapping.StateRequired
					&& ( currentState & mapping.StateDisallowed ) == 0 )
					return true;
			}
			return false;
		}
	}
}
