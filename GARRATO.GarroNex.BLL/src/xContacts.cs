using System;
using System.Text;
using System.Collections;
using System.Data;
using System.Security;
using CSLA;
using CSLA.Data;



namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// This type supports the GarroNex infrastructure and is not intended to be used in your code
    /// </summary>
    [Serializable()]
    public class xContacts : BusinessCollectionBase
    {

        #region "Declarations"


        #endregion //"Declarations"
        #region "Constructor"
        private xContacts()
        { // prevent direct creation
            /* workaround for possible .NET bug where it is not calling MarkAsChild in generated code so we do it here */
            MarkAsChild();
            this.AllowSort = false;

            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }
        #endregion //"Constructor"
        #region "Properties and Methods"
        internal xContact this[int Item]
        {
            get
            { return (xContact)List[Item]; }
        }

        /// <summary>
        /// Finds and returns an item in the collection with a matching ID
        /// </summary>
        /// <param name="ContactID">The ID of the xContact to return</param>
        /// <remarks></remarks>
        internal xContact this[string ContactID]
        {
            get
            {
                Guid tGuid = new Guid(ContactID);
                foreach (xContact item in this.List)
                {
                    if (item.ID == tGuid)
                    {
                        return item;
                    }
                }
                return null;
            }
        }


        /// <summary>
        /// Finds and returns an item in the collection with a matching ID
        /// </summary>
        /// <param name="ContactGUID">The ID of the xContact to return</param>
        /// <remarks></remarks>
        internal xContact this[Guid ContactGUID]
        {
            get
            {
                foreach (xContact item in this.List)
                {
                    if (item.ID == ContactGUID)
                    {
                        return item;
                    }
                }
                return null;
            }
        }

        internal void Remove(xContact obj)
        {
            this.List.Remove(obj);
            EnsureThereIsADefaultContact();
        }

        public void Remove(string ContactID)
        {
            Guid tGuid = new Guid(ContactID);
            this.Remove(tGuid);
        }

        public void Remove(Guid ContactID)
        {
            xContact delItem = null;
            foreach (xContact item in this.List)
            {
                if (item.ID == ContactID)
                {
                    delItem = item;
                    break;
                }
            }
            if (delItem != null) Remove(delItem);
        }



        /// <summary>
        /// Adds a new item to the collection. This is used by factory for setup and also by the client UI.
        /// </summary>
        /// <returns></returns>
        internal xContact Add(RootObjectTypes RootObjectType, Guid RootObjectID)
        {
            xContact itm = xContact.NewItem(RootObjectType, RootObjectID);
            this.List.Add(itm);
            EnsureThereIsADefaultContact();
            return itm;
        }




        private void EnsureThereIsADefaultContact()
        {//if the list is not empty and there's no default then default it to the first
            if (this.List.Count == 0)
                return;
            if (this.List.Count == 1)
            {
                ((xContact)this.List[0]).internalPrimaryContact = true;//only assign via internalWhateverPropertyName to avoid enabling OBject.Save()
                return;
            }
            else
            {
                foreach (xContact obj in this.List)
                {
                    if (obj.PrimaryContact)
                    {
                        return;
                    }
                }
            }
            ((xContact)this.List[0]).internalPrimaryContact = true;//only assign via internalWhateverPropertyName to avoid enabling OBject.Save()
        }//eom

        public bool GrandChildIsDirty()
        {  //child list

            foreach (xContact obj in this.List)
            {
                if (obj.Phones.IsDirty)
                    return true;

    
            }
            return false;
        }

        public bool GrandChildIsValid()
        {  //grand child list

            foreach (xContact obj in this.List)
            {
                if (!obj.Phones.IsValid)
                    return false;
             
            }

            return true;
        }


        public void SetPrimaryContact(Guid ContactID)
        { //EnsureThereIsADefaultContact() will take care of cleanup if this was called wrongly
            foreach (xContact obj in this.List)
            {
                if (obj.ID == ContactID)
                {
                    //set to default
                    obj.internalPrimaryContact = true;
                }
                else
                {
                    //no longer default if was
                    obj.internalPrimaryContact = false;
                }
            }//eo foreach
        }//eom


        /// <summary>
        /// Find the primary contact and returns it
        /// </summary>
        /// <returns></returns>
        internal xContact GetPrimaryContact()
        {
            foreach (xContact obj in this.List)
            {
                if (obj.PrimaryContact)
                {
                    return obj;
                }
            }
            return null;
        }

        public string GetPrimaryContactDefaultContactInfo()
        {
            xContact pobj = GetPrimaryContact();
            if (pobj == null)
                return "";
            StringBuilder sb = new StringBuilder();
            xContactPhone pp = pobj.Phones.GetDefaultPhone();
            if (pp != null)
            {
                sb.Append(AyaBizUtils.SS("", pp.FullPhoneRecord, "\r\n"));
                foreach (xContactPhone p in pobj.Phones)
                {
                    if (p != pp)
                    {
                        sb.Append(AyaBizUtils.SS("", p.FullPhoneRecord, "\r\n"));
                    }
                }
            }
            sb.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Contact.Label.EmailAddress") + ": ", pobj.EmailAddress, "\r\n"));
            return sb.ToString();
        }


        internal bool Contains(xContact obj)
        {

            foreach (xContact tObj in this.List)
            {
                if (tObj.Equals(obj))
                {
                    return true;
                }
            }
            return false;

        }

        public bool Contains(string ContactID)
        {
            Guid tGuid = new Guid(ContactID);
            foreach (xContact tObj in this.List)
            {
                if (tObj.ID == tGuid)
                {
                    return true;
                }
            }
            return false;
        }

        internal bool ContainsDeleted(xContact obj)
        {

            foreach (xContact tObj in this.deletedList)
            {
                if (tObj.Equals(obj))
                {
                    return true;
                }
            }
            return false;

        }

        public bool ContainsDeleted(string ContactID)
        {
            Guid tGuid = new Guid(ContactID);
            foreach (xContact tObj in this.deletedList)
            {
                if (tObj.ID == tGuid)
                {
                    return true;
                }
            }
            return false;
        }

        #endregion //"Methods"
        #region "Static Factory methods"
        /// <summary>
        /// Factory method. Loads a <see cref="xContacts"/> collection with new items. These items
        /// are not initialized.
        /// </summary>
        internal static xContacts NewItems()
        {
            xContacts tmp = new xContacts();
            return tmp;
        }

        /// <summary>
        /// Factory method. Loads a <see cref="xContacts"/> collection.
        /// </summary>
        internal static xContacts GetItems(SafeDataReader dr, RootObjectTypes RootObjectType)
        {
            xContacts tmp = new xContacts();
            tmp.Fetch(dr, RootObjectType);
            return tmp;
        }




        #endregion //"Factory methods"
        #region "Data Access functions"

        private void Fetch(SafeDataReader dr, RootObjectTypes RootObjectType)
        {
            while (dr.Read())
            {
                List.Add(xContact.GetItem(dr, RootObjectType));
            }//eoloop
        }//eof

        internal void Update(Guid RootObjectID, RootObjectTypes RootObjectType, IDbTransaction tr)
        {
            //delete clean-up
            foreach (xContact tmp in this.deletedList)
            {
                tmp.Update(RootObjectID, RootObjectType, tr);
            }
            this.deletedList.Clear();

            EnsureThereIsADefaultContact();

            foreach (xContact tmp in List)
            {
                tmp.Update(RootObjectID, RootObjectType, tr);
            }

        }

        internal static void DeleteItems(Guid RootObjectID, IDbTransaction transaction)
        {
            SafeDataReader dr = null;
            ArrayList a = new ArrayList();
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID FROM aContact WHERE aRootObjectID=@ID", RootObjectID, transaction);
                while (dr.Read())
                {
                    a.Add(dr.GetGuid("aID"));
                }//eoloop
                dr.Close();

                foreach (Guid id in a)
                {
                    xContact.DeleteItems(id, transaction);
                }
            }//try
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }//eoif
            }//finally


        }//eof

        #endregion //"Data Access functions"
        #region "Web services support functions"

        #endregion

    }
}
