/*
 * Builds a multi-line diagnostic text about the process that runs the data portal: machine and
 * user, operating system, CLR and directories, drives, memory, culture formats, and the versions
 * of this business assembly and its references. GetItem asks DataPortal.Fetch for an instance and
 * returns only its text, so when the portal runs remotely the details describe that server and not
 * the client. An exception while gathering replaces the whole text with a short error message, so
 * the caller gets a string instead of an exception.
 */
using System;
using System.Reflection;
using System.Text;
using System.Threading;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// DataPortalInfo (read only object).<br/>
    /// </summary>
    /// <remarks>
    /// </remarks>
    [Serializable()]
    public class DataPortalInfo : ReadOnlyBase
    {
        #region private data

        /// <summary>
        /// Set only by DataPortal_Fetch, and the only data GetItem hands back.
        /// </summary>
        private string mInfo;
        #endregion

        #region Business Methods

        #endregion

        #region Constructors

        private DataPortalInfo()
        {

        }

        #endregion

        #region Factory Methods

        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }
        }

        public static String GetItem()
        {
            return ((DataPortalInfo)DataPortal.Fetch(new Criteria())).mInfo;
        }

        #endregion

        #region Data Access

        // called to load data from the database
        protected override void DataPortal_Fetch(object Criteria)
        {
            //Gather diagnostic details about the environment the data portal is running in
            try
            {
                StringBuilder SB = new StringBuilder();

                SB.Append("\tPORTAL: Machine name: " + Environment.MachineName + "\r\n");
                SB.Append("\tPORTAL: OS user name: " + Environment.UserName + "\r\n");
                SB.Append("\tPORTAL: OS user domain name: " + Environment.UserDomainName + "\r\n");
                SB.Append(OSVersionInfo.FullOperatingSystemInformationForDisplay + "\r\n");
                SB.Append("\tPORTAL: System folder: " + Environment.SystemDirectory + "\r\n");
                SB.Append("\tPORTAL: CLR version: " + Environment.Version.ToString() + "\r\n");
                SB.Append("\tPORTAL: Current directory: " + Environment.CurrentDirectory + "\r\n");
                SB.Append("\tPORTAL: Logical drives: ");
                foreach (string s in Environment.GetLogicalDrives())
                {
                    SB.Append(s + " ");
                }
                SB.Append("\r\n");

                // The working set is the process's physical memory use in bytes.
                SB.Append("\tPORTAL: Working set: " + Environment.WorkingSet.ToString() + "\r\n");
                // Culture values come from the thread that runs the fetch, so they reflect the
                // portal process's locale settings.
                SB.Append("\tPORTAL: Locale current culture: " + Thread.CurrentThread.CurrentCulture.EnglishName + "\r\n");
                SB.Append("\tPORTAL: Locale currency symbol: " + Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol + "\r\n");
                SB.Append("\tPORTAL: Locale short date pattern: " + Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern + "\r\n");
                SB.Append("\tPORTAL: Locale short time pattern: " + Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortTimePattern + "\r\n");

                //and now details on the primary assemblies
                Assembly MyAssembly = Assembly.GetExecutingAssembly();
                // The executing assembly is this business assembly, because the call is made from
                // its own code.
                AssemblyName MyAssemblyName = MyAssembly.GetName();

                SB.Append("\tPORTAL: Primary assembly: " + MyAssemblyName.Name + " " + AyaBizUtils.DisplayVersion(MyAssemblyName.Version) + "\r\n");

                SB.Append(AyaBizUtils.SubVersion);

                SB.Append("\tPORTAL: Primary assembly location: " + MyAssemblyName.CodeBase + "\r\n");


                SB.Append("\t\tPORTAL: References:\r\n");
                // GetReferencedAssemblies lists the references recorded in the assembly's
                // metadata, with their versions, whether or not they are loaded yet.
                AssemblyName[] MyReferences = MyAssembly.GetReferencedAssemblies();
                foreach (AssemblyName MyReference in MyReferences)
                {
                    SB.Append("\t\tPORTAL: " + MyReference.Name + " " + AyaBizUtils.DisplayVersion(MyReference.Version) + "\r\n");
                }

                this.mInfo = SB.ToString();
            }
            catch (Exception ex)
            {
                // Only the exception message is kept; any text gathered before the failure is
                // discarded.
                this.mInfo = "PORTAL: Error retrieving diagnostic info:\r\n" + ex.Message;
            }
        }
        #endregion
    }
}
