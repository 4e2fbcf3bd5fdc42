using System;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Security.Principal;
using System.Net.NetworkInformation;//MAC ADDRESS MAGIC (not sure why it wants System.Net.Networkinformation not System.NetworkInformation)


namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// GarroNex AssignedDocs via AssignedDoc business object list
    /// </summary>
    [Serializable()]
    public class AssignedDocs : BusinessCollectionBase
    {

        #region Business Methods
        //BizObjOnly:Start(GlobalMembers)
        private AssignedDocs()
        {
            MarkAsChild();

            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }


        //READ ONLY INDEXERS
        /// <summary>
        /// Return item at index specified
        /// </summary>
        public AssignedDoc this[int Item]
        {
            get
            {
                return (AssignedDoc)List[Item];
            }
        }//eoprop


        /// <summary>
        /// Return item with ID specified
        /// </summary>
        public AssignedDoc this[string AssignedDocID]
        {
            get
            {
                Guid tempid = new Guid(AssignedDocID);
                foreach (AssignedDoc item in List)
                {
                    if (item.ID == tempid)
                        return item;
                }

                return null;
            }
        }//eoprop

        //END READ ONLY INDEXERS


        /// <summary>
        /// Remove item
        /// </summary>
        public void Remove(AssignedDoc obj)
        {
            List.Remove(obj);
        }


        /// <summary>
        /// Remove item with specified AssignedDocID
        /// </summary>
        public void Remove(string AssignedDocID)
        {
            Guid tempid = new Guid(AssignedDocID);
            foreach (AssignedDoc item in List)
            {
                if (item.ID == tempid)
                {
                    List.Remove(item);
                    break;
                }
            }
        }


        /// <summary>
        /// Remove item with specified AssignedDocID
        /// </summary>
        public void Remove(Guid AssignedDocID)
        {
            foreach (AssignedDoc a in List)
            {
                if (a.ID == AssignedDocID)
                {
                    List.Remove(a);
                    break;
                }
            }
        }



        /// <summary>
        /// Add a new child item
        /// </summary>
        public AssignedDoc Add(RootObjectTypes type, System.Guid ID, RootObjectTypes ExactObjectType)
        {
            AssignedDoc item = AssignedDoc.NewItem(type, ExactObjectType);
            item.RootObjectID = ID;
            item.RootObjectType = type;
            List.Add(item);
            return item;
        }//eofunc


        public bool Contains(AssignedDoc obj)
        {
            foreach (AssignedDoc a in List)
            {
                if (a.Equals(obj))
                    return true;
            }
            return false;
        }

        public bool Contains(string AssignedDocID)
        {
            Guid tempid = new Guid(AssignedDocID);
            foreach (AssignedDoc item in List)
            {
                if (item.ID == tempid)
                    return true;
            }

            return false;
        }

        public bool ContainsDeleted(AssignedDoc obj)
        {
            foreach (AssignedDoc a in deletedList)
            {
                if (a.Equals(obj))
                    return true;
            }
            return false;
        }

        public bool ContainsDeleted(string AssignedDocID)
        {
            Guid tempid = new Guid(AssignedDocID);
            foreach (AssignedDoc item in deletedList)
            {
                if (item.ID == tempid)
                    return true;
            }

            return false;
        }


        //BizObjOnly:End(GlobalMembers)


        /// <summary>
        /// NewItems
        /// </summary>
        internal static AssignedDocs NewItems()
        {
            AssignedDocs temp = new AssignedDocs();

            //BizObjOnly:Start(NewList)

            //BizObjOnly:End(NewList)


            return temp;

        }//eofunc



        /// <summary>
        /// GetItems
        /// </summary>
        internal static AssignedDocs GetItems(SafeDataReader dr, RootObjectTypes type, RootObjectTypes ExactObjectType)
        {

            AssignedDocs temp = new AssignedDocs();
            temp.Fetch(dr, type, ExactObjectType);

            //BizObjOnly:Start(List)

            //BizObjOnly:End(List)


            return temp;

        }//eofunc


        

        private void Fetch(SafeDataReader dr, RootObjectTypes type, RootObjectTypes ExactObjectType)
        {

            while (dr.Read())
            {
                List.Add(AssignedDoc.GetItem(dr, type, ExactObjectType));
            }
        }//eofunc



        /// <summary>
        /// Save all objects in the collection
        /// </summary>
        internal void Update(IDbTransaction tr)
        {

            //first delete out the deleted items
            foreach (AssignedDoc d in deletedList)
                d.Update(tr);

            deletedList.Clear();

            //now do adds and updates
            foreach (AssignedDoc item in List)
            {
                item.Update(tr);
            }

        }//eofunc




        //BizObjOnly:Code//

        //BizObjOnly:Start(Non-Interface_List)

        //BizObjOnly:End(Non-Interface_List)


        #endregion//eoregion Business Methods
    }
}//eons
