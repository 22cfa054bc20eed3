// Stands in for the suite's licence types. The provider grants a licence for run-time use and
// never for design-time use, where the developer's installed licence would be needed.
using System;
using System.ComponentModel;

namespace Infragistics.Shared
{
	public interface IUltraLicensedComponent
	{
		UltraLicense License { get; }
	}

	public partial class UltraLicense : License
	{
		private Type type;
		private string key;

		public UltraLicense( Type type, string key )
		{
			this.type = type;
			this.key = key;
		}

		public override string LicenseKey { get { return this.key; } }

		public override void Dispose()
		{
			this.type = null;
		}
	}

	public partial class UltraLicenseProvider : LicenseProvider
	{
		public override License GetLicense( LicenseContext context, Type type, object instance, bool allowExceptions )
		{
			if ( context != null && context.UsageMode == LicenseUsageMode.Runtime )
				return new UltraLicense( type, string.Empty );
			if ( allowExceptions )
				throw new LicenseException( type, instance );
			return null;
		}
	}

	public abstract partial class UltraProductInfoBase
	{
		protected UltraProductInfoBase( string productName )
		{
		}
	}

	public partial class UltraProductInfo : UltraProductInfoBase
	{
		public UltraProductInfo( string productName, string productId, string code, Guid guid, bool isSuite, int majorVersion, int minorVersion )
			: base( productName )
		{
		}
	}

	[AttributeUsage( AttributeTargets.Class, AllowMultiple = false, Inherited = false )]
	public abstract partial class UltraLicenseAttributeBase : Attribute
	{
		protected UltraLicenseAttributeBase( string productName )
		{
		}

		public abstract UltraProductInfoBase[] LicensedWithProducts { get; }
	}
}
