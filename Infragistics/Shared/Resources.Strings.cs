/*
 * Looks up the assembly's localized strings. One ResourceManager for the assembly's string table
 * is created lazily on first use and kept in a static singleton. All public lookups funnel into
 * GetStringHelper with a flag. The GetString family first checks the shared ResourceCustomizer for
 * a custom value, while the GetResource family, used for design-time text, reads only the compiled
 * resources. A null culture means the ResourceManager uses the current UI culture. When arguments
 * are passed, the found string is formatted with String.Format. Object resources are fetched by
 * name through GetCultureObjectResource.
 */
using System;
using System.Resources;
using System.Globalization;
using Infragistics.Shared;

namespace Infragistics.Shared
{
	/// <summary>
	/// Loads the resource strings of the assembly.
	/// </summary>
	internal sealed partial class ResourceStringManager
	{
		//! Create the Resources Manager
		private ResourceManager rm = null;
		
		//! Prevent Creation of ResourceStringManager instances
		/// <summary>
		/// Prevent Creation of ResourceStringManager instances
		/// </summary>
		private ResourceStringManager()
		{
			// Create ResourceManager
			//
			String strResourceClassName = "Infragistics.Win.UltraWinTree.strings";
			// Resources are read from this class's own assembly, under the fixed base name given
			// above.
			rm = new System.Resources.ResourceManager( strResourceClassName, this.GetType().Assembly );
		}
		
		//! Resource Strings
		private static ResourceStringManager loader = null;
		
		/// <summary>
		/// Loader.
		/// </summary>
		/// <returns>Shared Resource Strings Manager</returns>
		private static ResourceStringManager GetLoader()
		{
			// This uses double-checked locking. The outer check skips the lock once the loader
			// exists, and the inner check keeps two threads that both passed the outer check from
			// each creating one. The lock is taken on the class's Type object.
			if (loader == null)
			{
				Type c = typeof(ResourceStringManager);
				System.Threading.Monitor.Enter(c);
				try
				{
					if (loader == null)
						loader = new ResourceStringManager();
				}
				finally
				{
					// The lock is released in finally, so a failure while constructing the manager
					// does not leave it held.
					System.Threading.Monitor.Exit(c);
				}
			}
			return loader;
		}
			
		#region GetString

		/// <summary>
		/// Retrieves the value of a String resource.
		/// </summary>
		/// <param name="stringName">Name of the String resource to retrieve</param>
		/// <returns>Resource string, localized for the current System.Globalization.CultureInfo.</returns>
		public static String GetString(String stringName)
		{
			// A null culture makes the ResourceManager resolve the string for the current UI
			// culture.
			return GetCultureString(null, stringName);
		}

		/// <summary>
		/// Retrieves the value of a formatted String resource.
		/// </summary>
		/// <param name="stringName">Name of the String resource to retrieve</param>
		/// <param name="args">Arguments to format the string with</param>
		/// <returns>Resource string, localized for the current System.Globalization.CultureInfo.</returns>
		public static String GetFormattedString(String stringName, params object [] args)
		{
			return GetCultureFormattedString(null, stringName, args);
		}

		/// <summary>
		/// Retrieves the value of a String resource for a specific CultureInfo.
		/// </summary>
		/// <param name="formatProvider">CultureInfo for which the resource is to be localized. If the resource is not localized for this CultureInfo, the runtime falls back if needed to a less specific CultureInfo. If the resource is not localized for that CultureInfo, the runtime falls back to the default CultureInfo.</param>
		/// <param name="stringName">Name of the String resource to retrieve</param>
		/// <returns>Resource string, localized for the specified System.Globalization.CultureInfo.</returns>
		public static String GetCultureString(CultureInfo formatProvider, String stringName)
		{
			// Null arguments skip formatting, so the stored text is returned as is, including any
			// braces it contains.
			return GetCultureFormattedString(formatProvider, stringName, null);
		}	
			
		/// <summary>
		/// Retrieves the value of a formatted String resource for a specific CultureInfo.
		/// </summary>
		/// <param name="formatProvider">CultureInfo for which the resource is to be localized. If the resource is not localized for this CultureInfo, the runtime falls back if needed to a less specific CultureInfo. If the resource is not localized for that CultureInfo, the runtime falls back to the default CultureInfo.</param>
		/// <param name="stringName">Name of the String resource to retrieve</param>
		/// <param name="args">Arguments to format the string with</param>
		/// <returns>Resource string, localized for the specified System.Globalization.CultureInfo.</returns>
		/// <remarks>The resource specified by <paramref>stringName</paramref> should be compatible with the specified <paramref>formatProvider</paramref></remarks>
		public static String GetCultureFormattedString(CultureInfo formatProvider, String stringName,  params object [] args)
		{
			// Passing true lets a string registered with the customizer replace the compiled one.
			return GetStringHelper(true, formatProvider, stringName, args);
		}

