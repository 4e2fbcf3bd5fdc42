// Names of the session values the pages share (missing from the first commit; written from its callers).
namespace GarroNexMBI
{
    public static class SessionKeys
    {
        /// <summary>The last list page (schedule) the user looked at; edit pages return there.</summary>
        public const string LastMonitorPage = "LastMonitorPage";
    }
}
