using System;
using System.ComponentModel.Design;
using System.Resources;

namespace Infragistics.WebUI.Shared
{
    /// <summary>
    /// Indicates whether a component is licensed under the NetAdvantage suite of products
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class NetAdvantageLicenseAttribute : UltraLicenseAttributeBase
    {



        public NetAdvantageLicenseAttribute()
            : base("NetAdvantage")
        {
        }

        #region LicensedWithProducts

        public override UltraProductInfoBase[] LicensedWithProducts
        {
            get
            {
                return products;
            }
        }

        #endregion //LicensedWithProducts

        // In 3.0, all the NetAdvantage components got the NetAdvantageLicense so we'll start
        // with that list of products. We can add new linked products as necessary when new versions
        // are shipped.
        //
        // This needs to be static because the EultraLicenseSite class is cached and that cached instance will 
        // go away if new instance of this class is created.
        private static UltraProductInfoBase[] products = new UltraProductInfoBase[] { 
			new UltraProductInfo( "NetAdvantage Suite", "Infragistics.NET.Advantage", "8413", new Guid( "{2353eda0-6995-4113-807f-9eb2d7e31649}" ), true/*storageOnly*/, ProductType.WebFormsComponent, 5, 3 ) 
		};
    }
}