		private static String GetStringHelper(bool checkCustomString, CultureInfo formatProvider, String stringName, params object [] args)
		{
			// First look for a custom string the user may have loaded
			//
			String strVal = null;
			// A customized string takes precedence. Only when it is null is the compiled resource
			// consulted.
			if (checkCustomString)
				strVal = ResourceCustomizerHolder.Customizer.GetCustomizedString(stringName);
   
			if (strVal == null)
			{
				ResourceStringManager loader = GetLoader();
				if (loader == null)
					return null;
				// A name that no resource holds yields the name itself.
				strVal = ResourceLookup.GetString(loader.rm, stringName, formatProvider);
			}

			if (args != null && args.Length > 0)
			{
				// Placeholders are filled in order. For example, "Value {0} of {1}" with the
				// arguments 3 and 5 gives "Value 3 of 5".
				strVal = String.Format(strVal, args);
			}

			return strVal;
		}
		#endregion // GetString

		#region GetResourceString

		/// <summary>
		/// Retrieves the value of a String resource for design time display of exceptions
		/// </summary>
		/// <param name="stringName">Name of the String resource to retrieve</param>
		/// <returns>Resource string, localized for the current System.Globalization.CultureInfo.</returns>
		public static String GetResourceString(String stringName)
		{
			// This is the same lookup as GetString but without the customizer, so the design-time
			// text always comes from the compiled resources.
			return GetCultureResource(null, stringName);
		}

		/// <summary>
		/// Retrieves the value of a String resource for design time display of exceptions
		/// </summary>
		/// <param name="stringName">Name of the String resource to retrieve</param>
		/// <param name="args">Arguments to format the string with</param>
		/// <returns>Resource string, localized for the current System.Globalization.CultureInfo.</returns>
		public static String GetFormattedResource(String stringName, params object [] args)
		{
			// A null culture means the current UI culture is used.
			return GetCultureFormattedResource(null, stringName, args);
		}

		/// <summary>
		/// Retrieves the value of a String resource for a specific CultureInfo for design display of exceptions
		/// </summary>
		/// <param name="formatProvider">CultureInfo for which the resource is to be localized. If the resource is not localized for this CultureInfo, the runtime falls back if needed to a less specific CultureInfo. If the resource is not localized for that CultureInfo, the runtime falls back to the default CultureInfo.</param>
		/// <param name="stringName">Name of the String resource to retrieve</param>
		/// <returns>Resource string, localized for the specified System.Globalization.CultureInfo.</returns>
		public static String GetCultureResource(CultureInfo formatProvider, String stringName)
		{
			// Null arguments mean the text is returned unformatted.
			return GetCultureFormattedResource(formatProvider, stringName, null);
		}	
			
		/// <summary>
		/// Retrieves the value of a formatted String resource for a specific CultureInfo for design time display of exceptions
		/// </summary>
		/// <param name="formatProvider">CultureInfo for which the resource is to be localized. If the resource is not localized for this CultureInfo, the runtime falls back if needed to a less specific CultureInfo. If the resource is not localized for that CultureInfo, the runtime falls back to the default CultureInfo.</param>
		/// <param name="stringName">Name of the String resource to retrieve</param>
		/// <param name="args">Arguments to format the string with</param>
		/// <returns>Resource string, localized for the specified System.Globalization.CultureInfo.</returns>
		/// <remarks>The resource specified by <paramref>stringName</paramref> should be compatible with the specified <paramref>formatProvider</paramref></remarks>
		public static String GetCultureFormattedResource(CultureInfo formatProvider, String stringName,  params object [] args)
		{
			// Passing false skips the customizer entirely.
			return GetStringHelper(false, formatProvider, stringName, args);
		}
		#endregion // GetResourceString

		#region GetObjectResource

		/// <summary>
		/// Retrieves the value of an object resource
		/// </summary>
		/// <param name="stringName">Name of the object resource to retrieve</param>
		/// <returns>Object resource, localized for the current System.Globalization.CultureInfo.</returns>
		public static object GetObjectResource( String stringName )
		{
			// The object resource is resolved for the current UI culture by passing a null
			// culture.
			return GetCultureObjectResource( null, stringName );
		}

		#endregion // GetObjectResource
    }
}
