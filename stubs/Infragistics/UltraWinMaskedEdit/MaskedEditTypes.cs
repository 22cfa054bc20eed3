// Stands in for the masked edit control's own small types: edit types, event ids and arguments,
// its event manager, licence attribute, string table and the design-time classes its attributes name.
using System;
using System.ComponentModel;
using System.Windows.Forms.Design;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinMaskedEdit
{
	public enum EditAsType { AutoSense, UseSpecifiedMask, String, Date, Time, Integer, Long, Double, Currency, DateTime }

	public enum EventIds { DataTypeChanged, MaskChanged, InvalidOperation, InvalidChar, MaskValidationError, ValueChanged }

	public class MaskChangedEventArgs : EventArgs
	{
		private string inputMask;

		public MaskChangedEventArgs( string inputMask )
		{
			this.inputMask = inputMask;
		}

		public string InputMask { get { return this.inputMask; } }
	}

	public class DataTypeChangedEventArgs : EventArgs
	{
		private Type dataType;
		private EditAsType editAs;
		private string inputMask;

		public DataTypeChangedEventArgs( Type dataType, EditAsType editAs, string inputMask )
		{
			this.dataType = dataType;
			this.editAs = editAs;
			this.inputMask = inputMask;
		}

		public Type DataType { get { return this.dataType; } }
		public EditAsType EditAs { get { return this.editAs; } }
		public string InputMask { get { return this.inputMask; } }
	}

	/// <summary>
	/// Carries no data in this stub, unlike the library's version of these arguments, which reports
	/// the failed validation, for example the text that did not match the mask.
	/// </summary>
	public class MaskValidationErrorEventArgs : EventArgs
	{
	}

	public enum MaskedEditAction { Copy, Cut, Paste }

	public class InvalidCharEventArgs : EventArgs
	{
		private char invalidChar;
		private DisplayCharBase displayChar;

		public InvalidCharEventArgs( char invalidChar, DisplayCharBase displayChar )
		{
			this.invalidChar = invalidChar;
			this.displayChar = displayChar;
		}

		public char Char { get { return this.invalidChar; } }
		public DisplayCharBase DisplayChar { get { return this.displayChar; } }
	}

	public class InvalidOperationEventArgs : EventArgs
	{
		private MaskedEditAction action;

		public InvalidOperationEventArgs( MaskedEditAction action )
		{
			this.action = action;
		}

		public MaskedEditAction Action { get { return this.action; } }
	}

	// Gates the masked edit control's events one by one.
	public class EventManager : EventManagerBase
	{
		private UltraMaskedEdit control;

		public EventManager( UltraMaskedEdit control ) : base( Enum.GetValues( typeof( EventIds ) ).Length )
		{
			this.control = control;
		}

		public bool CanFireEvent( EventIds eventId )
		{
			return this.AllEventsEnabled && this.IsEnabled( (int)eventId ) && !this.InProgress( (int)eventId );
		}

		public void IncrementInProgress( EventIds eventId )
		{
			this.IncrementInProgress( (int)eventId );
		}

		public void DecrementInProgress( EventIds eventId )
		{
			this.DecrementInProgress( (int)eventId );
		}
	}

	[AttributeUsage( AttributeTargets.Class, AllowMultiple = false, Inherited = false )]
	public sealed class UltraMaskedEditLicenseAttribute : UltraLicenseAttributeBase
	{
		private static readonly UltraProductInfoBase[] products = { new UltraProductInfo( "UltraMaskedEdit", "UltraMaskedEdit", "", Guid.Empty, false, 0, 0 ) };

		public UltraMaskedEditLicenseAttribute( string productName ) : base( productName )
		{
		}

		public override UltraProductInfoBase[] LicensedWithProducts { get { return products; } }
	}

	internal static class StringResources
	{
		public static string GetString( string name, params object[] args )
		{
			return ResourceLookup.GetString( "Infragistics.Win.UltraWinMaskedEdit.strings", name, args );
		}
	}

	public class UltraMaskedEditDesigner : ControlDesigner
	{
	}

	public class CharTypeConverter : TypeConverter
	{
	}
}
