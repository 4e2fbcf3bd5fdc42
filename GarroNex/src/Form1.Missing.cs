using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// Form1 members that its other files call and no file held.
    /// </summary>
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Shows the screen of a side-bar group and item (an empty item takes the group's first
        /// visible item). False for a group the main window does not know.
        /// </summary>
        private bool SelectAndPrepGroup(string groupKey, string itemKey)
        {
            return SelectServiceNodeToLoad(groupKey, itemKey, true);
        }

        /// <summary>
        /// Marks the sign-in as running or finished: Login puts the wait cursor on the window
        /// before it signs in and calls this with false once the window is ready.
        /// </summary>
        private void Login(bool inProgress)
        {
            this.Cursor = inProgress ? Cursors.WaitCursor : Cursors.Default;
        }

        /// <summary>
        /// Runs after sign-in, before CheckPGPValid: a licence is required when the database holds
        /// none (no registrant) and no trial is running; Lite needs none.
        /// </summary>
        private void PerformStartupChecks()
        {
            LicenseRequired = !AyaBizUtils.Lite && !AyaBizUtils.Trial && string.IsNullOrEmpty(AyaBizUtils.REGTO);
        }
    }

    /// <summary>
    /// The program's string resources as the hotkey handler reads them. The resource text is not
    /// part of the shipped sources, so every name answers a placeholder made from the name alone.
    /// </summary>
    internal static class ResString
    {
        private static System.Resources.ResourceManager _resManager;

        internal static System.Resources.ResourceManager ResManager
        {
            get
            {
                if (_resManager == null)
                    _resManager = new PlaceholderStrings();
                return _resManager;
            }
        }

        private class PlaceholderStrings : System.Resources.ResourceManager
        {
            public override string GetString(string name)
            {
                return "[" + name + "]";
            }

            public override string GetString(string name, System.Globalization.CultureInfo culture)
            {
                return "[" + name + "]";
            }
        }
    }
}
