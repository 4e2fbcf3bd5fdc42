// Written from its callers (ASP LoanItemEdit): display formats the web pages name in the business layer.
namespace GARRATO.GarroNex.BLL
{
    public static class Consts
    {
        /// <summary>Format of decimal amounts (rates) shown for editing: two places, no group separators</summary>
        public const string DecimalDisplayFormat = "0.00";
    }
}
