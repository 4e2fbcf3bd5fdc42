/*
 * Holds the rate links of one Contract as an editable child collection of ContractRate objects.
 * NewItems starts an empty collection, GetItems turns each remaining reader row into a
 * ContractRate through ContractRate.GetItem, and Add creates items through ContractRate.NewItem,
 * so those factories' rights checks apply to every load and add. Removed items wait in the
 * inherited deletedList until the parent calls Update, which deletes them and then inserts or
 * updates the current items inside the parent's transaction.
 */
using System;
using System.Data;
using System.Security;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// ContractRates (editable child list).<br/>
    /// Collection of <see cref="ContractRate"/> objects.
    /// </summary>
    /// <remarks>
    /// This collection is a child of the <see cref="Contract"/> object.
    /// </remarks>
    [Serializable()]
    public class ContractRates : BusinessCollectionBase
    {
        #region Collection/Factory

        private ContractRates()
        {
            //constructor
            MarkAsChild();
            // These are the capabilities the collection reports to data binding: sorting is off,
            // while find, edit, add and remove are allowed.
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public ContractRate this[Int32 Item]
        {
            get { return ((ContractRate)(List[Item])); }
        }

        public ContractRate this[String ContractRateID]
        {
            get
            {
                // The string must be a valid GUID, or new Guid throws FormatException. Returns
                // null when no item has that ID.
                Guid KeyID = new Guid(ContractRateID);
                foreach (ContractRate ContractItem in this)
                {
                    if (ContractItem.ID == KeyID)
                    {
                        return ContractItem;
                    }
                }
                return null;
            }
        }

        public void Remove(ContractRate obj)
        {

            this.List.Remove(obj);

        }
        public void Remove(String ContractRateID)
        {
            Guid KeyID = new Guid(ContractRateID);
            foreach (ContractRate ContractItem in this)
            {
                if (ContractItem.ID == KeyID)
                {
                    this.List.Remove(ContractItem);
                    // Stops at the first match, which also ends the enumeration over a list it has
                    // just changed.
                    break;
                }
            }
        }
        public void Remove(Guid ContractRateID)
        {
            foreach (ContractRate ContractItem in this)
            {
                if (ContractItem.ID == ContractRateID)
                {
                    this.List.Remove(ContractItem);
                    break;
                }
            }
        }
        public ContractRate Add(Contract obj)
        {
            // NewItem throws SecurityException when the user's ContractRate right is 2 or lower;
            // the new rate takes its ContractID from obj.ID.
            ContractRate item = ContractRate.NewItem(obj);
            //call public items so rules get run
            List.Add(item);
            return item;
        }

        public Boolean Contains(ContractRate obj)
        {
            foreach (ContractRate ContractItem in this)
            {
                if (ContractItem.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }
        public Boolean Contains(String ContractRateID)
        {
            Guid KeyID = new Guid(ContractRateID);
            foreach (ContractRate ContractItem in this)
            {
                if (ContractItem.ID == KeyID)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Searches items that were removed but not yet saved, using ContractRate.Equals, which
        /// compares IDs.
        /// </summary>
        public Boolean ContainsDeleted(ContractRate obj)
        {
            foreach (ContractRate ContractItem in this.deletedList)
            {
                if (ContractItem.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        public Boolean ContainsDeleted(string ContractRateID)
        {
            Guid KeyID = new Guid(ContractRateID);
            foreach (ContractRate ContractItem in this.deletedList)
            {
                if (ContractItem.ID == KeyID)
                {
                    return true;
                }
            }
            return false;
        }

        internal static ContractRates NewItems()
        {
            //should only be called from contractNew
            ContractRates temp = new ContractRates();
            return temp;
        }

        internal static ContractRates GetItems(SafeDataReader dr)
        {

            ContractRates temp = new ContractRates();
            temp.Fetch(dr);
            return temp;
        }

        #endregion

        #region Data Access

        // called to load data from the database
        private void Fetch(SafeDataReader dr)
        {
            // Reads the reader to its end and turns every row into a child, so the reader passed
            // in should hold only this contract's rate rows.
            while (dr.Read())
            {
                //have to do it through a static method of child since child constructor is private
                this.List.Add(ContractRate.GetItem(dr));
            }
        }

        internal void Update(Contract obj, IDbTransaction tr)
        {
            // update (thus deleting) any deleted child objects
            foreach (ContractRate item in deletedList)
            {
                // Each deleted item deletes its row if it was ever saved, then marks itself new.
                // Clearing the list afterwards keeps the same deletes from running on the next
                // save.
                item.Update(obj, tr);
            }
            // now that they are deleted, remove them from memory too
            deletedList.Clear();

            // add/update any current child objects
            foreach (ContractRate item in this)
            {
                // Items that are not dirty return at once; new ones are inserted and existing ones
                // updated, all on transaction tr.
                item.Update(obj, tr);
            }
        }
        #endregion
    }
}
