using System.Windows.Forms;

namespace GarroNex
{
    #region Enums
    /// <summary>
    /// Associate HotKey values with specific actions
    /// </summary>
    public enum HotKeyAction
    {
        NoAction,
        CloseForm,
        NewWorkorder,
        NewPreventiveMaintenance,
        NewQuote,
        NewClient,
        NewUnit,
        NewPart,
        Help,
        GridFilterCriteria,//So the user can GET to the filter criteria from their keyboard after grid opens
        EmptyWorkingSet //Clears the Entire WorkingSet to release memory
    }
    #endregion //Enums
}
