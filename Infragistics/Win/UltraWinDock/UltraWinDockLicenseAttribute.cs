/*
 * Attribute that gives the base license class a fixed list of other products whose licenses also
 * cover the docking component. The list is built once in the static constructor and is shared by
 * every instance.
 */
using System;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// License attribute listing the products the docking component is licensed with.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	internal sealed class UltraWinDockLicenseAttribute : UltraLicenseAttributeBase
	{
		/// <summary>
		/// Filled once by the static constructor, and the same array instance is returned to every
		/// caller.
		/// </summary>
		private static UltraProductInfoBase[] licensedWithProducts;

		static UltraWinDockLicenseAttribute()
		{
			licensedWithProducts = new UltraProductInfoBase[]
			{
				new UltraProductInfo("UltraWinToolbars", "Infragistics.UltraWinToolbars.NET", "3701", new Guid("{44CDE099-C38C-4D95-9C60-8F735DFD41D6}"), true, 1, 0),
				new UltraProductInfo("UltraWinSuite", "Infragistics.UltraWinSuite.NET", "8102", new Guid("{45D15D75-8828-4224-B4BB-15C6F3144D34}"), true, 2, 0),
				new UltraProductInfo("NetAdvantage Suite", "Infragistics.NET.Advantage", "8403", new Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), true, 2, 0)
			};
		}

		/// <summary>
		/// The component name is only passed through to the base attribute.
		/// </summary>
		internal UltraWinDockLicenseAttribute( string componentName ) : base( componentName )
		{
		}

		/// <summary>
		/// Returns the products this component is licensed with.
		/// </summary>
		public override UltraProductInfoBase[] LicensedWithProducts
		{
			get { return licensedWithProducts; }
		}
	}
}
