using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Resources;

namespace Infragistics.WebUI.Shared
{
    [AttributeUsage(AttributeTargets.Class), EditorBrowsable(EditorBrowsableState.Never)]
    public abstract class UltraLicenseAttributeBase : Attribute
    {
        private string componentName;
        private ArrayList products;

        public UltraLicenseAttributeBase(string componentName)
        {
            this.componentName = componentName;
        }

        public string ComponentName
        {
            get
            {
                return this.componentName;
            }
        }

        public abstract UltraProductInfoBase[] LicensedWithProducts
        {
            get;
        }

        #region AllProducts
        internal UltraProductInfoBase[] AllProducts
        {
            get
            {
                // load the products if they aren't already loaded
                if (products == null)
                {
                    products = new ArrayList(3);

                    this.LoadProductArray();
                }

                return (UltraProductInfoBase[])products.ToArray(typeof(UltraProductInfoBase));
            }
        }

        #endregion 
        #region LoadProductArray

        private void LoadProductArray()
        {
            UltraProductInfoBase[] ownerProductArray = this.LicensedWithProducts;

            if (ownerProductArray == null || ownerProductArray.Length == 0)
            {
                return;
            }

            foreach (UltraProductInfoBase owner in ownerProductArray)
            {
                // handle the case where an object aliased the licensed info but didn't
                // derive from UltraProductInfo
                if (!(owner is UltraProductInfo))
                {
                    products.Add(owner);
                    continue;
                }

                UltraProductInfo ownerInfo = (UltraProductInfo)owner;

                products.Add(ownerInfo);

                // Get the additional products that are also licensed with this newer product.
                // This lets us support the workflow where a customer downloads the
                // latest assembly, but calls an older LicenseKey constructor, we need to look up 
                // products that would also be licensed if they were calling the latest API.
                UltraProductInfoBase[] newerProducts = ownerInfo.AllNewerProducts;
                if (newerProducts != null && newerProducts.Length > 0)
                    products.AddRange(newerProducts);
            }
        }

        #endregion //LoadProductArray
    }
}
