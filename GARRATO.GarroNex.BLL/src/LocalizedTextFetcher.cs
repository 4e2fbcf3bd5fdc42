/*
 * Looks up one localized string by key and locale through the CSLA data portal. GetItem picks the
 * locale, GetItemForSpecificLocale passes a Criteria to DataPortal.Fetch, and DataPortal_Fetch
 * runs one parameterized query against aLocalizedText. A non-empty custom text wins over the stock
 * text, and when no row matches, the key itself is returned.
 */
using System;
using System.Data;
using System.Threading;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Fetches one localized text straight from the database without loading a whole locale
    /// (the key itself when there is no such text)
    /// </summary>
    [Serializable()]
    public class LocalizedTextFetcher : ReadOnlyBase
    {
        private string mText = "";

        private LocalizedTextFetcher()
        { }

        public string Text { get { return mText; } }

        /// <summary>
        /// Text in the current user's language
        /// </summary>
        public static LocalizedTextFetcher GetItem(string Key)
        {
            // English is used unless the thread's principal is a BusinessPrincipal and a user ID
            // is set, so calls made before login still get a locale.
            string locale = "English";
            if (Thread.CurrentPrincipal is CSLA.Security.BusinessPrincipal && User.CurrentThreadUserID != Guid.Empty)
                locale = User.CurrentUserLanguage;
            return GetItemForSpecificLocale(Key, locale);
        }

        public static LocalizedTextFetcher GetItemForSpecificLocale(string Key, string Locale)
        {
            return (LocalizedTextFetcher)DataPortal.Fetch(new Criteria(Key, Locale));
        }

        [Serializable()]
        private class Criteria
        {
            public string Key;
            public string Locale;
            public Criteria(string _Key, string _Locale)
            {
                Key = _Key;
                Locale = _Locale;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // The text starts as the key, so a missing row leaves the key as the result.
            mText = crit.Key;
            DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aDisplayText, aDisplayTextCustom FROM aLocalizedText WHERE (aLocale = @Locale) AND (aKey = @Key)");
            cmd.AddInParameter("@Locale", DbType.String, crit.Locale);
            cmd.AddInParameter("@Key", DbType.String, crit.Key);
            SafeDataReader dr = null;
            try
            {
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                if (dr.Read())
                {
                    // An empty custom text counts as absent and falls back to aDisplayText.
                    if (dr.GetString("aDisplayTextCustom").Length < 1)
                        mText = dr.GetString("aDisplayText");
                    else
                        mText = dr.GetString("aDisplayTextCustom");
                }
            }
            finally
            {
                // The reader is closed in finally, so it is released even when the query or a read
                // throws.
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
