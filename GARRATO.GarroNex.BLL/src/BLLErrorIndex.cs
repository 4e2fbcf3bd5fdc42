using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Business layer error messages, each a localized text key (read through LocalizedTextTable.md)
    /// </summary>
    public enum BLLErrorIndex
    {
        [Description("LT:Error.Security.NotAuthorizedToChange")]
        NO_RIGHT = 1,
    }
}
