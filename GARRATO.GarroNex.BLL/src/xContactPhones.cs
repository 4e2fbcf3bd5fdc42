using System;
using System.Collections;
using System.Data;
using System.Security;
using CSLA;
using CSLA.Data;
using GARRATO.Data;



namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// This type supports the GarroNex infrastructure and is not intended to be used in your code
    /// </summary>
    [Serializable()]
    public class xContactPhones : BusinessCollectionBase
    {
        #region "Declarations"


        #endregion //"Declarations"
        #region "Constructor"
        private xContactPhones()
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
        public xContactPhone this[int Item]
        {
            get
            { return (xContactPhone)List[Item]; }
        }

        /// <summary>
        /// Finds and returns an item in the collection with a matching ID
        /// </summary>
        /// <param name="ContactPhoneID">The ID of the xContactPhone to return</param>
        /// <remarks></remarks>
        public xContactPhone this[string ContactPhoneID]
        {
            get
            {
                Guid tGuid = new Guid(ContactPhoneID);
                foreach (xContactPhone item in this.List)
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
        /// <param name="ContactPhoneGUID">The ID of the xContactPhone to return</param>
        /// <remarks></remarks>
        public xContactPhone this[Guid ContactPhoneGUID]
        {
            get
            {
                foreach (xContactPhone item in this.List)
                {
                    if (item.ID == ContactPhoneGUID)
                    {
                        return item;
                    }
                }
                return null;
            }
        }

        public xContactPhone this[ContactPhoneTypes ptype]
        {
            get
            {
                //get default phone, if not found then just find first phone that matches
                //O.K. if none found!
                xContactPhone pdef = this.GetDefaultPhone();
                if (pdef != null && pdef.ContactPhoneType == ptype)
                {
                    return pdef;
                }
                else
                {
                    foreach (xContactPhone item in this.List)
                    {
                        if (item.ContactPhoneType == ptype)
                        {
                            return item;
                        }
                    }
                }
                return null;

            }
        }

        public void Remove(xContactPhone obj)
        {
            this.List.Remove(obj);
            EnsureThereIsADefaultPhone();
        }

        public void Remove(string ContactPhoneID)
        {
            Guid tGuid = new Guid(ContactPhoneID);
            this.Remove(tGuid);
        }

        public void Remove(Guid ContactPhoneID)
        {
            xContactPhone delItem = null;
            foreach (xContactPhone item in this.List)
            {
                if (item.ID == ContactPhoneID)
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
        internal xContactPhone Add(xContact obj)
        {
            xContactPhone itm = xContactPhone.NewItem(obj);
            this.List.Add(itm);
            EnsureThereIsADefaultPhone();
            return itm;
        }



        public void SetPhoneDefault(Guid ContactPhoneID)
        { //EnsureThereIsADefaultPhone() will take care of cleanup if this was called wrongly
            foreach (xContactPhone obj in this.List)
            {
                if (obj.ID == ContactPhoneID)
                {
                    //set to default
                    obj.internalPhoneDefault = true;
                }
                else
                {
                    //no longer default if was
                    obj.internalPhoneDefault = false;
                }
            }//eo foreach
        }//eom


        /// <summary>
        /// Find the default phone and returns it
        /// </summary>
        /// <returns></returns>
        public xContactPhone GetDefaultPhone()
        {
            foreach (xContactPhone obj in this.List)
            {
                if (obj.PhoneDefault)
                {
                    return obj;
                }
            }
            return null;
        }

        public string GetFax()
        {
            foreach (xContactPhone obj in this.List)
            {
                if (obj.ContactPhoneType == ContactPhoneTypes.Fax)
                {
                    return obj.NumberOnlyFullPhoneRecord;
                }
            }
            return "";
        }//eof

        public string GetAltPhone()
        {
            foreach (xContactPhone obj in this.List)
            {
                if (!obj.PhoneDefault && obj.ContactPhoneType != ContactPhoneTypes.Fax)
                {
                    return obj.NumberOnlyFullPhoneRecord;
                }
            }
            return "";
        }//eof


        private void EnsureThereIsADefaultPhone()
        {//if the list is not empty and there's no default then default it to the first
            if (this.List.Count == 0)
                return;
            if (this.List.Count == 1)
            {
                ((xContactPhone)this.List[0]).internalPhoneDefault = true;
                return;
            }
            else
            {
                foreach (xContactPhone obj in this.List)
                {
                    if (obj.PhoneDefault)
                    {
                        return;
                    }
                }
            }
            ((xContactPhone)this.List[0]).internalPhoneDefault = true;
        }//eom




        public bool Contains(xContactPhone obj)
        {

            foreach (xContactPhone tObj in this.List)
            {
                if (tObj.Equals(obj))
                {
                    return true;
                }
            }
            return false;

        }

        public bool Contains(string ContactPhoneID)
        {
            Guid tGuid = new Guid(ContactPhoneID);
            foreach (xContactPhone tObj in this.List)
            {
                if (tObj.ID == tGuid)
                {
                    return true;
                }
            }
            return false;
        }

        public bool ContainsDeleted(xContactPhone obj)
        {

            foreach (xContactPhone tObj in this.deletedList)
            {
                if (tObj.Equals(obj))
                {
                    return true;
                }
            }
            return false;

        }

        public bool ContainsDeleted(string ContactPhoneID)
        {
            Guid tGuid = new Guid(ContactPhoneID);
            foreach (xContactPhone tObj in this.deletedList)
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
        /// Factory method. Loads a <see cref="xContactPhones"/> collection with new items. These items
        /// are not initialized.
        /// </summary>
        internal static xContactPhones NewItems()
        {
            xContactPhones tmp = new xContactPhones();
            return tmp;
        }

        /// <summary>
        /// Factory method. Loads a <see cref="xContactPhones"/> collection.
        /// </summary>
        internal static xContactPhones GetItems(xContact obj)
        {
            xContactPhones tmp = new xContactPhones();
            tmp.Fetch(obj);
            return tmp;
        }
        #endregion //"Factory methods"
        #region "Data Access functions"

        private void Fetch(xContact obj)
        {
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aContactPhone.* FROM aContactPhone WHERE aContactID=@ID", obj.ID);
                while (dr.Read())
                {
                    List.Add(xContactPhone.GetItem(dr, obj.RootObjectType));
                }
            }//eotry
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }//eoif
            }//eo finally
        }//eof

        internal void Update(xContact obj, IDbTransaction tr)
        {
            //delete clean-up
            foreach (xContactPhone tmp in this.deletedList)
            {
                tmp.Update(obj, tr);
            }
            this.deletedList.Clear();


            /* 
             There must always be a default phone even when the record is deleted since an error would be thrown without it. At the same time in client/server
             there cannot be a delete that doesn't have a default both in the contactphone BO and here in the collection since it interferes with the default assignment
             therefore deleteing the default phone only happens when the contact is deleted and at that time there's nothing we need to do about assigning a new default phone as would
             otherwise be required. But for all other reasons this piece of code is here to ensure that there's a default phone after the current set are saved.
             */
            EnsureThereIsADefaultPhone();




            foreach (xContactPhone tmp in List)
            {
                tmp.Update(obj, tr);
            }

        }

        internal static void DeleteItems(Guid ContactID, IDbTransaction transaction)
        {
            //Used when parent object will delete
            //do a mass delete from the table if there are any dependent items
            //write delete command and Execute without any objects
            //The object will be deleted by the caller and this will be part of the same transaction so that is taken care of.
            // 
            ArrayList a = new ArrayList();
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID FROM aContactPhone WHERE aContactID=@ID", ContactID, transaction);
                while (dr.Read())
                {
                    a.Add(dr.GetGuid("aID"));
                }

                dr.Close();

                //delete keywords user saved for these items
                foreach (Guid id in a)
                {
                    DBUtil.RemoveKeywords(transaction, RootObjectTypes.ContactPhone, id);
                }
            }//outer try
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }//eoif
            }//outer finally

            DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aContactPhone WHERE aContactID=@ID;");
            deleteCommand.AddInParameter("@ID", DbType.Guid, ContactID);
            DBUtil.DB.ExecuteNonQuery(deleteCommand, transaction);

        }
        #endregion //"Data Access functions"
        #region "Web services support functions"

        #endregion

    }
}
