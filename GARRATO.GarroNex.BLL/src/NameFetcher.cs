/*
 * Turns a record reference into a display name, either by reading one named column from one table
 * or by dispatching on a root object type. The private Criteria carries the table and field names
 * or a TypeAndID, plus the NameOnly choice, through the DataPortal to DataPortal_Fetch, which
 * fills the single mName string. Type-based lookups hand many types to their own fetchers and
 * otherwise fall back to a recursive table lookup named after the type, so one fetch can trigger
 * further NameFetcher fetches. RecordName and ToString expose the result, and ToString gives "?"
 * when it is empty.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.BLL;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
		public class NameFetcher : ReadOnlyBase
	{
        #region Criteria
        [Serializable()]
		private class Criteria
		{
			public string Table;
			public string FieldName;
			public Guid RecordID;
            /// <summary>
            /// When TID is null, the Table, FieldName and RecordID path is used; otherwise those
            /// three values are ignored.
            /// </summary>
            public TypeAndID TID;
            public bool NameOnly;
			public Criteria(string _Table,string _FieldName, Guid _RecordID, TypeAndID _TID, bool _NameOnly)
			{
				// Maps the table name "User" to "aUser". Any other name passes through unchanged
				// to the fetch, where ToDBName converts it.
				if(_Table=="User")
				{
					_Table = "aUser";
				}
				Table=_Table;
				FieldName = _FieldName;
				RecordID = _RecordID;
                TID = _TID;
                NameOnly = _NameOnly;
			}
		}

		#endregion
		#region Business Properties and Methods

	
		private string mName;

		private NameFetcher()
		{}

		public string RecordName
		{
			get{ return mName;}
		}


		public override string ToString()
		{
			// Returns "?" for a null or empty name. Lookups that are appended through ToString
			// also contribute "?" when a record has no name.
			if(String.IsNullOrEmpty(mName))
				return "?";
			else
				return mName.ToString();
		}

		/// <summary>
		/// Two fetchers are equal when their names match, whichever record they came from.
		/// GetHashCode hashes the same name behind a prefix so it agrees with this.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType())
				return false;
			NameFetcher t = (NameFetcher) obj;
			return mName == t.mName;
		}

		public override int GetHashCode()
		{
			return (("Name" + mName)).GetHashCode();
		}

		#endregion

		#region Factory Methods
		
		/// <summary>
		/// Makes no rights check; the caller chooses the table, the field and the record directly.
		/// </summary>
		public static NameFetcher GetItem(string Table, string FieldName, Guid RecordID)
		{            
            //NOTE: no auth needed, should only be called internally....or by api
            return (NameFetcher)DataPortal.Fetch(new Criteria(Table, FieldName, RecordID, null, false));            
		}

        //These bascially supercede the preceeding and are better for *front end use* in that they hide
        //the real db record type in whatever, if the name is needed and it's set to oNameOnly then it will use the text 
        //instead of the actual record name
        public static NameFetcher GetItem(TypeAndID TID)
        {
            return (NameFetcher)DataPortal.Fetch(new Criteria("", "",Guid.Empty, TID, false));
        }

        /// <summary>
        /// With oNameOnly true, the type description and colon are left off so only the record's
        /// own name is returned. The exception is Nothing and Global, which still return their
        /// description.
        /// </summary>
        public static NameFetcher GetItem(TypeAndID TID, bool oNameOnly)
        {
            return (NameFetcher)DataPortal.Fetch(new Criteria("", "", Guid.Empty, TID, oNameOnly));
        }
        
        public static NameFetcher GetItem(RootObjectTypes oType, Guid oId)
        {
            TypeAndID TID = new TypeAndID(oType, oId);
            return (NameFetcher)DataPortal.Fetch(new Criteria("", "", Guid.Empty, TID, false));
        }

        public static NameFetcher GetItem(RootObjectTypes oType, Guid oId, bool oNameOnly)
        {
            TypeAndID TID = new TypeAndID(oType, oId);
            return (NameFetcher)DataPortal.Fetch(new Criteria("", "", Guid.Empty, TID, oNameOnly));
        }

        //Static short route to a name only (i.e. make a string out of a root object type and a guid)
        public static string GetName(RootObjectTypes oType, Guid oId)
        {
            // Shortcut that always asks for the name without the type prefix.
            return NameFetcher.GetItem(oType, oId, true).RecordName;
        }

        #endregion

        #region Data Access
        /// <summary>
        /// Table and column names cannot be sent as parameters, so they are checked here before
        /// being joined into the SQL text. A name must be a letter or underscore followed by
        /// letters, digits or underscores: for example "aName" passes, while "a Name" and "aName;x"
        /// fail, and so do null and empty.
        /// </summary>
        private static bool IsSafeIdentifier(string name)
        {
            if (String.IsNullOrEmpty(name))
                return false;
            return System.Text.RegularExpressions.Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_]*$");
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            //NOTE that it doesn't check rights to retrieve yet because
            //it's mostly used internally but surely has to anyway somewhere down the line for full rest api support
            Criteria crit = (Criteria)Criteria;

            //In case it's not a TypeAndID fetch just go direct
            if (crit.TID == null)
            {
                try
                {
                    //Sample SELECT aName FROM aAccount WHERE aID = 103
                    string fieldName = AyaBizUtils.ToDBName(crit.FieldName);
                    string tableName = AyaBizUtils.ToDBName(crit.Table);
                    if (!IsSafeIdentifier(fieldName) || !IsSafeIdentifier(tableName))
                    {
                        throw new ArgumentException("Invalid table or field name");
                    }
                    // Only the record ID is sent as a parameter; the converted table and field
                    // names are part of the SQL text.
                    mName = (string)DBUtil.GetScalarFromSQLString("SELECT " + fieldName + " FROM " + tableName + " WHERE aID=@ID", crit.RecordID);
                }
                catch (Exception ex)
                {
                    // Every failure, including the invalid-name ArgumentException above, is
                    // rethrown as one ArgumentException. Its text names the original field, table
                    // and ID and appends the inner message.
                    throw new ArgumentException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NameFetcherNotFound"), crit.FieldName, crit.Table, crit.RecordID.ToString()) + "\r\n(" + ex.Message + ")");
                }
            }
            else
            {
                //It is a typeandid so use that to look up the proper info
                //object name

                if (!crit.NameOnly || crit.TID.RootObjectType == RootObjectTypes.Nothing || crit.TID.RootObjectType == RootObjectTypes.Global) //is the module name first, but not for global or
                {
                    // The type's enum description starts the name unless NameOnly is set, and
                    // Nothing and Global always get it. For example, a Workorder with NameOnly
                    // false yields the description, then ": ", then the workorder number, " - "
                    // and the client name.
                    mName = EnumDescConverter.GetEnumDescription(crit.TID.RootObjectType);
                    // The colon separator is added only for types whose record name follows it.
                    if (crit.TID.RootObjectType != RootObjectTypes.Nothing && crit.TID.RootObjectType != RootObjectTypes.Global)
                    {
                        mName += ": "; //if a name will follow
                    }
                }


                switch (crit.TID.RootObjectType)
                {

                    // Nothing and Global add nothing after their description.
                    case RootObjectTypes.Nothing:
                        break;
                    case RootObjectTypes.Global:
                        break;
                    case RootObjectTypes.Workorder:
                        {
                            WorkorderDescriptionFetcher W = WorkorderDescriptionFetcher.GetItem(crit.TID.ID);
                            mName += W.WorkorderNumber + " - " + W.ClientName;
                            break;
                        }
                    case RootObjectTypes.Unit:
                        {
                            mName += UnitNameFetcher.GetUnitNameFromUnitID(crit.TID.ID);
                            break;
                        }
                    case RootObjectTypes.User:
                        {
                            mName += UserPickList.GetNameOfOneSpecificUser(crit.TID.ID);
                            break;
                        }
                    case RootObjectTypes.PurchaseOrder:
                        {
                            PurchaseOrderList P = PurchaseOrderList.GetListForSingleItem(crit.TID.ID);
                            // Takes the PO number display from the first row of the single-item
                            // list.
                            mName += P[0].LT_PurchaseOrder_Label_PONumber.Display;
                            break;
                        }
                    case RootObjectTypes.WorkorderQuote:
                        {
                            WorkorderQuoteDescriptionFetcher W = WorkorderQuoteDescriptionFetcher.GetItem(crit.TID.ID);
                            mName += W.WorkorderNumber + " - " + W.ClientName;
                            break;
                        }
                    // Service and template cases reuse the description fetchers of their related
                    // workorder types. The template cases show the template description where the
                    // others show the client name.
                    case RootObjectTypes.WorkorderService:
                        {
                            WorkorderDescriptionFetcher W = WorkorderDescriptionFetcher.GetItem(crit.TID.ID);
                            mName += W.WorkorderNumber + " - " + W.ClientName;
                            break;
                        }
                    case RootObjectTypes.WorkorderPreventiveMaintenance:
                        {
                            WorkorderPMDescriptionFetcher W = WorkorderPMDescriptionFetcher.GetItem(crit.TID.ID);
                            mName += W.WorkorderNumber + " - " + W.ClientName;
                            break;
                        }
                    case RootObjectTypes.WorkorderQuoteTemplate:
                        {
                            WorkorderQuoteDescriptionFetcher W = WorkorderQuoteDescriptionFetcher.GetItem(crit.TID.ID);
                            mName += W.WorkorderNumber + " - " + W.TemplateDescription;
                            break;
                        }
                    case RootObjectTypes.WorkorderServiceTemplate:
                        {
                            WorkorderDescriptionFetcher W = WorkorderDescriptionFetcher.GetItem(crit.TID.ID);
                            mName += W.WorkorderNumber + " - " + W.TemplateDescription;
                            break;
                        }
                    case RootObjectTypes.WorkorderPreventiveMaintenanceTemplate:
                        {
                            WorkorderPMDescriptionFetcher W = WorkorderPMDescriptionFetcher.GetItem(crit.TID.ID);
                            mName += W.WorkorderNumber + " - " + W.TemplateDescription;
                            break;
                        }
                    case RootObjectTypes.ClientServiceRequest:
                        {
                            mName += ClientServiceRequestNameFetcher.Description(crit.TID.ID);
                            break;
                        }
                    case RootObjectTypes.WikiPage:
                        // These three cases build a direct table lookup through the recursive
                        // GetItem overload, which runs its own DataPortal fetch; ToString turns a
                        // missing name into "?".
                        mName += GetItem("a" + RootObjectTypes.WikiPage.ToString(), "aTitle", crit.TID.ID).ToString();
                        break;
                    case RootObjectTypes.AyaFile:
                        mName += GetItem("FILE", "NAME", crit.TID.ID).ToString();
                        break;
                    case RootObjectTypes.PartSerial:
                        mName += GetItem("PARTSERIAL", "SERIALNUMBER", crit.TID.ID).ToString();
                        break;
                    default:
                        // Any other type is looked up as the "aName" column of a table named "a"
                        // plus the enum name, so a type X reads aName from aX. An empty ID skips
                        // the lookup and appends the empty Guid's text instead.
                        if (crit.TID.ID == Guid.Empty)
                        {
                            mName += Guid.Empty.ToString();
                        }
                        else
                        {
                            mName += GetItem("a" + crit.TID.RootObjectType.ToString(), "aName", crit.TID.ID).ToString();
                        }
                        break;
                }

            }

        }
        #endregion
    }
}
