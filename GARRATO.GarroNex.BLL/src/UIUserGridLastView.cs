using System;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.IO;
using System.Text;


namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class UIUserGridLastView : BusinessBase
    {

        private Guid mUserID;
        private string mGridKey;
        private string mViewXML;
        private Guid mFilterID;

        private UIUserGridLastView()
        {
            MarkAsChild();
            mUserID = CurrentUserID;
            mViewXML = "";
            mFilterID = GridFilter.NoFilterID;
        }


		#region Properties
        
		public Guid UserID { get { return mUserID; } set { if (mUserID != value) { mUserID = value; MarkDirty(); } } }
		public string GridKey { get { return mGridKey; } set { if (mGridKey != value) { mGridKey = value; MarkDirty(); } } }
        public string ViewXML { get { return mViewXML; } 
			set 
			{ 
			    if (mViewXML != value) 
			    { 
				    mViewXML = ScrubOutContactFieldsFromViewXML(value,mGridKey);
				    MarkDirty(); 
				} 
			} 
		}
        //This is added to existing xml for "stacking" criteria in reports
        //code looks for the <gridcriteria> closing tag and just puts this xml in front of it
        //if not found (legacy data prior to this addition) then it looks for
        //<WHEREITEMGROUP... </WHEREITEMGROUP> and replaces it with the substitute xml
        //and always turns off the filter i.e. sets id to NoFilterID
        public string SubstituteCriteria
        {
            set
            {
                int foundviewxmlstart = -1;
                int foundviewxmlend = -1;
				
                if (!mViewXML.Contains("WHEREITEMGROUP"))
                {
                    //nothing exists yet so we should be able to find the end of the GRIDCRITERIA tag
                    foundviewxmlstart = this.mViewXML.IndexOf("</GRIDCRITERIA>", 0);
                    foundviewxmlend = foundviewxmlstart;
                }
                else
                {
                    //find the part to replace
                    //We're looking for <WHEREITEMGROUP ...  </WHEREITEMGROUP>
                    foundviewxmlstart = this.mViewXML.IndexOf("<WHEREITEMGROUP", 0);
                    foundviewxmlend = mViewXML.LastIndexOf("</WHEREITEMGROUP>");
                    foundviewxmlend += 17; //this is the length of "</WHEREITEMGROUP>" because that will be the end of the thing we want to replace!
                }

                if (foundviewxmlstart == -1 ||
                    foundviewxmlend == -1)
                {
                    throw new ApplicationException("UIUserGridLastView->SubstituteCriteria: Error unexpected view xml\r\nViewXML:\r\n" +
                        mViewXML + "Substitute XML:\r\n" + value + "\r\nGridKey:" + GridKey + ", UserId: " + UserID.ToString() + "\r\n---------eot-----");
                }

                //Grab the stuff before and after and then stuff together in between,
                // substitute with passed in criteria (which should be the actual xml from the filter!
                int l1 = foundviewxmlstart;
                int l2 = mViewXML.Length - foundviewxmlend;
                if (l1 < 0 || l2 < 0)
                {
                    throw new ApplicationException("UIUserGridLastView->SubstituteCriteria: Error bad view xml\r\nViewXML:\r\n" +
                        mViewXML + "Substitute XML:\r\n" + value + "\r\n=-=-=-=-=-+\r\nStartViewXMLLength:" +
                        l1.ToString() + ", EndViewXMLLength:" + l2.ToString() + "\r\nGridKey:" + GridKey + ", UserId: " + UserID.ToString() + "\r\n---------eot-----");
                }

                mViewXML = mViewXML.Substring(0, l1) + value + mViewXML.Substring(foundviewxmlend, l2);
                MarkDirty();

                this.FilterID = GridFilter.NoFilterID;

            }
        }
		
		
        /////<value>Guid</value>
        /////
        /////<Remarks>
        /////NoFilterID = Guid.Empty  i.e. 
        /////System.Guid("00000000-0000-0000-0000-000000000000")
        /////Use this empty id to test if no filter is in place
        /////</Remarks>
        public Guid FilterID { get { return mFilterID; } set { if (mFilterID != value) { mFilterID = value; MarkDirty(); } } }

        /////<value>DataTable</value>
        /////<remarks>Represents the custom view order as a table, if no custom order exists returns an empty datatable</remarks>
        public DataTable ViewOrder
        {
            get
            {

                //if no view order exists, return an empty datatable
                if (ViewDS.Tables.Contains("COLUMNITEM"))
                    return ViewDS.Tables["COLUMNITEM"];
                else
                    return new DataTable();
            }
        }

        /////<value>DataTable</value>
        /////<remarks>Represents the custom view filter as a table, if no custom filter exists returns an empty table</remarks>
        public DataTable ViewFilter
        {
            get
            {
                //if no view filter item exists, return an empty datatable
                if (ViewDS.Tables.Contains("WHEREITEMGROUP"))
                    return ViewDS.Tables["WHEREITEMGROUP"];
                else
                    return new DataTable();
            }
        }

        ///<value>Boolean</value>
        ///<remarks>Return True if current view xml contains a filter, false otherwise</remarks>
        public bool HasFilter { get { return ViewDS.Tables.Contains("WHEREITEMGROUP"); } }


        /////<summary>
        /////Checks current view xml and returns true or false if the filter has criteria that applies to the
        /////passed in columnname
        /////</summary>
        /////<param name="sColumnName"> string representing the column name to check for filter criteria</param>
        public bool IsFiltered(string sColumnName)
        {
            foreach (DataRow row in ViewFilter.Rows)
            {
                if (row["UI"].ToString() == sColumnName)
                {
                    return true;
                }
            }
            return false;
        }


		#endregion

		#region private

        private DataSet ViewDS
        {
            get
            {
                System.IO.StringReader MyStringReader;
                DataSet ds = new DataSet();

                if (string.IsNullOrEmpty(mViewXML))
                    return ds;

                MyStringReader = new StringReader(AyaBizUtils.EscapeXml(mViewXML));
                ds.ReadXml(MyStringReader);
                return ds;
            }

        }


        public override string ToString()
        {
			return "UIUserGridLastView" + mGridKey + mUserID.ToString();

        }

        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType()) { return false; }
            var compare = (UIUserGridLastView)obj;

            return mUserID == compare.mUserID && mGridKey == compare.mGridKey;
        }

        public override int GetHashCode()
        {
            return ("UIUserGridLastView" + mGridKey + mUserID.ToString()).GetHashCode();
        }

        internal static UIUserGridLastView NewItem(string GridKey)
        {
			return new UIUserGridLastView {GridKey = GridKey };
        }

        internal static UIUserGridLastView GetItem(SafeDataReader dr)
        {
            UIUserGridLastView item = new UIUserGridLastView();
            item.Fetch(dr);
            return item;
        }

        internal static string ScrubOutContactFieldsFromViewXML(string sxml, string gridkey)
        {
            if (sxml.ToLowerInvariant().IndexOf("acontact", StringComparison.InvariantCultureIgnoreCase) == -1 &&
                sxml.ToLowerInvariant().IndexOf("acontactphone.", StringComparison.InvariantCultureIgnoreCase) == -1)
                return sxml;

            //Convert the mapped criteria name (i.e. aAuthNumber) to grid name (i.e. Client)
            string sName = gridkey.Replace("List", "");
            bool isContactGrid = false;

            if (sName != "Vendor" && sName != "Client" && sName != "HeadOffice")
                isContactGrid = true;

            DataSet ds = new DataSet();
            StringReader MyStringReader = new StringReader(AyaBizUtils.EscapeXml(sxml));
            ds.ReadXml(MyStringReader, XmlReadMode.InferSchema);

            DataTable dt1 = ds.Tables[0];
            //Emails in filter uis
            /*
              <PROPERTIES>
                <CM>aContact.aEmailAddress</CM>
                <UI>LT_Contact_Label_EmailAddress</UI>
              </PROPERTIES>
            */
            DataTable dt2 = new DataTable();
            DataTable dt3 = new DataTable();

            if (ds.Tables.Count > 1)
                dt2 = ds.Tables[1];
            if (ds.Tables.Count > 2)
                dt3 = ds.Tables[2];

            int tcount1 = dt1.Rows.Count;
            int tcount2 = dt2.Rows.Count;
            //Criteria
            for (int i = 0; i < tcount1; i++)
            {
                DataRow dr = dt1.Rows[i];
                if (dr["CM"].ToString().IndexOf("aContact.aEmailAddress", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {

                        dt1.Rows.RemoveAt(i);
                        tcount1--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["CM"] = "a" + sName + ".aEmail";
                        dr["UI"] = "LT_" + sName + "_Label_Email";
                    }
                    continue;
                }


                if (dr["CM"].ToString().IndexOf("aContact.aFirstName", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    dt1.Rows.RemoveAt(i);
                    tcount1--;
                    i--;
                    continue;
                }

                if (dr["CM"].ToString().IndexOf("aContact.aLastName", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {

                        dt1.Rows.RemoveAt(i);
                        tcount1--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["CM"] = "a" + sName + ".aContact";
                        dr["UI"] = "LT_" + sName + "_Label_Contact";
                    }
                    continue;
                }

                if (dr["CM"].ToString().IndexOf("aContactPhone.aPhoneNumber", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {
                        dt1.Rows.RemoveAt(i);
                        tcount1--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["CM"] = "a" + sName + ".aPhone1";
                        dr["UI"] = "LT_" + sName + "_Label_Phone1";
                    }
                    continue;
                }

                if (dr["CM"].ToString().IndexOf("aContactPhone.aPhoneAreaCode", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    dt1.Rows.RemoveAt(i);
                    tcount1--;
                    i--;
                    continue;
                }
            }


            //Fields
            for (int i = 0; i < tcount2; i++)
            {
                DataRow dr = dt2.Rows[i];
                if (dr["UI"].ToString().IndexOf("LT_Contact_Label_EmailAddress", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {

                        dt2.Rows.RemoveAt(i);
                        tcount2--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["UI"] = "LT_" + sName + "_Label_Email";
                    }
                    continue;
                }


                if (dr["UI"].ToString().IndexOf("LT_Contact_Label_FirstName", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    dt2.Rows.RemoveAt(i);
                    tcount2--;
                    i--;
                    continue;
                }

                if (dr["UI"].ToString().IndexOf("LT_Contact_Label_LastName", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {

                        dt2.Rows.RemoveAt(i);
                        tcount2--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["UI"] = "LT_" + sName + "_Label_Contact";
                    }
                    continue;
                }

                if (dr["UI"].ToString().IndexOf("LT_ContactPhone_Label_PhoneNumber", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {
                        dt2.Rows.RemoveAt(i);
                        tcount2--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["UI"] = "LT_" + sName + "_Label_Phone1";
                    }
                    continue;
                }

                if (dr["UI"].ToString().IndexOf("LT_ContactPhone_Label_PhoneAreaCode", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    dt2.Rows.RemoveAt(i);
                    tcount2--;
                    i--;
                    continue;
                }

            }


            int tcount3 = dt3.Rows.Count;
            //Columns
            for (int i = 0; i < tcount3; i++)
            {
                DataRow dr = dt3.Rows[i];

                if (dr["CM"].ToString().IndexOf("aContact.aEmailAddress", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {

                        dt3.Rows.RemoveAt(i);
                        tcount3--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["CM"] = "a" + sName + ".aEmail";
                        dr["UI"] = "LT_" + sName + "_Label_Email";
                    }
                    continue;
                }


                if (dr["CM"].ToString().IndexOf("aContact.aFirstName", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    dt3.Rows.RemoveAt(i);
                    tcount3--;
                    i--;
                    continue;
                }

                if (dr["CM"].ToString().IndexOf("aContact.aLastName", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {

                        dt3.Rows.RemoveAt(i);
                        tcount3--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["CM"] = "a" + sName + ".aContact";
                        dr["UI"] = "LT_" + sName + "_Label_Contact";
                    }
                    continue;
                }

                if (dr["CM"].ToString().IndexOf("aContactPhone.aPhoneNumber", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    if (isContactGrid)
                    {
                        dt3.Rows.RemoveAt(i);
                        tcount3--;
                        i--;
                    }
                    else//Make it into a valid equivalent
                    {
                        dr["CM"] = "a" + sName + ".aPhone1";
                        dr["UI"] = "LT_" + sName + "_Label_Phone1";
                    }
                    continue;
                }

                if (dr["CM"].ToString().IndexOf("aContactPhone.aPhoneAreaCode", StringComparison.InvariantCultureIgnoreCase) != -1)
                {
                    dt3.Rows.RemoveAt(i);
                    tcount3--;
                    i--;
                    continue;
                }

            }


            //save again and return
            StringBuilder sb = new StringBuilder();
            StringWriter strWrite = new StringWriter(sb);
            ds.WriteXml(strWrite);
            strWrite.Close();
            return sb.ToString();
        }


        #endregion

		#region Data Access

        private void Fetch(SafeDataReader dr)
        {
            mUserID = dr.GetGuid("aUserID");
            mGridKey = dr.GetString("aGridKey");

            //watch out.. we have code inside the viewxml that removes the contact fields for certain grids
            ViewXML = dr.GetString("aViewXML");
            mFilterID = dr.GetGuid("aFilterID");

            MarkOld();
        }

        internal void Update(IDbTransaction tr)
        {
            if (IsDirty == false) return;

            if (IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper commandWrapper = DBUtil.GetCommandFromSQL("DELETE FROM aUIUserGridLastView WHERE aUserID=@UserID AND aGridKey=@GridKey");
                    commandWrapper.AddInParameter("@UserID", DbType.String, mUserID);
                    commandWrapper.AddInParameter("@GridKey", DbType.String, mGridKey);
                    DBUtil.DB.ExecuteNonQuery(commandWrapper, tr);
                }
                MarkNew();
                return;
            }

            DBCommandWrapper command = null;

            if (IsNew)
            {
                command = DBUtil.GetCommandFromSQL("INSERT INTO aUIUserGridLastView (aUserID, aGridKey, aViewXML, aFilterID) VALUES (@UserID, @GridKey,@ViewXML,@FilterID)");
            }
            else
            {
                command = DBUtil.GetCommandFromSQL("UPDATE aUIUserGridLastView SET aUserID=@UserID, aGridKey=@GridKey, aViewXML=@ViewXML,aFilterID=@FilterID WHERE aUserID=@UserID AND aGridKey=@GridKey");
            }

			command.AddInParameter("@UserID", DbType.Guid, mUserID);
			command.AddInParameter("@GridKey", DbType.String, mGridKey);
			command.AddInParameter("@ViewXML", DbType.String, mViewXML);
			command.AddInParameter("@FilterID", DbType.Guid, mFilterID);

            //run the sql
            DBUtil.DB.ExecuteNonQuery(command, tr);

            // flag all object as old (not new)
            MarkOld();
        }




		#endregion
	}
}
