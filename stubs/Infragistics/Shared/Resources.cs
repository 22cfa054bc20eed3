// Stands in for the suite's string lookups. The suite's resource tables are not part of this
// repository: a lookup returns the key itself when no resource holds it.
using System;
using System.Collections;
using System.Globalization;
using System.Resources;

namespace Infragistics.Shared
{
	internal static partial class ResourceLookup
	{
		private static Hashtable managers = new Hashtable();

		internal static string GetString( ResourceManager rm, string name, CultureInfo culture )
		{
			string value = null;
			try
			{
				value = rm.GetString( name, culture );
			}
			catch ( MissingManifestResourceException )
			{
			}
			return value != null ? value : name;
		}

		internal static object GetObject( ResourceManager rm, string name, CultureInfo culture )
		{
			try
			{
				return rm.GetObject( name, culture );
			}
			catch ( MissingManifestResourceException )
			{
				return null;
			}
		}

		// Looks the name up in the named table of this assembly and formats it with the arguments.
		internal static string GetString( string baseName, string name, params object[] args )
		{
			ResourceManager rm;
			lock ( managers )
			{
				rm = (ResourceManager)managers[baseName];
				if ( rm == null )
					managers[baseName] = rm = new ResourceManager( baseName, typeof( ResourceLookup ).Assembly );
			}
			string value = GetString( rm, name, null );
			if ( args != null && args.Length > 0 )
				value = string.Format( value, args );
			return value;
		}
	}

	// Strings an application supplies in place of the compiled ones.
	public partial class ResourceCustomizer
	{
		private Hashtable strings = new Hashtable();

		public string GetCustomizedString( string name )
		{
			return (string)this.strings[name];
		}

		public void SetCustomizedString( string name, string value )
		{
			this.strings[name] = value;
		}
	}

	public partial class ResourceStrings
	{
		public static string GetString( string name, params object[] args )
		{
			return ResourceLookup.GetString( "Infragistics.Shared.strings", name, args );
		}
	}

	internal sealed partial class ResourceStringManager
	{
		public static object GetCultureObjectResource( CultureInfo culture, string name )
		{
			return ResourceLookup.GetObject( GetLoader().rm, name, culture );
		}
	}
}
