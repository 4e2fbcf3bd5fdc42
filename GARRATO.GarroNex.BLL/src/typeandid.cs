using System;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// General type and ID combination used for holding various object references in various places
    /// </summary>
    [Serializable()]
    public class TypeAndID
    {
        /// <summary>
        /// Holds the ID part of this object
        /// </summary>
        private System.Guid mID;
        /// <summary>
        /// Holds the object type for this object
        /// </summary>
        private RootObjectTypes mRootObjectType;


        /// <summary>
        /// Create and initialize regardless of rules allowing use of the class in GUI programs as well as BLL
        /// </summary>
        public TypeAndID(RootObjectTypes RootObjectType, System.Guid ID)
        {
            mID = ID;
            mRootObjectType = RootObjectType;
        }

        public TypeAndID(RootObjectTypes RootObjectType, string sID)
        {
            mID = new Guid(sID);
            mRootObjectType = RootObjectType;
        }
        /// <summary>
        /// Get the ID of this object
        /// </summary>
        public System.Guid ID
        {
            get { return mID; }
        }

        /// <summary>
        /// Get the type of this object
        /// </summary>
        /// <example>TypeAndID t=new TypeAndID();t.RootObjectType==RootObjectTypes.Customer</example>
        public RootObjectTypes RootObjectType
        {
            get { return mRootObjectType; }
        }

        /// <summary>
        /// Returns true if suppled TypeAndID is equal to this objects values
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public bool Equals(TypeAndID obj)
        {
            return mID == obj.mID && mRootObjectType == obj.mRootObjectType;
        }

        /// <summary>
        /// Override to return serialized value of type and guid separated by comma
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            //used from TriggerPoint.PropertyType control to serialize to make it easier to pass 
            return ((int)mRootObjectType).ToString() + "," + mID.ToString();
        }

        public static TypeAndID Parse(string strTIDObject)
        {
            if (string.IsNullOrEmpty(strTIDObject))
            {
                return null;
            }
            if (!strTIDObject.Contains(","))
            {
                return null;
            }
            string[] sParams = strTIDObject.Split(new char[] { ',' });
            if (sParams.GetLength(0) != 2 || string.IsNullOrEmpty(sParams[0]) ||
               string.IsNullOrEmpty(sParams[1]))
            {
                return null;
            }
            int x = 0;
            System.Guid g = System.Guid.Empty;
            if (!Int32.TryParse(sParams[0], out x))
            {
                return null;
            }
            g = new Guid(sParams[1]);
            return new TypeAndID((RootObjectTypes)x, g);
        }

        /// <summary>
        /// Generates hyperlink string in this format: GarroNex:RootObjectType,GUID
        /// </summary>
        /// <returns></returns>
        //Returns in format RootObjectType,GUID  e.g. for Customer.ID, RootObjectType.Customer.  1,sjdkffksj4498sjdfkj
        public string ToAyaURL()
        {
            return "GarroNex:" + ((int)mRootObjectType).ToString() + "," + mID.ToString();
        }


        /// <summary>
        /// Generates an anchor tag for this item with GarroNex url type reference and display as text of the item name
        /// </summary>
        /// <returns></returns>
        //Returns in format RootObjectType,GUID  e.g. for Customer.ID, RootObjectType.Customer.  1,sjdkffksj4498sjdfkj
        public string ToAyaURLHyperlink()
        {
            return "<a href=\"GarroNex:" + ((int)mRootObjectType).ToString() + "," + mID.ToString() + "\">" + System.Security.SecurityElement.Escape(NameFetcher.GetItem(this).ToString()) + "</a>";
        }


        //This is made for use as a query parameter in an aspx so i can pass a ref to an garronex object e.g. aspx?tid=

        /// <summary>
        /// Generate a string that can be passed in a query parameter to an aspx or similar
        /// </summary>
        /// <returns></returns>
        public string ToAyaURLQueryParameter()
        {
            return "?tid=" + ((int)mRootObjectType).ToString() + "," + mID.ToString();
        }





        /// <summary>
        /// Retrieve empty flag to see if this is a blank object type (no record type and no ID)
        /// </summary>
        public bool IsEmpty
        {
            get { return RootObjectType == RootObjectTypes.Nothing; }
        }


        /// <summary>
        /// Generate a string usable as a query parameter from a TID
        /// </summary>
        /// <returns></returns>
        public static string ToAyaURLQueryParameter(RootObjectTypes RootObjectType, System.Guid ID)
        {
            return "?tid=" + ((int)RootObjectType).ToString() + "," + ID.ToString();
        }



        /// <summary>
        /// Parse a returned ayaurl safely to a TID or null
        /// </summary>
        /// <param name="strTid"></param>
        /// <returns></returns>
        public static TypeAndID ParseAyaURLQueryParameter(string strTid)
        {
            if (!AyaBizUtils.rxURLAyaTypeAndID.IsMatch(strTid))
            {
                return null;
            }

            System.Text.RegularExpressions.Match r = AyaBizUtils.rxURLAyaTypeAndID.Match(strTid);

            if (r == null)
            {
                return null;
            }
            int x = 0;
            System.Guid g = System.Guid.Empty;
            if (!Int32.TryParse(r.Groups["rootobject"].Value, out x))
            {
                return null;
            }
            g = new Guid(r.Groups["guid"].Value);
            return new TypeAndID((RootObjectTypes)x, g);
        }


        /// <summary>
        /// Retrieve a TID from a serialized format
        /// </summary>
        /// <param name="strTIDObject">text to parse</param>
        /// <returns></returns>
        public static TypeAndID ParseAyaURL(string strTIDObject)
        {
            if (string.IsNullOrEmpty(strTIDObject))
            {
                return null;
            }
            if (!strTIDObject.Contains(","))
            {
                return null;
            }

            //Example: GarroNex:37,d12b3066-e216-4973-b346-08361686e21a

            strTIDObject = strTIDObject.ToLowerInvariant();
            strTIDObject = strTIDObject.Replace("garronex:", "");

            string[] sParams = strTIDObject.Split(new char[] { ',' });
            if (sParams.GetLength(0) != 2 || string.IsNullOrEmpty(sParams[0]) ||
               string.IsNullOrEmpty(sParams[1]))
            {
                return null;
            }
            int x = 0;
            System.Guid g = System.Guid.Empty;
            if (!Int32.TryParse(sParams[0], out x))
            {
                return null;
            }
            g = new Guid(sParams[1]);
            return new TypeAndID((RootObjectTypes)x, g);
        }




        /// <summary>
        /// Retrieve a TID for no record type and no ID
        /// </summary>
        public static TypeAndID Empty
        {
            get { return new TypeAndID(RootObjectTypes.Nothing, System.Guid.Empty); }
        }


    }
}
