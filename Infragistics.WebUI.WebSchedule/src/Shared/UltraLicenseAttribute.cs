/*
 * Names the licensed products that cover a component. The static constructor builds a single array
 * of product entries from the assembly version, and every attribute instance returns that same
 * array through LicensedWithProducts. Each entry's code joins a fixed two-digit prefix to a
 * two-digit suffix computed from the major and minor version. Each product line appears for each
 * of its paths twice: once with the first suffix and once with a second suffix three lower.
 */
#region Using directives


using System.Resources;
using System.Security;



using System.ComponentModel.Design;
using System.Reflection;
using System.Security.Permissions;
using System.Web.UI.WebControls.WebParts;

using MethodInfo = System.Reflection.MethodInfo;
using System;
using Infragistics.WebUI.Shared;
#endregion Using directives

namespace Infragistics.WebUI.Shared
{
    // To be consistent with what we do in winforms, we should the Ultra verison instead of the build specific version. Keep in mind that 
    // this is only used for a UI licensed product in ASP.NET (we have no UI licensed products in Silverlight). So all that this does is 
    // provides the Special Builds Customization entry. We need to make sure that the strongly named dlls we distribute in Infragistics\Shared\ApplicationPool
    // is unique to each controls build version. That way we can always pull out our versions reference when building just based on the 
    // ultra version like the platform build or an addin build.
    //
    [AttributeUsage(AttributeTargets.Class)]
	internal sealed class UltraLicenseAttribute : UltraLicenseAttributeBase
	{
        /// <summary>
        /// One array shared by all instances, filled by the static constructor.
        /// </summary>
        private static readonly UltraProductInfoBase[] products;

