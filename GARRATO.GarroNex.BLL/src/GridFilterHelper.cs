/*
 * Supports grid filtering in two ways: it collects the distinct values of one column across a set
 * of rows for a filter picker, and it rewrites a grid's GRIDCRITERIA XML so that one column's
 * WHEREITEMGROUP matches a chosen list of filter items. UpdateSortFilterXML first removes the
 * column's existing group. It then turns each AyFilterItem into one or two WHEREITEM elements,
 * choosing the SQL column, TYPE, operator and compare value by column kind (name/value cell, enum,
 * bool or plain), and hands date and range tokens to GetSpecialFilterOperatorAndCompareValue.
 * GetColumnDataType and the two x-prefixed helpers supply a column's property type and SQL column
 * names.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Reflection;
using System.Security;
using System.Text;
using System.Data;
using System.Xml;
using System.Collections.Generic;
using System.Linq;
namespace GARRATO.GarroNex.BLL
{
    public class GridFilterHelper
    {
        /// <summary>
        /// Reads a public property named ListRecordType from t and treats its value as a Type. It
        /// then returns the property type of that record type's property whose name equals
        /// fieldname; the match is exact and case-sensitive. Returns null when ListRecordType is
        /// absent, its value is null, or no property matches.
        /// </summary>
        public static Type GetColumnDataType(string fieldname, Type t)
        {
            var ft = t.GetProperty("ListRecordType");
            if (ft == null)
                return null;

            Type frt = (Type)ft.GetValue(t, null);
            if (frt == null)
                return null;

            var fi = frt.GetProperties();
            for (int idx = 0; idx < fi.Length; idx++)
            {
                if (fi[idx].Name == fieldname)
                    return fi[idx].PropertyType;
            }
            return null;

        }
        
        /// <summary>
        /// Adds one row's value to dict, keyed by its ToString text, so rows whose text is equal
        /// collapse to the first one seen. DataRowView rows are read by column name. Other objects
        /// are read by public property, falling back to a public field when the property is missing
        /// or cannot be read.
        /// </summary>
        private static void GetField(object obj, string fieldName, SortedDictionary<string, object> dict)
        {
            string k = "";

            if (obj is System.Data.DataRowView)
            {
                // DBNull renders as an empty string, so it becomes the "" key. This path sits
                // outside the try, so its errors reach the caller unwrapped.
                k = ((System.Data.DataRowView)obj)[fieldName].ToString();
                if (!dict.ContainsKey(k))
                    dict.Add(k, ((System.Data.DataRowView)obj)[fieldName]);
                return;
            }

            try
            {
                Type objType = obj.GetType();
                PropertyInfo pi = objType.GetProperty(fieldName);
                if (pi == null || !pi.CanRead)
                {
                    FieldInfo fi = objType.GetField(fieldName);
                    if (fi == null)
                        throw new DataException("NoSuchValueExistsException" + fieldName);
                    k = fi.GetValue(obj).ToString();
                    if (!dict.ContainsKey(k))
                        dict.Add(k, fi.GetValue(obj));
                    return;
                }
                // A null property value throws on ToString and ends up in the catch below; a null
                // field value at the fallback above does the same.
                k = pi.GetValue(obj, null).ToString();
                if (!dict.ContainsKey(k))
                    dict.Add(k, pi.GetValue(obj, null));
            }
            catch (Exception err)
            {
                throw new DataException("ErrorReadingValueException" + fieldName, err);
            }
        }

        /// <summary>
        /// Get unique list of column expressions for the specified column for filter use
        /// </summary>
        /// <param name="fieldname">Name of column</param>
        /// <param name="source">Source of rows, either IListSource, IList 
        /// or any object (which will be created as an array list of 1</param>
        /// <returns></returns>
        public static SortedDictionary<string, object> GetUniqueColumnValues(string fieldname, object source)
        {
            // A null source or an empty fieldname gives an empty dictionary. Keys are ordered by
            // the default string comparer, which gives the picker a sorted list.
            var rval = new SortedDictionary<string, object>();
            if (source == null || string.IsNullOrEmpty(fieldname))
                return rval;

            IList list = null;

            // IListSource is tested first, so a DataTable or DataSet yields its bound list, whose
            // rows are DataRowView. Any other single object is wrapped as a one-item list.
            if (source is IListSource)
                list = ((IListSource)source).GetList();
            else if (source is IList)
                list = (IList)source;
            else
                list = new ArrayList { source };


            int count = list.Count;

            for (int i = 0; i < count; ++i)
            {
                try
                {
                    GetField(list[i], fieldname, rval);
                }
                catch (Exception ex)
                {
                    // A row that fails contributes its exception message as a key with a null
                    // value instead of stopping the scan. When a field is missing, every row
                    // throws the same message, so the message shows up only once.
                    if (!rval.ContainsKey(ex.Message))
                        rval.Add(ex.Message, null);
                }
            }
            return rval;
        }

        #region XML Generation and saving
        /// <summary>
        /// Holds one filter entry, fixed at construction. UpdateSortFilterXML branches on it:
        /// Operator "=" filters on the exact CompareValue; "~" with BLANK or NONBLANK tests for
        /// empty values; "~" with a single ALL drops the column; any other combination sends
        /// UICompareValue to the token table.
        /// </summary>
        [System.Serializable]
        public struct AyFilterItem
        {
            internal string mOperator; //!=~ etc = comparisons operator
            internal string mUICompareValue;  //All|Today|Yesterday| etc //user visible friendly
            internal Object mCompareValue;   //Actual object or string if this is numeric date (i.e. [PAST] etc)

            public AyFilterItem(string Operator, string UICompareValue, Object CompareValue)
            {
                this.mOperator = Operator;
                this.mCompareValue = CompareValue;
                this.mUICompareValue = UICompareValue;
            }

            public string Operator
            {
                get
                {
                    return mOperator;
                }
            }

            public string UICompareValue
            {
                get
                {
                    return mUICompareValue;
                }
            }
            public object CompareValue
            {
                get
                {
                    return mCompareValue;
                }
            }

        }



        ///<summary>
        ///Replace the "WHEREITEMGROUP" xml for the column in the passed in xml string
        ///</summary>
        ///<param name="oldxml">existing grid criteria xml</param>
        ///<param name="columnname">Name of column can be actual SQL name or name per convention</param>
        ///<param name="filteritems">list of filter values to include</param>
        ///<param name="datatype">Type of column of the object property for the grid</param>
        ///<param name="sa">SQL column name attribute of the column's property</param>
        ///<returns>modified xml string</returns>
        public static string UpdateSortFilterXML(string oldxml, string columnname, List<AyFilterItem> filteritems, Type datatype, SqlColumnNameAttribute sa)
        {
            // A null or empty oldxml, columnname or filteritems throws ApplicationException before
            // any parsing. oldxml must be well-formed XML, and LoadXml throws XmlException
            // otherwise.
            if (string.IsNullOrEmpty(oldxml))
            {
                throw new ApplicationException("Error: GridFilterHelper->UpdateSortFilterXML oldxml field empty");
            }

            if (string.IsNullOrEmpty(columnname))
            {
                throw new ApplicationException("Error: GridFilterHelper->UpdateSortFilterXML columnname field empty");
            }

            if (filteritems == null || filteritems.Count == 0)
            {
                throw new ApplicationException("Error: GridFilterHelper->UpdateSortFilterXML filteritems field empty");
            }

            XmlDocument oClXMLdoc = new XmlDocument();
            //Load the current xml into the document
            oClXMLdoc.LoadXml(oldxml);

            //Setup selection nodes to remove any nodes that relate to this column first
            XmlNodeList nodesToRemove;
            // Only direct children of a GRIDCRITERIA root whose UI attribute equals columnname are
            // matched. Because of this, calling the method again for the same column replaces that
            // column's group instead of adding a second one.
            nodesToRemove = oClXMLdoc.SelectNodes("/GRIDCRITERIA/WHEREITEMGROUP[@UI='" + columnname + "']");
            foreach (XmlNode nodeItem in nodesToRemove)
            {
                oClXMLdoc.DocumentElement.RemoveChild(nodeItem);
            }

            //If only one item and it's ALL then just return early (after removing the column)
            //reason is it's the default case and is equivalent to it not being in the filter
            //so no need to place the empty node()
            if (filteritems.Count == 1)
            {
                if (filteritems[0].Operator == "~")
                {
                    if (filteritems[0].UICompareValue == "ALL")
                        return oClXMLdoc.InnerXml;
                }
            }

            //Add the column
            StringBuilder sbWhereItemGroup = new StringBuilder();
            // GROUPLOGICALOPERATOR And joins every WHEREITEM in the group. The UI attribute
            // written here is the one the removal XPath matches on the next call.
            sbWhereItemGroup.Append("<WHEREITEMGROUP GROUPLOGICALOPERATOR=\"And\" UI=\"" + columnname + "\">\r\n");
            foreach (AyFilterItem fi in filteritems)
            {

                // An item that is neither the equality test nor "=" falls through to
                // GetSpecialFilterOperatorAndCompareValue below.
                bool isequaloperator = (fi.Operator == "~" && (fi.UICompareValue == "BLANK" || fi.UICompareValue == "NONBLANK"));
                bool isfilteroperator = (fi.Operator == "=");
                // Compares the full type name as a string, so only that exact type in this
                // namespace takes the name/value path.
                Boolean bGridNameValue = (datatype.ToString() == "GARRATO.GarroNex.BLL.GridNameValueCellItem");
                string sUsesColumn = "";
                string sDataType = "";
                string sCompareValue = "";
                string sCompareValue2 = "";
                string sCompareOperator = "";
                string sCompareOperator2 = "";
                string sUICompareOperator = "";
                //handle special cases

                //string\guid columns typically look like this
                //<WHEREITEM COMPAREOPERATOR="Custom" ANDOR="And" CM="aWorkorderItemSearch.aSerialNumber" TYPE="System.String" COMPAREVALUE="[TODAY]"/>
                //
                // name / value grid cells look like:
                // <WHEREITEM COMPAREOPERATOR="LESSTHAN" ANDOR="And" CM="aServices.aShortName" TYPE="GARRATO.GarroNex.BLL.GridNameValueCellItem" COMPAREVALUE="{010E756F-44B1-4EFE-9F7C-2297EFCF0C74}" />
                if (bGridNameValue)
                {
                    // Both branches here read sa, so name/value columns need a non-null attribute.
                    // "=" and blank tests filter on the GUID value column, and other tokens filter
                    // on the display-text column.
                    if (isfilteroperator || isequaloperator)
                    {
                        sUsesColumn = sa.SqlValueColumnName;
                        sDataType = "System.Guid";
                        if (isfilteroperator)
                        {
                            sUICompareOperator = fi.CompareValue.ToString();
                            // CompareValue must be a GridNameValueCellItem. Its Value is written
                            // upper-case inside braces, the form shown in the sample above. Its
                            // ToString text becomes the UI compare value.
                            sCompareValue = "{" + ((GridNameValueCellItem)fi.CompareValue).Value.ToString().ToUpperInvariant() + "}";
                            sCompareOperator = "Equals";
                        }
                        else
                        {
                            // BLANK becomes Equals and NONBLANK becomes NotEquals, both with an
                            // empty compare value.
                            if (fi.UICompareValue == "BLANK")
                                sCompareOperator = "Equals";
                            else
                                sCompareOperator = "NotEquals";
                            sCompareValue = "";
                        }
                    }
                    else
                    {
                        // Range and date tokens on name/value cells apply to the display column,
                        // so ranges such as "AH" compare the shown name.
                        sUsesColumn = sa.SqlColumnName;

                        //nested number columns are compared as integers
                        if (sUsesColumn == "aWorkorderQuote.aQuoteNumber" ||
                            sUsesColumn == "aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber" ||
                            sUsesColumn == "aWorkorderService.aServiceNumber" ||
                            sUsesColumn == "aPurchaseOrder.aPONumber")
                            sDataType = "System.Int32";
                        else
                            sDataType = "System.String";

                        GetSpecialFilterOperatorAndCompareValue(fi.UICompareValue, ref sCompareValue, ref sCompareValue2, ref sCompareOperator, ref sCompareOperator2);
                    }
                }
                else
                {
                    //If there's a SQL column name attribute passed in use it otherwise make it up
                    if (sa != null)
                        sUsesColumn = sa.SqlColumnName;

                    //Squish grid column names back to server side property style for filter
                    if (sUsesColumn == "")
                    {
                        // Example: "LT_Client_Label_Name" becomes "Client.Name" here, gets the "a"
                        // prefix to become "aClient.Name", and then becomes "aClient.aName".
                        // "LT_Common_Label_Creator" becomes "Common.Creator" and maps to
                        // "aCreatorInitials" in the switch.
                        sUsesColumn = columnname.Replace("LT_", "").Replace("_Label_", ".");

                        //Many of the objects have common columns and lists that use them can have them 
                        //appear with different name conventions so they need the squish down entries
                        //"Common" type property
                        switch (sUsesColumn)
                        {
                            case "Common.Creator":
                                sUsesColumn = "aCreatorInitials";
                                break;
                            case "Common.Modifier":
                                sUsesColumn = "aModifierInitials";
                                break;
                            case "Common.Created":
                                sUsesColumn = "aCreatedDate";
                                break;
                            case "Common.Modified":
                                sUsesColumn = "aModifiedDate";
                                break;
                        }
                        // Only a leading "User." is rewritten. The result then starts with "a", so
                        // the prefix step that follows leaves it alone.
                        if (sUsesColumn.IndexOf("User.") == 0)
                            sUsesColumn = sUsesColumn.Replace("User.", "aUser.");
                        // The test is case-sensitive: a name that already starts with a lowercase
                        // "a" gets no prefix.
                        if (!sUsesColumn.StartsWith("a"))
                            sUsesColumn = "a" + sUsesColumn;
                        int n = sUsesColumn.IndexOf(".");
                        if (n != -1)
                        {
                            // Only the character after the first dot is checked, but Replace
                            // inserts "a" after every dot in the name.
                            if (sUsesColumn[n + 1] != 'a')
                                sUsesColumn = sUsesColumn.Replace(".", ".a");
                        }
                    }



                    // Enums are stored as integers, so their TYPE is System.Int32. Every other
                    // type uses its CLR full name, for example "System.DateTime".
                    if (datatype.BaseType == typeof(System.Enum))
                        sDataType = "System.Int32";
                    else
                        sDataType = datatype.ToString();

                    if (isequaloperator || isfilteroperator)
                    {
                        if (isfilteroperator)
                        {
                            sCompareOperator = "Equals";
                            //Are we wanting to filter by an enum?
                            if (datatype.BaseType == typeof(System.Enum))
                            {
                                //Convert enum text to serialized id no for db
                                if (AyaBizUtils.LocaleText == null)
                                    throw new ApplicationException("GridFilterHelper->UpdateSortFilterXML: AyaBizUtils.LocaleText is null");
                                // Maps the enum's display text back to its stored number.
                                // LocaleText turns the enum type name and text into a text key,
                                // and AyaEnumConverter converts that key. When the lookup returns
                                // "", the raw text is written unchanged.
                                string tk = AyaBizUtils.LocaleText.GetLocalizedTextKey(datatype.Name, fi.CompareValue.ToString());
                                if (tk != "")
                                    sCompareValue = AyaEnumConverter.Convert(tk).ToString();
                                else
                                    sCompareValue = fi.CompareValue.ToString();

                            }
                            else
                                sCompareValue = fi.CompareValue.ToString();
                        }
                        else
                        {
                            if (fi.UICompareValue == "BLANK")
                            {
                                sCompareOperator = "Equals";
                            }
                            else
                            {
                                sCompareOperator = "NotEquals";
                            }
                            sCompareValue = "";
                            // For bool columns the blank test compares with "False": BLANK becomes
                            // Equals False and NONBLANK becomes NotEquals False.
                            if (datatype == typeof(bool))
                            {
                                sCompareValue = false.ToString();
                            }
                        }
                    }
                    else
                    {
                        // A token the table does not know leaves the operator and the value as
                        // empty strings.
                        GetSpecialFilterOperatorAndCompareValue(fi.UICompareValue, ref sCompareValue, ref sCompareValue2, ref sCompareOperator, ref sCompareOperator2);
                    }
                }



                //Write the entry basically like this
                //<WHEREITEMGROUP GROUPLOGICALOPERATOR="And" UI="v5Case_Label_Date_Opened">
                //  <WHEREITEM COMPAREOPERATOR="EntirelyWithin" CM="xCase.DateOpened" UI="v5Case_Label_Date_Opened" TYPE="System.DateTime" UICOMPAREVALUE="[INTHELAST3MONTHS]" COMPAREVALUE="[INTHELAST3MONTHS]" />
                //</WHEREITEMGROUP>

                string qt = "\"";
                // Only UICOMPAREVALUE and COMPAREVALUE go through SecurityElement.Escape, which
                // converts &, <, >, quotes and apostrophes into XML entities.
                sbWhereItemGroup.Append("<WHEREITEM COMPAREOPERATOR=");
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(sCompareOperator);
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(" CM=");
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(sUsesColumn);
                sbWhereItemGroup.Append(qt);
                // Name/value cells omit the UI attribute on their WHEREITEM elements; only the
                // group element carries it.
                if (bGridNameValue == false)
                {
                    sbWhereItemGroup.Append(" UI=");
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(columnname);
                    sbWhereItemGroup.Append(qt);
                }
                sbWhereItemGroup.Append(" TYPE=");
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(sDataType);
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(" UICOMPAREVALUE=");
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(SecurityElement.Escape(sUICompareOperator));
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(" COMPAREVALUE=");
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(SecurityElement.Escape(sCompareValue));
                sbWhereItemGroup.Append(qt);
                sbWhereItemGroup.Append(" />\r\n");
                // A second WHEREITEM on the same column is written only when the token defines an
                // upper bound. Example: "46" gives GreaterThanOrEqualTo "4" plus LessThanOrEqualTo
                // "6z", and the group ANDs the two.
                if (sCompareOperator2 != "")
                {
                    sbWhereItemGroup.Append("<WHEREITEM COMPAREOPERATOR=");
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(sCompareOperator2);
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(" CM=");
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(sUsesColumn);
                    sbWhereItemGroup.Append(qt);
                    if (bGridNameValue == false)
                    {
                        sbWhereItemGroup.Append(" UI=");
                        sbWhereItemGroup.Append(qt);
                        sbWhereItemGroup.Append(columnname);
                        sbWhereItemGroup.Append(qt);
                    }
                    sbWhereItemGroup.Append(" TYPE=");
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(sDataType);
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(" UICOMPAREVALUE=");
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(SecurityElement.Escape(sUICompareOperator));
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(" COMPAREVALUE=");
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(SecurityElement.Escape(sCompareValue2));
                    sbWhereItemGroup.Append(qt);
                    sbWhereItemGroup.Append(" />\r\n");
                }
            }
            sbWhereItemGroup.Append("</WHEREITEMGROUP>\r\n");

            //insert into xml document
            XmlDocumentFragment xDocFragNew = oClXMLdoc.CreateDocumentFragment();
            // Parsing the fragment throws XmlException if the generated text is not well-formed.
            xDocFragNew.InnerXml = sbWhereItemGroup.ToString();
            // The group is appended as the root's last child, so a column that was rewritten moves
            // to the end of the criteria.
            oClXMLdoc.DocumentElement.AppendChild(xDocFragNew);

            //Return the new XML to the caller
            return oClXMLdoc.InnerXml;
        }//



        /// <summary>
        /// Fills the operator and value pairs through ref parameters, based on the UI token. Date
        /// tokens such as "[TODAY]" pass through unchanged with operator Custom, leaving their
        /// meaning to whatever reads the criteria XML. An unmatched token leaves all four refs as
        /// the caller passed them.
        /// </summary>
        private static void GetSpecialFilterOperatorAndCompareValue(string UICompareValue, ref string sCompareValue, ref string sCompareValue2, ref string sCompareOperator, ref string sCompareOperator2)
        {

            switch (UICompareValue)
            {
                case "[YESTERDAY]":
                case "[LAST WEEK]":
                case "[THIS WEEK]":
                case "[NEXT WEEK]":
                case "[TODAY]":
                case "[TOMORROW]":
                case "[LASTYEAR]":
                case "[THISYEAR]":
                case "[LAST MONTH]":
                case "[THIS MONTH]":
                case "[NEXT MONTH]":
                case "[14DAYWINDOW]":
                case "[PAST]":
                case "[FUTURE]":
                case "[INTHELAST3MONTHS]":
                case "[INTHELAST6MONTHS]":
                case "[INTHELASTYEAR]":
                    sCompareValue = UICompareValue;
                    sCompareOperator = "Custom";
                    sCompareValue2 = "";
                    sCompareOperator2 = "";
                    break;
                // Upper bounds carry a "z" suffix so that longer values starting with the bound
                // still fall inside under ordinal string order. Example: "Hello" <= "Hz" holds,
                // while "Hello" <= "H" would not.
                case "AH":
                    sCompareOperator = "LessThanOrEqualTo";
                    sCompareValue = "Hz";
                    sCompareOperator2 = "";
                    sCompareValue2 = "";
                    break;
                // Two bounds: GreaterThanOrEqualTo "I" and LessThanOrEqualTo "Pz", written as two
                // WHEREITEMs.
                case "IP":
                    sCompareOperator = "GreaterThanOrEqualTo";
                    sCompareValue = "I";
                    sCompareOperator2 = "LessThanOrEqualTo";
                    sCompareValue2 = "Pz";
                    break;
                // A lower bound only, so "QZ" writes a single WHEREITEM.
                case "QZ":
                    sCompareOperator = "GreaterThanOrEqualTo";
                    sCompareValue = "Q";
                    sCompareOperator2 = "";
                    sCompareValue2 = "";
                    break;
                // The digit ranges follow the same pattern as the letter ranges, with a "z" on the
                // upper bound.
                case "03":
                    sCompareOperator = "LessThanOrEqualTo";
                    sCompareValue = "3z";
                    sCompareOperator2 = "";
                    sCompareValue2 = "";
                    break;
                case "46":
                    sCompareOperator = "GreaterThanOrEqualTo";
                    sCompareValue = "4";
                    sCompareOperator2 = "LessThanOrEqualTo";
                    sCompareValue2 = "6z";
                    break;
                case "79":
                    sCompareOperator = "GreaterThanOrEqualTo";
                    sCompareValue = "7";
                    sCompareOperator2 = "LessThanOrEqualTo";
                    sCompareValue2 = "9z";
                    break;
                // The sign tests compare with "0" and need no second item.
                case "<0":
                    sCompareOperator = "LessThan";
                    sCompareValue = "0";
                    sCompareOperator2 = "";
                    sCompareValue2 = "";
                    break;
                case "=0":
                    sCompareOperator = "Equals";
                    sCompareValue = "0";
                    sCompareOperator2 = "";
                    sCompareValue2 = "";
                    break;
                case ">0":
                    sCompareOperator = "GreaterThan";
                    sCompareValue = "0";
                    sCompareOperator2 = "";
                    sCompareValue2 = "";
                    break;
            }
        }

        /// <summary>
        /// Utility to safely extract the SQL column name attribute from a class property
        /// </summary>
        /// <param name="columnname"></param>
        /// <param name="attr"></param>
        /// <returns></returns>
        public static string xGetSqlColumnNameAttribute(string columnname, SqlColumnNameAttribute attr)
        {
            // Returns "grid" for names that contain "_Label_Custom" but not "Customer". Example:
            // "LT_Client_Label_Custom1" gives "grid", while "LT_Client_Label_Customer" falls
            // through to the attribute. A null attribute gives "", and a null columnname throws.
            if (columnname.IndexOf("_Label_Custom") != -1 && columnname.IndexOf("Customer") == -1)
            {
                return "grid";
            }

            if (attr == null)
            {
                return "";
            }

            return attr.SqlColumnName;
        } //



        /// <summary>
        /// Applies the same rules as xGetSqlColumnNameAttribute but returns the attribute's
        /// value-column name.
        /// </summary>
        public static string xGetSqlValueColumnNameAttribute(string columnname, SqlColumnNameAttribute attr)
        {
            if (columnname.IndexOf("_Label_Custom") != -1 && columnname.IndexOf("Customer") == -1)
            {
                return "grid";
            }

            if (attr == null)
            {
                return "";
            }

            return attr.SqlValueColumnName;
        } //
        #endregion
    }//eoc
}
