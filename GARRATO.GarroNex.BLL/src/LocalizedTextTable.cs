using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Common;
using System.Data;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
using System.Threading;

namespace GARRATO.GarroNex.BLL
{
  [Serializable()]
    public class LocalizedTextTable : ReadOnlyBase
  {
    private Dictionary<string, string> mLocalizedTextTable;

    /// <summary>
    /// Won't contain any records until populated via Load(Locale)
    /// </summary>
    private LocalizedTextTable()
    {
      mLocalizedTextTable = new Dictionary<string, string>(1400);
    } // Constructor

    [Browsable(false)]
    public Dictionary<string, string> LT
    { get { return mLocalizedTextTable; } }

    /// <summary>
    /// Returns the key + length of the char length of the longest key thus far in the loaded locale for debugging
    /// </summary>
    /// <returns></returns>
    public string GetLongestKey()
    {
      string lk = "";
      int max = 0;
      foreach (KeyValuePair<string, string> item in mLocalizedTextTable)
      {
        string key = item.Key;
        if (key.Length > max)
        {
          lk = key;
          max = key.Length;
        }
      }
      return lk + " " + max.ToString() + " chars.";
    }

    public string GetLocalizedText(string LocaleKey)
    {
      //NOTE: if the locale table is not loaded the key itself is returned
      if (mLocalizedTextTable.Count < 1)
        return LocaleKey;

      if (string.IsNullOrWhiteSpace(LocaleKey))
      { return ""; }

      if (LocaleKey.StartsWith("LT_"))
        LocaleKey = LocaleKey.Replace("LT_", "").Replace("_", ".");

      //Special case for region id fields
      if (LocaleKey.EndsWith(".RegionID"))
        return mLocalizedTextTable["O.Region"];

      //NOTE:Dictionary throws exception for items not found
      string rval = null;
      if (mLocalizedTextTable.ContainsKey(LocaleKey))
        rval = mLocalizedTextTable[LocaleKey];

      //Special case, retry for "I." items as "Common."
      if (rval == null)
      {
        string key = LocaleKey;
        //get down the string to first "."
        int ipointer = key.IndexOf(".");
        if (ipointer != -1)
        {
          key = key.Substring(ipointer);
          key = "Common" + key;
          if (mLocalizedTextTable.ContainsKey(key))
            rval = mLocalizedTextTable[key];
          if (rval != null)
            return rval;
          else
            return LocaleKey;
        }
        else
          return LocaleKey;
      }
      else
        return rval;
    } //GetLocalizedText


    /// <summary>
    /// used by locales for report writing
    /// </summary>
    /// <param name="hint"></param>
    /// <param name="localized"></param>
    /// <returns></returns>
    public string GetLocalizedTextKey(string hint, string localized)
    {
      string rval = "";
      foreach (KeyValuePair<string, string> item in mLocalizedTextTable)
      {
        if (item.Value == localized)
        {
          rval = item.Key;
          if (item.Key.Contains(hint))
            return item.Key;
        }
      }
      return rval;
    }


    public static LocalizedTextTable Load(string Locale)
    {
      return (LocalizedTextTable)DataPortal.Fetch(new Criteria(Locale));
    }//Load


    /// <summary>
    /// Get's a key from the loaded locale table if there is one,
    /// otherwise fetches it directly without loading the locale table itself
    /// </summary>
    /// <param name="Key"></param>
    /// <returns></returns>
    internal static string GetLocalizedTextDirect(string Key)
    {
      if (AyaBizUtils.LocaleText != null)
        return AyaBizUtils.LocaleText.GetLocalizedText(Key);
      else
        return LocalizedTextFetcher.GetItem(Key).Text;
    }

    /// <summary>
    /// Get's a localized text string for a specific locale
    /// directly from the db
    /// </summary>
    /// <param name="Key"></param>
    /// <param name="Locale"></param>
    /// <returns></returns>
    internal static string GetLocalizedTextDirect(string Key, string Locale)
    {
      return LocalizedTextFetcher.GetItemForSpecificLocale(Key, Locale).Text;
    } //GetLocalizedTextDirect   

    /// <summary>
    /// Localized text of an enum value (its LT: description key)
    /// </summary>
    internal static string GetEnumDescription(Enum Item)
    {
      return EnumDescConverter.GetEnumDescription(Item);
    }



    #region Data Access

    protected override void DataPortal_Fetch(object Criteria)
    {
      Criteria crit = (Criteria)Criteria;

      SafeDataReader dr = null;
      try
      {
        {
          DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aKey, aDisplayText, aDisplayTextCustom FROM aLocalizedText WHERE (aLocale = @Locale)");
          cmd.AddInParameter("@Locale", DbType.String, crit.Locale);
          dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd)); mLocalizedTextTable.Clear();
        }

        while (dr.Read())
        {
          if (dr.GetString("aDisplayTextCustom").Length < 1)
            mLocalizedTextTable.Add(dr.GetString("aKey"), dr.GetString("aDisplayText"));
          else
            mLocalizedTextTable.Add(dr.GetString("aKey"), dr.GetString("aDisplayTextCustom"));
        }

        //Thus it will always be available for on the fly custom notifications etc.
        mLocalizedTextTable.Add("UI.Label.CurrentUserName", Thread.CurrentPrincipal.Identity.Name);
      }
      finally
      {
        if (dr != null)
          dr.Close();
      }
    }//DataPortal_Fetch

    [Serializable()]
    private class Criteria
    {
      public string Locale;

      public Criteria(string _Locale)
      {
        Locale = _Locale;
      }
    }

    #endregion

  }
}
