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

		public Type LicensedType { get { return this.type; } }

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
		private string productName;

		protected UltraProductInfoBase( string productName )
		{
			this.productName = productName;
		}

		public string ProductName { get { return this.productName; } }
	}

	public partial class UltraProductInfo : UltraProductInfoBase
	{
		private string productId;
		private string code;
		private Guid guid;
		private bool isSuite;
		private int majorVersion;
		private int minorVersion;

		public UltraProductInfo( string productName, string productId, string code, Guid guid, bool isSuite, int majorVersion, int minorVersion )
			: base( productName )
		{
			this.productId = productId;
			this.code = code;
			this.guid = guid;
			this.isSuite = isSuite;
			this.majorVersion = majorVersion;
			this.minorVersion = minorVersion;
		}
	}

	[AttributeUsage( AttributeTargets.Class, AllowMultiple = false, Inherited = false )]
	public abstract partial class UltraLicenseAttributeBase : Attribute
	{
		private string productName;

		protected UltraLicenseAttributeBase( string productName )
		{
			this.productName = productName;
		}

		public string ProductName { get { return this.productName; } }

		public abstract UltraProductInfoBase[] LicensedWithProducts { get; }
	}
}
