/*
 * Builds one tab-prefixed text line giving the OS version, whether the OS is 64-bit and whether
 * the current process is 64-bit.
 */
using System;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Operating system details for the diagnostic report
    /// </summary>
    public static class OSVersionInfo
    {
        public static string FullOperatingSystemInformationForDisplay
        {
            get
            {
                // Both flags are reported because a 64-bit OS can still run a 32-bit process.
                return "\tPORTAL: OS: " + Environment.OSVersion.ToString()
                    + (Environment.Is64BitOperatingSystem ? " 64 bit" : " 32 bit")
                    + ", process " + (Environment.Is64BitProcess ? "64 bit" : "32 bit");
            }
        }
    }
}