		/// <summary>
		/// Runs once per application domain, before the first instance is created or a static
		/// member is used.
		/// </summary>
		static UltraLicenseAttribute()
		{
            // build the build & version strings
            Version version = CoreUtilities.AssemblyVersion;            

            // Major and minor are narrowed to bytes, the form every product entry takes them in.
            byte major = (byte)version.Major;
            byte minor = (byte)version.Minor;

            // Worked example: major 9, minor 2 gives 9*3 + 2 - 31 + 11 = 9. Each minor step adds 1
            // to the result and each major step adds 3.
            int net = (major * 0x03 + minor) - 0x1F + 0x0B;
            // The "00" format pads to at least two digits, so 9 becomes "09" while 11 stays "11".
            string NET_VERSI2 = net.ToString("00"); 

            string NET_VERSE;
            // Every entry below gets this same product type.
            ProductType type = ProductType.Platform;

            // Three below the first suffix: for version 9.2 that is 6, written "06". A negative
            // result keeps its minus sign, so -1 would be written "-01".
            int enterprise = net - 0x03;
            NET_VERSE = enterprise.ToString("00");


			// Each entry passes a display name, a path, a code, a Guid, a true flag, the shared
			// type and the version bytes. The code is a prefix plus a suffix, for example "91"
			// plus "09" gives "9109" for version 9.2. Each path and Guid pair appears twice, once
			// with each suffix, so matching either code finds the same path.
			products = 
				new UltraProductInfoBase[] 
				{ 
                    // Enterprise Licenses in System.Dll
                    new UltraProductInfo("NetAdvantage for .NET Enterprise", @"Infragistics\NetAdvantage\CLR2x", "91" + NET_VERSI2, new System.Guid("{B61E6CFB-CDE6-4E42-9164-0FBCBAA8A7A9}"), true, type, major, minor),
                    new UltraProductInfo("NetAdvantage for .NET Enterprise", @"Infragistics\NetAdvantage\CLR3x", "91" + NET_VERSI2, new System.Guid("{0D4F3CEC-1B84-4990-990B-8A4B8159A8B5}"), true, type, major, minor),
                    new UltraProductInfo("NetAdvantage for .NET Enterprise", @"Infragistics\NetAdvantage\CLR4x", "91" + NET_VERSI2, new System.Guid("{FF3F5058-C056-4108-A51A-C46E7473A380}"), true, type, major, minor),

                    new UltraProductInfo("NetAdvantage for .NET Enterprise", @"Infragistics\NetAdvantage\CLR2x", "52" + NET_VERSE, new System.Guid("{B61E6CFB-CDE6-4E42-9164-0FBCBAA8A7A9}"), true, type, major, minor),
                    new UltraProductInfo("NetAdvantage for .NET Enterprise", @"Infragistics\NetAdvantage\CLR3x", "52" + NET_VERSE, new System.Guid("{0D4F3CEC-1B84-4990-990B-8A4B8159A8B5}"), true, type, major, minor),
                    new UltraProductInfo("NetAdvantage for .NET Enterprise", @"Infragistics\NetAdvantage\CLR4x", "52" + NET_VERSE, new System.Guid("{FF3F5058-C056-4108-A51A-C46E7473A380}"), true, type,major,minor),

                    // ASP.NET Web Forms (Self-Contained) Licenses in System.Web.UI.Dll
                    new UltraProductInfo("NetAdvantage for ASP.NET", @"Infragistics\NetAdvantage\Net\Self\ASP.NET\CLR2x", "47" + NET_VERSI2, new System.Guid("{DF412E84-7A79-4c9c-A778-D9A721DE2D2F}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage for ASP.NET", @"Infragistics\NetAdvantage\Net\Self\ASP.NET\CLR3x", "47" + NET_VERSI2, new System.Guid("{2504C93F-93A5-49bb-812A-4F8C9E339616}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage for ASP.NET", @"Infragistics\NetAdvantage\Net\Self\ASP.NET\CLR4x", "47" + NET_VERSI2, new System.Guid("{35F6F8BC-92E0-4FC2-93DA-1542E20F423F}"), true, type,major,minor),

                    new UltraProductInfo("NetAdvantage for ASP.NET", @"Infragistics\NetAdvantage\Net\Self\ASP.NET\CLR2x", "26" + NET_VERSE, new System.Guid("{DF412E84-7A79-4c9c-A778-D9A721DE2D2F}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage for ASP.NET", @"Infragistics\NetAdvantage\Net\Self\ASP.NET\CLR3x", "26" + NET_VERSE, new System.Guid("{2504C93F-93A5-49bb-812A-4F8C9E339616}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage for ASP.NET", @"Infragistics\NetAdvantage\Net\Self\ASP.NET\CLR4x", "26" + NET_VERSE, new System.Guid("{35F6F8BC-92E0-4FC2-93DA-1542E20F423F}"), true, type,major,minor),

                    // NetAdvantage Windows Forms Licenses
                    new UltraProductInfo("NetAdvantage for .NET", @"Infragistics\NetAdvantage\Net\CLR2x", "92" + NET_VERSI2, new System.Guid("{FCF31B8B-A325-4C88-9D25-889697B7902C}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage for .NET", @"Infragistics\NetAdvantage\Net\CLR3x", "92" + NET_VERSI2, new System.Guid("{5DEBFEDC-01EA-40c5-8E82-1BC473248E95}"), true, type,major,minor),

                    new UltraProductInfo("NetAdvantage for .NET", @"Infragistics\NetAdvantage\Net\CLR2x", "53" + NET_VERSE, new System.Guid("{FCF31B8B-A325-4C88-9D25-889697B7902C}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage for .NET", @"Infragistics\NetAdvantage\Net\CLR3x", "53" + NET_VERSE, new System.Guid("{5DEBFEDC-01EA-40c5-8E82-1BC473248E95}"), true, type,major,minor),

                    // NetAdvantage Full Licenses
                    new UltraProductInfo("NetAdvantage Select", @"Infragistics\NetAdvantage\Net\Full\CLR2x", "93" + NET_VERSI2, new System.Guid("{65FF9BF3-D092-44AE-8DF9-7538186926DD}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage Select", @"Infragistics\NetAdvantage\Net\Full\CLR3x", "93" + NET_VERSI2, new System.Guid("{99BEC9DA-FA15-4a26-8095-EC3CF1DEFA2A}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage Select", @"Infragistics\NetAdvantage\Net\Full\CLR4x", "93" + NET_VERSI2, new System.Guid("{0EAA6A3D-8E4F-40DA-9876-6BFAC3C9659D}"), true, type,major,minor),

                    new UltraProductInfo("NetAdvantage Select", @"Infragistics\NetAdvantage\Net\Full\CLR2x", "54" + NET_VERSE, new System.Guid("{65FF9BF3-D092-44AE-8DF9-7538186926DD}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage Select", @"Infragistics\NetAdvantage\Net\Full\CLR3x", "54" + NET_VERSE, new System.Guid("{99BEC9DA-FA15-4a26-8095-EC3CF1DEFA2A}"), true, type,major,minor),
                    new UltraProductInfo("NetAdvantage Select", @"Infragistics\NetAdvantage\Net\Full\CLR4x", "54" + NET_VERSE, new System.Guid("{0EAA6A3D-8E4F-40DA-9876-6BFAC3C9659D}"), true, type,major,minor),

                    // NetAdvantage ASP.NET Full Licenses
                    new UltraProductInfo("NetAdvantage Web Client", @"Infragistics\NetAdvantage\Net\Full\ASP.NET\CLR2x", "94" + NET_VERSI2, new System.Guid("{97A06D93-5B3B-47F6-9574-8E468CD26A79}"), true, type, major,minor),
                    new UltraProductInfo("NetAdvantage Web Client", @"Infragistics\NetAdvantage\Net\Full\ASP.NET\CLR3x", "94" + NET_VERSI2, new System.Guid("{B3910BE2-00A6-4bfa-ADC3-7691CA93A38B}"), true, type, major,minor),
                    new UltraProductInfo("NetAdvantage Web Client", @"Infragistics\NetAdvantage\Net\Full\ASP.NET\CLR4x", "94" + NET_VERSI2, new System.Guid("{A6864099-FAEB-4D9F-BE75-B88B4BF1423F}"), true, type, major, minor),

                    new UltraProductInfo("NetAdvantage Web Client", @"Infragistics\NetAdvantage\Net\Full\ASP.NET\CLR2x", "55" + NET_VERSE, new System.Guid("{97A06D93-5B3B-47F6-9574-8E468CD26A79}"), true, type, major,minor),
                    new UltraProductInfo("NetAdvantage Web Client", @"Infragistics\NetAdvantage\Net\Full\ASP.NET\CLR3x", "55" + NET_VERSE, new System.Guid("{B3910BE2-00A6-4bfa-ADC3-7691CA93A38B}"), true, type, major,minor),
                    new UltraProductInfo("NetAdvantage Web Client", @"Infragistics\NetAdvantage\Net\Full\ASP.NET\CLR4x", "55" + NET_VERSE, new System.Guid("{A6864099-FAEB-4D9F-BE75-B88B4BF1423F}"), true, type, major, minor)
				};
		}

        /// <summary>
        /// Internal, so only code in this assembly can apply the attribute. The component name goes
        /// to the base class.
        /// </summary>
        internal UltraLicenseAttribute(string componentName) : base( componentName ) { }

        /// <summary>
        /// Returns the same array object to every caller and every instance, with no copy made.
        /// </summary>
        public override UltraProductInfoBase[] LicensedWithProducts
        {
            get { return products; }
        }
    }

    
}
