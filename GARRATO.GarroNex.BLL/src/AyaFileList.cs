using System;
using System.Collections.Generic;
using System.Drawing;

using System.Text;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Get a read-only list of archived files
    /// </summary>
    [Serializable()]
    public class AyaFileList : ReadOnlyCollectionBase
    {
        public AyaFileListInfo this[int Item]
        {
            get { return (AyaFileListInfo)List[Item]; }
        }

        #region Factory Methods


        protected AyaFileList()
        { /* prevent direct creation */ }


        /// <summary>
        /// All files for a root object
        /// REPORT SUPPORT NOT AVAILABLE
        /// </summary>
        public static AyaFileList GetList(Guid RootObjectID)
        {
            return (AyaFileList)DataPortal.Fetch(new Criteria("", null, -1, RootObjectID));

        }

        /// <summary>
        /// Get list with filter and maximum records
        /// </summary>
        internal static AyaFileList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (AyaFileList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords, Guid.Empty));
        }

        /// <summary>
        /// Get a list of all records of the object, filtered and sorted by the grid criteria
        /// </summary>
        public static AyaFileList GetList(string xmlCriteria)
        {
            return (AyaFileList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1, Guid.Empty));
        }

        public static AyaFileList GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
                return new AyaFileList(); //no items short circuit
            else
                return (AyaFileList)DataPortal.Fetch(new Criteria("", IDList, -1, Guid.Empty));
        }
        public static AyaFileList GetListOfOne(Guid AyaFileID)
        {
            return GetListFromIDList(new List<Guid>(new Guid[] { AyaFileID }));
        }

        public static AyaFileList GetEmptyList()
        {
            return new AyaFileList();
        }


        #endregion

        #region Report Support

        public static string ReportKey { get { return "AyaFileList"; } }
        public static string DetailedReportKey { get { return ""; } } //No detailed support

        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.AyaFile; }
        }
        public string LocaleKey
        {
            get { return "AyaFile.Label.List"; }
        }

        public static Type ListRecordType
        {
            get { return typeof(AyaFileListInfo); }
        }

        public static string IDField
        {
            get { return "LT_O_AyaFile"; }
        }

        public static string IDFieldDetailed
        {
            get { return IDField; }  //No Detailed support so the general one is ok
        }

        #endregion

        #region Common

        //NOTE: THIS SINGLE ELEMENT IS WHAT DIVIDES THIS FROM SIMPLELIST!
        [Serializable()]
        public struct AyaFileListInfo
        {
            internal GridNameValueCellItem mFile;
            /// <summary>
            /// The file that this file belongs to
            /// </summary>
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.AyaFile)]
            [SqlColumnName("aFile.aName", "aFile.aID")]
            public GridNameValueCellItem LT_O_AyaFile
            {
                get
                {
                    return this.mFile;
                }
            }

            internal GridNameValueCellItem mSource;
            /// <summary>
            /// The object type that this belongs to
            /// </summary>
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.AyaFile)]
            [SqlColumnName("grid")]
            public GridNameValueCellItem LT_AyaFile_Label_Source
            {
                get
                {
                    return this.mSource;
                }
            }



            internal Guid mRootObjectID;
            /// <summary>
            /// This file's parent
            /// </summary>
            [Display(DisplayType.Hidden)]
            public Guid RootObjectID
            {
                get
                {
                    return this.mRootObjectID;
                }
            }

            internal RootObjectTypes mRootObjectType;
            /// <summary>
            /// The type of this file's parent
            /// </summary>
            [Display(DisplayType.Hidden)]
            public RootObjectTypes RootObjectType
            {
                get
                {
                    return this.mRootObjectType;
                }
            }

            internal AyaFileType mFileType;
            /// <summary>
            /// Description of the file type
            /// </summary>
            [Display(DisplayType.Text)]
            [SqlColumnName("grid")]
            public AyaFileType FileType
            {
                get
                {
                    return this.mFileType;
                }
            }


            /// <summary>
            /// Uncompressed size of the file
            /// </summary>
            internal string mFileSize;
            [Display(DisplayType.Text)]
            [SqlColumnName("aFile.aFileSize")]
            public string LT_AyaFile_Label_FileSize
            {
                get
                {
                    return mFileSize;
                }
            }
            /// <summary>
            /// Size of file in bytes for sorting.
            /// </summary>
            internal int mFileSizeBytes;
            [Display(DisplayType.Hidden)]
            public int FileSizeBytes
            {
                get
                {
                    return mFileSizeBytes;
                }
            }



            /// <summary>
            /// Compressed size i.e. the actual size of the file object
            /// </summary>
            internal string mFileSizeStored;
            [Display(DisplayType.Text)]
            [SqlColumnName("aFile.aFObjectSize")]
            public string LT_AyaFile_Label_FileSizeStored
            {
                get
                {
                    return mFileSizeStored;
                }
            }





            #region Common fields
            internal CSLA.SmartDate mCreated;
            [Display(DisplayType.DateTime)]
            [SqlColumnName("aFile.aCreated")]
            public object LT_Common_Label_Created
            {
                get
                {
                    return this.mCreated.DBValue;
                }
            }

            internal CSLA.SmartDate mModified;
            [Display(DisplayType.DateTime)]
            [SqlColumnName("aFile.aModified")]
            public object LT_Common_Label_Modified
            {
                get
                {
                    return this.mModified.DBValue;
                }
            }

            internal GridNameValueCellItem mCreator;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            [SqlColumnName("aFile.aCreator", "aFile.aCreator")]
            public GridNameValueCellItem LT_Common_Label_Creator
            {
                get
                {
                    return mCreator;
                }
            }

            internal GridNameValueCellItem mModifier;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            [SqlColumnName("aFile.aModifier", "aFile.aModifier")]
            public GridNameValueCellItem LT_Common_Label_Modifier
            {
                get
                {
                    return mModifier;
                }
            }
            #endregion

            /// <summary>
            /// Check if struct elements are different than another instance of the struct based on object ID's
            /// </summary>
            /// <param name="obj"></param>
            /// <returns></returns>
            public bool Equals(AyaFileListInfo obj)
            {
                return this.mFile.Value.Equals(obj.mFile.Value);
            }
        }
        #endregion

        //NOTE: THIS criteria object is customized for this list and includes the conditional fetch parameters
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;
            public Guid RootObjectID;
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords, Guid _RootObjectID)
            {
                this.CriteriaXML = _CriteriaXML;
                this.IDList = _IDList;
                this.MaxRecords = _MaxRecords;
                this.RootObjectID = _RootObjectID;
            }
        }

        /// <summary>
        /// Checks for membership by comparing ID's
        /// </summary>
        public bool Contains(AyaFileListInfo obj)
        {
            foreach (AyaFileListInfo o in this)
            {
                if (o.Equals(obj))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Checks for membership by FileName
        /// </summary>
        public bool Contains(string FileName)
        {
            foreach (AyaFileListInfo o in this)
            {
                if (o.LT_O_AyaFile.Display == FileName)
                    return true;
            }
            return false;
        }


        /// <summary>
        /// Returns the AyaFileListInfo associated with the filename given or null
        /// </summary>
        /// <param name="FileName"></param>
        /// <returns></returns>
        public AyaFileListInfo? this[string FileName]
        {
            get
            {
                foreach (AyaFileListInfo o in this)
                {
                    if (o.LT_O_AyaFile.Display == FileName)
                    {
                        return o;
                    }

                }
                //Ok to not find it as can happen on report building errors
                return null;
            }
        }



        public string this[Guid ItemID]
        {
            get
            {
                foreach (AyaFileListInfo o in this)
                {
                    if (o.mFile.Value == ItemID)
                    {
                        return o.LT_O_AyaFile.Display;
                    }

                }
                return "Missing: " + ItemID.ToString();
            }
        }


        /// <summary>
        /// Retrieves list from data store
        /// 
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {

            //Since I'm showing a usernames for creator and modifier I need to fetch and pass a full user list
            UserPickList uracs = UserPickList.GetList(false); //Don't include inactive otherwise list may be incomplete, issue94

            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                string sLocalQuery = "";

                //If fetching a list of only items related to a particular object get it 
                //CAREFUL! this assumption of this to be unfiltered and have no modifications to the sql string
                //IE cannot be changed with maxrec or search filters etc
                //nor is it to be viewable in grid etc.
                if (crit.RootObjectID != Guid.Empty)
                {
                    dr = DBUtil.GetReaderFromSQLString("SELECT aID, aCreated,aModified,aCreator,aModifier, aRootObjectID, aRootObjectType, aFileType, aName, aFileSize, aFObjectSize FROM aFile WHERE aRootObjectID=@ID ", crit.RootObjectID);
                }
                else if (crit.IDList != null)
                {
                    StringBuilder whereFilter = new StringBuilder();
                    whereFilter.Append(" WHERE aFile.aID in (");
                    foreach (Guid g in crit.IDList)
                    {
                        whereFilter.Append("'");
                        whereFilter.Append("{");
                        whereFilter.Append(g.ToString().ToUpperInvariant());
                        whereFilter.Append("}");
                        whereFilter.Append("',");
                    }
                    whereFilter.Length--;
                    whereFilter.Append(") ");

                    //NOTE: grid not included as it might be a MAX ID up to .xxx of a second so basically a PICKLIST and should not pop up out of place!
                    sLocalQuery = "SELECT aID, aCreated,aModified,aCreator,aModifier, aRootObjectID, aRootObjectType, aFileType, aName, aFileSize, aFObjectSize FROM aFile " + whereFilter.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);

                    dr = DBUtil.GetReaderFromSQLString(sLocalQuery);
                }
                else
                {
                    sLocalQuery = "SELECT ~MAXRECS~ aID, aCreated,aModified,aCreator,aModifier, aRootObjectID, aRootObjectType, aFileType, aName, aFileSize, aFObjectSize FROM aFile " + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML); //this is the text of the query

                    if (crit.MaxRecords > 0)
                    {
                        sLocalQuery = sLocalQuery.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    }
                    else
                        sLocalQuery = sLocalQuery.Replace("~MAXRECS~", "");

                    dr = DBUtil.GetReaderFromSQLString(sLocalQuery);
                }

                while (dr.Read())
                {
                    AyaFileListInfo info = new AyaFileListInfo();

                    info.mFileType = (AyaFileType)dr.GetInt16("aFileType");
                    info.mFile = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.AyaFile);
                    info.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    info.mCreator = new GridNameValueCellItem(dr.GetGuid("aCreator"), uracs[dr.GetGuid("aCreator")], RootObjectTypes.User);
                    info.mModifier = new GridNameValueCellItem(dr.GetGuid("aModifier"), uracs[dr.GetGuid("aModifier")], RootObjectTypes.User);
                    info.mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                    info.mFileSize = AyaBizUtils.FileSizeDisplay(Convert.ToDecimal(dr.GetInt32("aFileSize")));
                    info.mFileSizeStored = AyaBizUtils.FileSizeDisplay(Convert.ToDecimal(dr.GetInt32("aFObjectSize")));
                    info.mFileSizeBytes = dr.GetInt32("aFileSize");

                    info.mRootObjectID = dr.GetGuid("aRootObjectID");
                    info.mRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
                    info.mSource = new GridNameValueCellItem(info.mRootObjectID, (EnumDescConverter.GetEnumDescription(info.mRootObjectType)), info.mRootObjectType);

                    this.InnerList.Add(info);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

    }
}
