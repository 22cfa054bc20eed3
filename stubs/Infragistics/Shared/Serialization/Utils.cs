// Stands in for the suite's property serialization helpers used by ISerializable members.
using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace Infragistics.Shared.Serialization
{
	public partial class Utils
	{
		public static void SerializeProperty( SerializationInfo info, string name, object value )
		{
			if ( value != null )
				info.AddValue( name, value );
		}

		public static void SerializeObjectProperty( SerializationInfo info, string name, object value )
		{
			SerializeProperty( info, name, value );
		}

		// Converts the stored value to the requested type; defaultValue when it cannot.
		public static object DeserializeProperty( SerializationEntry entry, Type type, object defaultValue )
		{
			object value = entry.Value;
			if ( value == null || type == null || type.IsInstanceOfType( value ) )
				return value;
			try
			{
				if ( type.IsEnum )
					return value is string ? Enum.Parse( type, (string)value ) : Enum.ToObject( type, value );
				if ( value is IConvertible && typeof( IConvertible ).IsAssignableFrom( type ) )
					return Convert.ChangeType( value, type, System.Globalization.CultureInfo.InvariantCulture );
				TypeConverter converter = TypeDescriptor.GetConverter( type );
				if ( converter.CanConvertFrom( value.GetType() ) )
					return converter.ConvertFrom( value );
			}
			catch ( Exception )
			{
			}
			return defaultValue;
		}
	}
}
