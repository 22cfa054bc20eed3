// Stands in for this assembly's string table of Infragistics.Win; missing names return the key.
using System;
using Infragistics.Shared;

namespace Infragistics.Win
{
	internal static partial class StringResources
	{
		public static string GetString( string name, params object[] args )
		{
			return ResourceLookup.GetString( "Infragistics.Win.strings", name, args );
		}
	}
}
namespace Infragistics.Shared.AppStyling
{
	// The namespace the progress bar files alias; its styling types are not used at run time.
	internal static class AppStylingNamespace
	{
	}
}
