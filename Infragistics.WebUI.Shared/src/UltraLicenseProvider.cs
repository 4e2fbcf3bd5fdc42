using System;
using System.ComponentModel;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// The kind of product a licence is for.
	/// </summary>
	public enum ProductType
	{
		WebFormsComponent = 0,
		Platform = 1,
	}

	/// <summary>
	/// Describes a product that may license a component.
	/// </summary>
	public abstract class UltraProductInfoBase
	{
		private string productName;

		protected UltraProductInfoBase( string productName )
		{
			this.productName = productName;
		}

		public string ProductName { get { return this.productName; } }
	}

	/// <summary>
	/// A licensable product: its name, its key store location, its product code and version.
	/// </summary>
	public class UltraProductInfo : UltraProductInfoBase
	{
		private string		registryPath;
		private string		productCode;
		private Guid		productId;
		private bool		storageOnly;
		private ProductType	productType;
		private int			majorVersion;
		private int			minorVersion;

		public UltraProductInfo( string productName, string registryPath, string productCode, Guid productId, bool storageOnly, ProductType productType, int majorVersion, int minorVersion )
			: base( productName )
		{
			this.registryPath = registryPath;
			this.productCode = productCode;
			this.productId = productId;
			this.storageOnly = storageOnly;
			this.productType = productType;
			this.majorVersion = majorVersion;
			this.minorVersion = minorVersion;
		}

		public string RegistryPath { get { return this.registryPath; } }
		public string ProductCode { get { return this.productCode; } }
		public Guid ProductId { get { return this.productId; } }
		public bool StorageOnly { get { return this.storageOnly; } }
		public ProductType ProductType { get { return this.productType; } }
		public int MajorVersion { get { return this.majorVersion; } }
		public int MinorVersion { get { return this.minorVersion; } }

		/// <summary>
		/// Newer products that also license what this one licenses; none are known.
		/// </summary>
		public UltraProductInfoBase[] AllNewerProducts
		{
			get { return new UltraProductInfoBase[0]; }
		}
	}

	/// <summary>
	/// The licence a component holds once validated.
	/// </summary>
	public class UltraLicense : License
	{
		private string				licenseKey;
		private UltraProductInfoBase product;

		public UltraLicense( string licenseKey, UltraProductInfoBase product )
		{
			this.licenseKey = licenseKey;
			this.product = product;
		}

		public override string LicenseKey { get { return this.licenseKey; } }

		public UltraProductInfoBase ProductInfo { get { return this.product; } }

		public override void Dispose()
		{
		}
	}

	/// <summary>
	/// A component that holds an <see cref="UltraLicense"/>.
	/// </summary>
	public interface IUltraLicensedComponent
	{
		UltraLicense License { get; }
	}

	/// <summary>
	/// Licence provider of the web controls. A component is licensed only by a key of one of the
	/// products named by its licence attribute; no key store is shipped and no key is accepted, so
	/// every validation is refused.
	/// </summary>
	public class UltraLicenseProvider : LicenseProvider
	{
		public override License GetLicense( LicenseContext context, Type type, object instance, bool allowExceptions )
		{
			UltraLicenseAttributeBase attribute = null;
			for ( Type t = type; t != null && attribute == null; t = t.BaseType )
				attribute = Attribute.GetCustomAttribute( t, typeof( UltraLicenseAttributeBase ), false ) as UltraLicenseAttributeBase;

			string component = attribute != null ? attribute.ComponentName : type.Name;
			int products = attribute != null ? attribute.AllProducts.Length : 0;

			if ( allowExceptions )
				throw new LicenseException( type, instance, string.Format( SR.GetString( "LE_UltraLicenseProvider_NotLicensed" ), component, products ) );
			return null;
		}
	}

	/// <summary>
	/// Helpers shared by the web controls.
	/// </summary>
	public static class CoreUtilities
	{
		/// <summary>
		/// Version of the controls' assemblies.
		/// </summary>
		public static Version AssemblyVersion
		{
			get { return typeof( CoreUtilities ).Assembly.GetName().Version; }
		}
	}
}
