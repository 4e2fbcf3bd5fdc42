/*
 * Holds the contacts that belong to one root object as a CSLA child collection, following the same
 * pattern as the phone collection one level up. Contacts come from NewItems, or from GetItems,
 * which reads an open reader supplied by the caller. A contact is kept flagged as primary by
 * calling EnsureThereIsADefaultContact after Add and Remove and before saving. Update writes
 * removed contacts first and then the rest inside the caller's transaction. The GrandChild methods
 * let the owner see dirty or invalid phones on any contact.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Security;
using CSLA;
using CSLA.Core;
using CSLA.Data;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
	#region Contacts Collection
	[Serializable]
	public class Contacts : BusinessCollectionBase
	{
        #region Item property
        public Contact this[int Item]
		{
			get 
			{
				return (Contact) List[Item];
			}
		}
        #endregion

        #region Constructor
		/// <summary>
		/// Private, so instances come only from NewItems or GetItems.
		/// </summary>
		private Contacts()
		{
			// prevent direct creation
			MarkAsChild();
			AllowSort = false;
			AllowFind = true;
			AllowEdit = true;
			AllowNew = true;
            AllowRemove = true;
		}
		#endregion
		#region Item by side note shortcuts


		/// <summary>
		/// A malformed string throws while the Guid is parsed. An unknown ID returns null.
		/// </summary>
		public Contact this[string ContactID]
		{
			get
			{

				Guid _ID = new Guid(ContactID);
				foreach (Contact currObj in List)
				{
					if (currObj.ID == _ID) return currObj;
				}
				return null;
			}
		}
		public Contact this[Guid ContactGUID]
		{
			get
			{
				foreach (Contact currObj in List)
				{
					if (currObj.ID == ContactGUID) return currObj;
				}
				return null;
			}
		}
		#endregion


		#region Remove
		/// <summary>
		/// If the removed contact was primary and others remain, the first remaining one becomes
		/// primary.
		/// </summary>
		public void Remove(Contact obj)
		{
			List.Remove(obj);
            this.EnsureThereIsADefaultContact();
		}

		public void Remove(string ContactID)
		{
			Guid _ID = new Guid(ContactID);
			Remove(_ID);
		}

		public void Remove(Guid ContactID)
		{
			Contact _CurrObj = null;
			foreach (Contact currObj in List)
			{
				if (currObj.ID == ContactID)
				{
					_CurrObj = currObj;
					break;
				}
			}
			if (_CurrObj != null) Remove(_CurrObj);
		}
		#endregion

        #region Add

        /// <summary>
        /// Contact.NewItem builds the contact for the given root object. The first contact added
        /// becomes primary; later ones leave it alone.
        /// </summary>
        public Contact Add(RootObjectTypes RootObjectType, Guid RootObjectID)
        {
            Contact newItem = Contact.NewItem(RootObjectType, RootObjectID);
            List.Add(newItem);
            this.EnsureThereIsADefaultContact();
            return newItem;
        }

        #endregion

        #region PrimaryContact stuff

        /// <summary>
        /// Sets a primary only when none exists. It never clears flags, so any extra primaries stay
        /// in place.
        /// </summary>
        private void EnsureThereIsADefaultContact()
        {
            //no Contacts no action
            //so we always have a default Contact
            if (List.Count == 0) return;
            //set a single one
            if (List.Count == 1)
            {
                ((Contact)List[0]).internalPrimaryContact = true;
                return;
            }
            //multiple Contacts: keep an existing default if there is one
            foreach (Contact Item in List)
            {
                if (Item.PrimaryContact == true) return;
            }
            //if we got here then it seems it doesn't exists so set first Contact to be default
            ((Contact)List[0]).internalPrimaryContact = true;
        }



        #endregion

        #region ChildIsDirty & ChildIsValid

        /// <summary>
        /// Checks only each contact's phone collection, not the contact itself. One dirty phone
        /// collection is enough to return true.
        /// </summary>
        public bool GrandChildIsDirty()
        {
            foreach (Contact Item in List)
            {
                if (Item.Phones.IsDirty == true) return true;
            }
            return false;
        }

        /// <summary>
        /// Returns false at the first contact whose phones are invalid. An empty list counts as
        /// valid.
        /// </summary>
        public bool GrandChildIsValid()
        {
            foreach (Contact Item in List)
            {
                if (Item.Phones.IsValid == false) return false;
            }
            return true;
        }
        #endregion

        #region Primary Contact Status

        /// <summary>
        /// Flags the matching contact and clears the others. An unknown ID leaves none primary
        /// until the next call to EnsureThereIsADefaultContact.
        /// </summary>
        public void SetPrimaryContact(Guid ContactID)
        {
            foreach (Contact Item in List)
            {
                if (Item.ID == ContactID) Item.internalPrimaryContact = true;
                else Item.internalPrimaryContact = false;
            }
        }

        public Contact GetPrimaryContact()
        {
            foreach (Contact Item in List)
            {
                if (Item.PrimaryContact == true) return Item;
            }
            return null;
        }

        /// <summary>
        /// Builds a multi-line summary for the primary contact: the default phone first, then the
        /// other phones in list order, then the email line, each passed to AyaBizUtils.SS with a
        /// line-break suffix. If the contact has no default phone, no phones are listed at all.
        /// Returns an empty string when there is no primary contact.
        /// </summary>
        public string GetPrimaryContactDefaultContactInfo()
        {
            Contact primaryContact = this.GetPrimaryContact();
            if (primaryContact == null) return "";
            StringBuilder tmpContactString = new StringBuilder();
            ContactPhone defPhone = primaryContact.Phones.GetDefaultPhone();

            if (defPhone != null)
            {
                tmpContactString.Append(AyaBizUtils.SS("", defPhone.FullPhoneRecord, "\r\n"));
                foreach (ContactPhone Item in primaryContact.Phones)
                {
                    // This is a reference comparison, since ContactPhone defines no == operator.
                    // It skips the default phone that was already written.
                    if (Item != defPhone)
                        tmpContactString.Append(AyaBizUtils.SS("", Item.FullPhoneRecord, "\r\n"));
                }
            }
            //Email on seperate line                
            tmpContactString.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Contact.Label.EmailAddress") + ": ", primaryContact.EmailAddress, "\r\n"));

            return tmpContactString.ToString();
        }

        #endregion




        #region Contains
        public bool Contains(Contact obj)
		{
			foreach (Contact item in List)
			{
				if (item.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}


		public bool Contains(string ContactID)
		{
			Guid _ID = new Guid(ContactID);
			foreach (Contact item in List)
			{
				if (item.ID == _ID)
				{
					return true;
				}
			}
			return false;
		}


		public bool ContainsDeleted(Contact obj)
		{
			foreach (Contact item in deletedList)
			{
				if (item.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}

		public bool ContainsDeleted(string ContactID)
		{
			Guid _ID = new Guid(ContactID);
			foreach (Contact item in deletedList)
			{
				if (item.ID == _ID)
				{
					return true;
				}
			}
			return false;
		}

        #endregion

        #region NewItems, GetItems
        internal static Contacts NewItems()
        {
            return new Contacts();
        }

        internal static Contacts GetItems(SafeDataReader dr, RootObjectTypes RootObjectType)
        {
            Contacts t = new Contacts();
            t.Fetch(dr, RootObjectType);
            return t;
        }

        /// <summary>
        /// Reads the caller's reader until it runs out of rows. The caller opens and closes the
        /// reader.
        /// </summary>
        private void Fetch(SafeDataReader dr, RootObjectTypes RootObjectType)
        {
            while (dr.Read())
            {
                List.Add(Contact.GetItem(dr, RootObjectType));
            }

        }
        #endregion


        #region Update
        /// <summary>
        /// Removed contacts are written first, then the primary is re-checked, then the remaining
        /// contacts are saved with the owner's ID and type.
        /// </summary>
        internal void Update(Guid RootObjectID, RootObjectTypes RootObjectType, System.Data.IDbTransaction tr)
        {
            #region delete
            foreach (Contact child in deletedList)
                child.Update(RootObjectID, RootObjectType, tr);

            deletedList.Clear();
            #endregion

            this.EnsureThereIsADefaultContact();

            foreach (Contact child in List)
            {
                child.Update(RootObjectID, RootObjectType, tr);
            }
        }
        #endregion

        #region DeleteItems
        /// <summary>
        /// The IDs are read and the reader closed before each contact is removed through
        /// Contact.DeleteItems on the same transaction.
        /// </summary>
        internal static void DeleteItems(Guid RootObjectID, System.Data.IDbTransaction transaction)
        {
            SafeDataReader dr = null;
            ArrayList uids = new ArrayList();
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID FROM aContact WHERE aRootObjectID=@ID", RootObjectID, transaction);
                while (dr.Read())
                {
                    uids.Add(dr.GetGuid("aID"));
                }
                dr.Close();
                foreach (Guid id in uids)
                {
                    Contact.DeleteItems(id, transaction);
                }
            }
            finally
            {

                if (dr != null) dr.Close();
            }
        }
        #endregion
    }
	#endregion

}
