/*
 * Holds the editable rows of the localized text table and moves whole locales in and out of the
 * database. Factory methods build a Criteria that picks one of four queries in DataPortal_Fetch,
 * and Save writes every added, changed or removed row in one transaction in DataPortal_Update. The
 * static methods copy, delete, export and import locales, in binary or XML form. Copying and
 * deleting run on the data portal through the nested NewLocale and LocaleDeleter classes. Each
 * import checks that the locale name is still free before it saves a new list.
 */
using System;
using System.IO;
using System.Data;
using System.ComponentModel;
using System.Collections;
using GARRATO.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{

  [Serializable()]
  public class LocalizedTexts : BusinessCollectionBase
  {

    /// <summary>
    /// Private so that lists come only from the factory methods; sorting is off, while finding,
    /// editing, adding and removing rows are allowed.
    /// </summary>
    private LocalizedTexts()
    { AllowSort = false;
      AllowFind = true;
      AllowEdit = true;
      AllowNew = true; AllowRemove = true; }

    /// <summary>
    /// A fixed key into the localized text table, giving the list's own label rather than any row
    /// of it.
    /// </summary>
    public string LocaleKey
    {get{return "LocalizedText.Label.List";}}

    #region Business Methods
    
    
    public LocalizedText this[int Item]
    {get{return (LocalizedText)(List[Item]);}}

    public void Remove(LocalizedText obj)
    {
      List.Remove(obj);
    } // Remove

    public void RemoveAll()
    {
      List.Clear();
    } // RemoveAll

    public LocalizedText Add()
    {
      // Creates a new child row, appends it and returns it so the caller can fill in Locale, Key
      // and DisplayText before saving.
      LocalizedText obj = LocalizedText.NewItemChild();
      List.Add(obj);
      return obj;
    }
     // Add

    public void Add(LocalizedText obj)
    {
      List.Add(obj);
    }
     // Add

    protected override object OnAddNew()
    {
      // Called when a bound grid asks for a new row; it builds the row the same way as Add().
      LocalizedText obj =  LocalizedText.NewItemChild();
      List.Add(obj);
      return obj;
    }

    public bool Contains(LocalizedText obj)
    {
      // Searches only live rows using LocalizedText.Equals; rows removed but not yet saved are
      // found by ContainsDeleted instead.
      foreach (LocalizedText item in List)
        if (item.Equals(obj))
          return true;

      return false;
    }

    public bool ContainsDeleted(LocalizedText obj)
    {
      foreach (LocalizedText item in deletedList)
        if (item.Equals(obj))
          return true;

      return false;
    }
    #endregion

    #region Factory methods

    internal static LocalizedTexts NewItems()
    {
      return new LocalizedTexts();
     } // NewItems
    /// <summary>
    /// Both criteria strings are empty, so DataPortal_Fetch returns every row of every locale.
    /// </summary>
    public static LocalizedTexts GetItems()
    {
      LocalizedTexts tmp = new LocalizedTexts();
      tmp = (LocalizedTexts)DataPortal.Fetch(new Criteria("", "", false, false));
      return tmp;
     } // GetItems

    /// <summary>
    /// Takes the default branch of the fetch, so custom field labels are left out and the Lite key
    /// filter applies.
    /// </summary>
    public static LocalizedTexts GetItemsForLocale(string Locale)
    {
      LocalizedTexts tmp = new LocalizedTexts();
      tmp = (LocalizedTexts)DataPortal.Fetch(new Criteria("", Locale, false, false));
      return tmp;
     } // GetItems

    /// <summary>
    /// ForExport selects every row of the locale, custom labels included, and skips the Lite
    /// filter, so a copy or export is complete.
    /// </summary>
    private static LocalizedTexts GetItemsForLocaleExport(string Locale)
    {
      LocalizedTexts tmp = new LocalizedTexts();
      tmp = (LocalizedTexts)DataPortal.Fetch(new Criteria("", Locale, true, false));
      return tmp;
     } // GetItems
     
    /// <summary>
    /// The locale argument is empty because the custom field branch uses the current user's
    /// language rather than crit.Locale.
    /// </summary>
    public static LocalizedTexts GetCustomItemsForSingleObject(string sObjectName)
    {
      LocalizedTexts tmp = new LocalizedTexts();
      tmp = (LocalizedTexts)DataPortal.Fetch(new Criteria(sObjectName, "", false, true));
      return tmp;
    } //GetCustomItemsForSingleObject

    #endregion

    #region Static Methods
    public static void CopyLocale(string newLocaleName, string sourceLocale)
    {
      // For example, a 20 character name keeps only its first 15 characters before the copy is
      // made.
      if (newLocaleName.Length > 15)     //Holds max 15 characters
      {
        newLocaleName = newLocaleName.Substring(0, 15);
      }

      NewLocale.CreateNewLocale(newLocaleName, sourceLocale);
    }//CopyLocale


    public static void DeleteLocale(string Locale)
    {
      // Only the exact string "English" is blocked, since ImportXML uses that locale as its
      // template.
      if (Locale == "English")
      {
        throw new ApplicationException("DeleteLocale: Can not delete default locale");
      }
      LocaleDeleter.DeleteLocale(Locale);
    }//DeleteLocale

    public static void Export(string Locale, string Path)
    {

      LocalizedTexts lst = GetItemsForLocaleExport(Locale);
      if ( lst.Count < 1)
      {
        throw new ApplicationException("Error: Source locale doesn't appear to have any records or doesn't exist");
      }

      LocalePortable ltp = new LocalePortable();
      ltp.Items = new System.Collections.ArrayList(lst.Count);
      // The file's locale name comes from the first row; every row of the list shares it because
      // the fetch filtered on one locale.
      ltp.Locale = lst[0].Locale;

      foreach (LocalizedText lt in lst)
      {
        LocalizedTextPortable l = new LocalizedTextPortable();
        l.DisplayText = lt.DisplayText;
        l.Key = lt.Key;
        ltp.Items.Add(l);
      }

      // FileMode.Create replaces any existing file at Path.
      FileStream fs = new FileStream(Path, FileMode.Create);
      System.Runtime.Serialization.Formatters.Binary.BinaryFormatter bf = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
      // Simple style writes assembly names without version details, so a file written by one build
      // can be read by another.
      bf.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;

      try
      {
        bf.Serialize(fs, ltp);
      }
      catch
      {
        throw;
      }
      finally
      {
        fs.Close();
      }
    }//Export


    public static bool Import(string Path)
    {
      LocalePortable ltp = null;

      FileStream fs = new FileStream(Path, FileMode.Open);

      try
      {
      System.Runtime.Serialization.Formatters.Binary.BinaryFormatter bf = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
      bf.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
      // The binder limits deserialization to the three portable types; any other type in the file
      // raises a SerializationException.
      bf.Binder = new PortableBinder();
      ltp = (LocalePortable)bf.Deserialize(fs);
      }
      catch
      {
        throw;
      }
      finally
      {
        fs.Close();
      }

      // The file has already been read at this point; an existing locale with the same name makes
      // Import return false without saving anything.
      if (LocaleList.GetList().Contains(ltp.Locale))
        //then we cant' continue
        return false;

      if (ltp.Items.Count < 1)
      {
        throw new ApplicationException("Import: file is missing localized text keys, nothing to import");
      }

      LocalizedTexts newlt = LocalizedTexts.NewItems();

      foreach (LocalizedTextPortable l in ltp.Items)
      {
        LocalizedText lt = newlt.Add();
        lt.Locale = ltp.Locale;
        lt.Key = l.Key;
        lt.DisplayText = l.DisplayText;
      }

      // Save sends the whole new list through DataPortal_Update, so either all rows are inserted
      // or none.
      newlt.Save();

      return true;
    }//Import

    //Only lets the portable locale types and the list holding them be read from an import file
    private sealed class PortableBinder : System.Runtime.Serialization.SerializationBinder
    {
      /// <summary>
      /// Matches on the full type name alone, ignoring the assembly name, so files written with the
      /// Simple assembly style still resolve.
      /// </summary>
      public override Type BindToType(string assemblyName, string typeName)
      {
        if (typeName == typeof(System.Collections.ArrayList).FullName)
          return typeof(System.Collections.ArrayList);

        if (typeName == typeof(LocalePortable).FullName)
          return typeof(LocalePortable);

        if (typeName == typeof(LocalizedTextPortable).FullName)
          return typeof(LocalizedTextPortable);

        throw new System.Runtime.Serialization.SerializationException("Import: unexpected type in file: " + typeName);
      }
    }


    public static void ExportXML(string Locale, string Path)
    {
      System.Data.DataTable ltp = new System.Data.DataTable("LT");
      ltp.Columns.Add("Locale", typeof(string));
      ltp.Columns.Add("Key", typeof(string));
      ltp.Columns.Add("DisplayText", typeof(string));
      // Locale plus Key is the primary key, so a duplicate key in the source list makes Rows.Add
      // throw a ConstraintException.
      ltp.PrimaryKey = new DataColumn[] {ltp.Columns[0],ltp.Columns[1]};
      LocalizedTexts lst = GetItemsForLocaleExport(Locale);
      if (lst.Count < 1)
      {
        throw new ApplicationException("Error: Source locale doesn't appear to have any records or doesn't exist");
      }

      foreach (LocalizedText lt in lst)
      {
        ltp.Rows.Add(new object[] {Locale,lt.Key,lt.DisplayText});
        LocalizedTextPortable l = new LocalizedTextPortable();
      }

      System.Data.DataSet d = new System.Data.DataSet();
      d.Tables.Add(ltp);
      // WriteSchema embeds the table schema so ImportXML reads the columns back with their names
      // and types.
      d.WriteXml(Path,System.Data.XmlWriteMode.WriteSchema);
    }//ExportXML


    public static bool ImportXML(string Path)
    {
      System.Data.DataSet lt = new System.Data.DataSet();
      System.Xml.XmlReaderSettings settings = new System.Xml.XmlReaderSettings();
      // DTDs are ignored and no resolver is set, so the reader does not fetch external entities or
      // documents.
      settings.DtdProcessing = System.Xml.DtdProcessing.Ignore;
      settings.XmlResolver = null;
      using (System.Xml.XmlReader xr = System.Xml.XmlReader.Create(Path, settings))
      {
        lt.ReadXml(xr);
      }


      if (lt.Tables[0].Rows.Count < 1)
      {
        throw new ApplicationException("Import: file is missing localized text keys, nothing to import");
      }
      // The first row's Locale names the whole import; the Locale values of the other rows are not
      // read.
      string newLocale = lt.Tables[0].Rows[0]["Locale"].ToString();

      if (LocaleList.GetList().Contains(newLocale))
        //then we cant' continue
        return false;

      LocalizedTexts newlt = LocalizedTexts.NewItems();

      // The English table is the template, so the new locale ends up with exactly one row per
      // English key. For example, if the file lacks a key English has, that key gets the English
      // text; if the file has a key English lacks, that key is dropped.
      LocalizedTexts ltsUs = GetItemsForLocaleExport("English"); //Complete localized text table in English

      foreach (LocalizedText l in ltsUs)
      {
        LocalizedText l2 = newlt.Add();
        // Single quotes are doubled for the DataTable filter syntax, so a key like A'B becomes the
        // filter Key = 'A''B'.
        System.Data.DataRow[] rows = lt.Tables[0].Select("Key = '" + l.Key.Replace("'", "''") + "'");
        if (rows.Length > 0)
        {
          l2.Locale = newLocale;
          l2.Key = rows[0]["Key"].ToString();
          l2.DisplayText = rows[0]["DisplayText"].ToString();
        }
        else
        {
          l2.Locale = newLocale;
          l2.Key = l.Key;
          l2.DisplayText = l.DisplayText;
        }
      }
      newlt.Save();

      return true;
    }//ImportXML
    #endregion

    #region Data Access

    [Serializable()]
    private class Criteria
    {
      public string ObjectName;
      public string Locale;
      public bool ForExport;
      public bool ForCustomFields;

      public Criteria(string _ObjectName, string _Locale, bool _ForExport, bool _ForCustomFields)
      {
        ObjectName = _ObjectName;
        Locale = _Locale;
        ForExport = _ForExport;
        ForCustomFields = _ForCustomFields;
      }
    }

    protected override void DataPortal_Fetch(object Criteria)
    {
      Criteria crit = (Criteria)Criteria;
      
      SafeDataReader dr = null;
      try
      {
        // The order of the tests matters: empty object name and locale fetch all rows, and
        // ForCustomFields is tested before ForExport.
        if (crit.ObjectName == "" && crit.Locale == "")
          dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aLocalizedText");
        else if (crit.ForCustomFields)
        {
          DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT * FROM aLocalizedText WHERE aLocale=@aLocale AND aKey LIKE @ObjectName ORDER BY aKey");
          // In LIKE the trailing underscore matches exactly one character, so the pattern matches
          // the object's Custom keys with a single character after "Custom".
          cmd.AddInParameter("@ObjectName", DbType.String, crit.ObjectName + ".Label.Custom_");
          cmd.AddInParameter("@aLocale", DbType.String, User.CurrentUserLanguage);
          dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
        }
        else  if (crit.ForExport)
        {
          DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT * FROM aLocalizedText WHERE aLocale=@aLocale ");
          cmd.AddInParameter("@aLocale", DbType.String, crit.Locale);
          dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
        }
        else
        {
          DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT * FROM aLocalizedText WHERE aLocale=@aLocale AND aKey NOT LIKE @ObjectName ");
          cmd.AddInParameter("@aLocale", DbType.String, crit.Locale);
          // With an empty ObjectName the pattern is "%.Label.Custom_", which leaves out the custom
          // field labels of every object.
          cmd.AddInParameter("@ObjectName", DbType.String, crit.ObjectName + "%.Label.Custom_");
          dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
        }
        while (dr.Read())
        {
          //NOTE:  Lite has limited subset, limit what the user can see (non administrative functions are locked)
          if (AyaBizUtils.Lite && !crit.ForExport)
          {
            LocalizedText lt = LocalizedText.GetItemChild(dr);
            // StartsWith is a prefix test, so each listed prefix hides every key that begins with
            // it, not only one exact key.
            if (!(lt.Key.StartsWith("AyaFile")
            || lt.Key.StartsWith("Unit")
            || lt.Key.StartsWith("AssignedDoc")
            || lt.Key.StartsWith("ClientServiceRequest")
            || lt.Key.StartsWith("Contract")
            || lt.Key.StartsWith("CustomField")
            || lt.Key.StartsWith("FormFieldDataTypes")
            || lt.Key.StartsWith("HeadOffice")
            || lt.Key.StartsWith("LoanItem")
            || lt.Key.StartsWith("Memo")
            || lt.Key.StartsWith("Notify")
            || lt.Key.StartsWith("ObjectCustomField")
            || lt.Key.StartsWith("PartByWarehouse")
            || lt.Key.StartsWith("PartInventory")
            || lt.Key.StartsWith("PartSerial")
            || lt.Key.StartsWith("PartWarehouse")
            || lt.Key.StartsWith("PurchaseOrder")
            || lt.Key.StartsWith("Region")
            || lt.Key.StartsWith("ScheduleableUserGroup")
            || lt.Key.StartsWith("Security")
            || lt.Key.StartsWith("ServiceBank")))
            { List.Add(lt); }
          }
          else
            List.Add(LocalizedText.GetItemChild(dr));
        }
      }
      finally
      {
        if (dr != null)
          dr.Close();
      }
    }

    /// <summary>
    /// Deleted rows are written before the remaining rows, all on one connection and transaction;
    /// any exception rolls back every change and is rethrown.
    /// </summary>
    protected override void DataPortal_Update()
    {
      using (IDbConnection cn = DBUtil.DB.GetConnection())
      {
        cn.Open();
        IDbTransaction t = cn.BeginTransaction();
        try
        {
          //update any deleted
          foreach (LocalizedText item in deletedList)
            item.Update(t);
          deletedList.Clear();
          //now update anything else
          foreach (LocalizedText item in this)
            item.Update(t);
          t.Commit();
        }
        catch
        {
          t.Rollback();
          throw;
        }
      }
    }
    #endregion

    [Serializable()]
    [System.ComponentModel.Browsable(false)]
    public class NewLocale
    {
      private string _NewLocaleName;
      private string _SourceLocale;

      public NewLocale(string newLocaleName, string sourceLocale)
      {
        _NewLocaleName = newLocaleName;
        _SourceLocale = sourceLocale;
      }


      public static void CreateNewLocale(string newLocaleName, string sourceLocale)
      {
        // DataPortal.Update runs this object's DataPortal_Update, so the check and the copy happen
        // on the data portal side.
        DataPortal.Update(new NewLocale(newLocaleName, sourceLocale));
      }

      /// <summary>
      /// Rejects a name already present, then copies every row of the source, both standard and
      /// custom display text, under the new name and saves them in one transaction.
      /// </summary>
      public void DataPortal_Update()
      {
        //Check whether there already is a locale with the specified name
        DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT TOP 1  aLocale " +
          "FROM aLocalizedText WHERE (aLocale = @NewLocale);");
          cmd.AddInParameter("@NewLocale",DbType.String, _NewLocaleName);

          SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));

        if (dr.Read())
        {
          dr.Close();
          throw new System.ApplicationException("Error: There is already a locale with this name");
        }
        dr.Close();

        // Uses the export fetch so the copy includes custom labels and is not trimmed by the Lite
        // filter.
        System.Collections.CollectionBase lst = (CollectionBase)GARRATO.GarroNex.BLL.LocalizedTexts.GetItemsForLocaleExport(_SourceLocale);
        if (lst.Count < 1)
        {
          throw new System.ApplicationException("Error: Source locale doesn't appear to have any records or doesn't exist");
        }
        LocalizedTexts lts = LocalizedTexts.NewItems();

        foreach (LocalizedText lt in lst)
        {
          LocalizedText l = lts.Add();
          l.DisplayText = lt.DisplayText;
          l.DisplayTextCustom = lt.DisplayTextCustom;
          l.Key = lt.Key;
          l.Locale = _NewLocaleName;
        }
        lts.Save();
      }
    }


    [Serializable()]
    [System.ComponentModel.Browsable(false)]
    public class LocaleDeleter
    {
      private string _Locale;

      public LocaleDeleter(string locale)
      {
        _Locale = locale;
      }

      public static void DeleteLocale(string locale)
      {
        DataPortal.Update(new LocaleDeleter(locale));
      }

      /// <summary>
      /// Collects the names of users whose language is this locale and refuses the delete if there
      /// are any, listing them one per line; otherwise a single statement removes every row of the
      /// locale.
      /// </summary>
      public void DataPortal_Update()
      {
        System.Text.StringBuilder strInUseBy = new System.Text.StringBuilder();

        DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT ALASTNAME, AFIRSTNAME " +
          "FROM AUSER WHERE (AUSER.ALANGUAGE = @aDELETE);");
        cmd.AddInParameter("@aDELETE", DbType.String, _Locale);
        using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd)))
        {
          while (dr.Read())
          {
            strInUseBy.AppendLine(dr.GetString("AFIRSTNAME") + " " + dr.GetString("ALASTNAME"));
          }
          dr.Close();
        }

        if (strInUseBy.Length > 0)
          throw new System.ApplicationException("Error: Locale is in use by the following users:\r\n" + strInUseBy.ToString());
 
        cmd = DBUtil.DB.GetSqlStringCommandWrapper("DELETE FROM aLocalizedText WHERE (aLocale = @aDELETE);");
        cmd.AddInParameter("@aDELETE", DbType.String, _Locale);
        DBUtil.DB.ExecuteNonQuery(cmd);
      }
    }
  }
}
