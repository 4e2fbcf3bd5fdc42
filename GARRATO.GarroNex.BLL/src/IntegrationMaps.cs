/*
 * A child collection of IntegrationMap items that belong to one Integration, each linking a root
 * object ID and type to a foreign ID. It is created empty through NewItems or filled row by row
 * from a SafeDataReader through GetItems. Callers look items up by position, by foreign ID and
 * type, or by root object ID, and remove them by item or by ID. Update then saves the removed
 * items before the current ones, inside the caller's transaction.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class IntegrationMaps : CSLA.BusinessCollectionBase
    {
        /// <summary>
        /// Private, so instances come only from NewItems or GetItems; MarkAsChild means the
        /// collection is saved through its parent's Update call rather than on its own.
        /// </summary>
        private IntegrationMaps() : base()
        {
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public IntegrationMap this[int Item]
        {
            get
            {
                return (IntegrationMap)List[Item];
            }
        }


        /// <summary>
        /// Returns the first match in list order, or null when none matches; both the foreign ID
        /// and the type must be equal.
        /// </summary>
        public IntegrationMap this[string ForeignID, RootObjectTypes ObjectType]
        {
            get
            {
                foreach (IntegrationMap ti in List)
                {
                    if (ti.ForeignID == ForeignID && ti.RootObjectType == ObjectType)
                        return ti;
                }
                return null;
            }
        }

        /// <summary>
        /// Looks up by RootObjectID, not by the map's own ID; returns the first match or null.
        /// </summary>
        public IntegrationMap this[Guid ObjectID]
        {
            get
            {
                foreach (IntegrationMap ti in List)
                {
                    if (ti.RootObjectID == ObjectID)
                        return ti;
                }
                return null;
            }
        }

        public void Remove(IntegrationMap obj)
        {
            List.Remove(obj);
        }

        /// <summary>
        /// new Guid throws FormatException when the string is not a valid Guid, so a malformed ID
        /// fails here rather than being ignored.
        /// </summary>
        public void Remove(string IntegrationMapID)
        {
            Guid gID = new Guid(IntegrationMapID);
            Remove(gID);
        }

        /// <summary>
        /// An unknown ID is ignored silently: objFound stays null and nothing is removed.
        /// </summary>
        public void Remove(Guid IntegrationMapID)
        {
            IntegrationMap objFound = null;
            foreach (IntegrationMap b in List)
            {
                if (b.ID == IntegrationMapID)
                {
                    objFound = b;
                    break;
                }
            }
            if (objFound != null)
                Remove(objFound);
        }

        public IntegrationMap Add(Integration obj)
        {
            var v = IntegrationMap.NewItem(obj);
            List.Add(v);
            return v;
        }

        /// <summary>
        /// Returns an empty string when no item has this root object ID, so callers cannot tell
        /// that case apart from a stored empty foreign ID.
        /// </summary>
        public string GetForeignID(Guid objectID)
        {
            foreach (IntegrationMap ti in List)
            {
                if (ti.RootObjectID == objectID)
                    return ti.ForeignID;
            }
            return "";
        }

        /// <summary>
        /// Entries are joined with no separator; an empty result means no item reported broken
        /// rules.
        /// </summary>
        public string GetBrokenRules()
        {
            StringBuilder sb = new StringBuilder();
            foreach (IntegrationMap ti in List)
            {
                if (ti.BrokenRulesText != "")
                    sb.Append(ti.Name + ": " + ti.BrokenRulesText);
            }
            return sb.ToString();
        }

        public bool Contains(Guid RootObjectID)
        {
            foreach (IntegrationMap ti in List)
            {
                if (ti.RootObjectID == RootObjectID)
                    return true;
            }
            return false;
        }

        public bool Contains(string ForeignID, RootObjectTypes RootObjectType)
        {
            foreach (IntegrationMap ti in List)
            {
                if (ti.ForeignID == ForeignID && ti.RootObjectType == RootObjectType)
                    return true;
            }
            return false;
        }
        public bool ContainsType(RootObjectTypes RootObjectType)
        {
            foreach (IntegrationMap ti in List)
            {
                if (ti.RootObjectType == RootObjectType)
                    return true;
            }
            return false;
        }

        #region workhorse methods

        internal static IntegrationMaps NewItems()
        {
            return new IntegrationMaps();
        }

        internal static IntegrationMaps GetItems(SafeDataReader dr)
        {
            IntegrationMaps col = new IntegrationMaps();
            col.Fetch(dr);
            return col;
        }

        private void Fetch(SafeDataReader dr)
        {
            while (dr.Read())
            {
                List.Add(IntegrationMap.GetItem(dr));
            }
        }

        /// <summary>
        /// Deleted items are processed first and deletedList is then cleared, so the same deletions
        /// are not sent again on a later Update; the remaining items are saved after that, all on
        /// the shared transaction tr.
        /// </summary>
        internal void Update(Integration obj, System.Data.IDbTransaction tr)
        {
            //DELETE
            foreach (IntegrationMap emp in deletedList)
            {
                emp.Update(obj, tr);
            }
            deletedList.Clear();
            //ADD/UPDATE
            foreach (IntegrationMap it in List)
            {
                it.Update(obj, tr);
            }
        }
        #endregion//workorse methods
    }
}
