using System;
using System.Security;
using System.Data;          //needed for IDbConnection and T-SQL related
using System.Collections;   //needed for ArrayList
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Collection of UserSkillAssigned objects.
    /// </summary>
    [Serializable()]
    public class UserSkillAssignments : BusinessCollectionBase //must be public per Microsoft
    {
        #region Constructor

        //private to force use of factory methods
        private UserSkillAssignments()
        {
            MarkAsChild();          //required due to BusinessBase
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        #endregion //Constructor

        #region Properties

        //The following properties are optimized for use with ADO.NET binding

        //Typed Item
        public UserSkillAssigned this[int Item]
        {
            get { return (UserSkillAssigned)List[Item]; }
        }

        #endregion

        #region Public Methods


        #region Lookup

        //to return a specific item from the collection if needed
        //This looks up the item through an iteration, it's fast enough
        //since there should never be more than a small number, otherwise
        //it should be looking up through a dictionary for improving large collections
        public UserSkillAssigned this[string UserSkillAssignedID]
        {
            get
            {
                Guid lookingFor = new Guid(UserSkillAssignedID);
                foreach (UserSkillAssigned obj in List)
                    if (obj.ID == lookingFor)
                        return obj;
                return null;
            }
        }

        #endregion

        #region Remove



        //Remove a specific item from the collection
        public void Remove(UserSkillAssigned obj)
        {
            List.Remove(obj);
        }


        public void Remove(string UserSkillAssignedID)
        {
            Guid lookingFor = new Guid(UserSkillAssignedID);
            foreach (UserSkillAssigned obj in List)
            {
                if (obj.ID == lookingFor)
                {
                    List.Remove(obj);
                    break;
                }
            }
        }

        public void Remove(Guid UserSkillAssignedID)
        {
            foreach (UserSkillAssigned obj in List)
            {
                if (obj.ID == UserSkillAssignedID)
                {
                    List.Remove(obj);
                    break;
                }
            }
        }
        #endregion //Remove

        #region Add

        //Add a new UserSkillAssigned
        public UserSkillAssigned Add(User obj)
        {
            UserSkillAssigned o = UserSkillAssigned.NewItem(obj);
            this.List.Add(o);
            return o;
        }

        #endregion //Add

        #region Contains

        //Return true if the list contains this UserSkillAssigned
        public bool Contains(UserSkillAssigned obj)
        {
            foreach (UserSkillAssigned sni in List)
            {
                if (sni.Equals(obj))
                    return true;
            }

            return false;
        }

        public bool Contains(string UserSkillAssignedID)
        {
            Guid lookingFor = new Guid(UserSkillAssignedID);
            foreach (UserSkillAssigned obj in List)
            {
                if (obj.ID == lookingFor)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Returns true if the user has the skill specified
        /// </summary>
        public bool ContainsSkill(string UserSkillID)
        {
            Guid lookingFor = new Guid(UserSkillID);
            foreach (UserSkillAssigned obj in List)
            {
                if (obj.UserSkillID == lookingFor)
                    return true;
            }
            return false;
        }

        #endregion //Contains

        #region ContainsDeleted

        //Return true if the deleted list contains an item
        public bool ContainsDeleted(UserSkillAssigned obj)
        {
            foreach (UserSkillAssigned sni in deletedList)
            {
                if (sni.Equals(obj))
                    return true;
            }

            return false;
        }

        public bool ContainsDeleted(string UserSkillAssignedID)
        {
            Guid lookingFor = new Guid(UserSkillAssignedID);
            foreach (UserSkillAssigned obj in deletedList)
            {
                if (obj.ID == lookingFor)
                    return true;
            }
            return false;
        }

        #endregion //ContainsDeleted

        #endregion //Publics

        #region Factory Methods

        //Use NewItems() to create a new empty UserSkillAssigned collection
        internal static UserSkillAssignments NewItems()
        {
            return new UserSkillAssignments();
        }

        //Use GetItems() to retrieve an existing UserSkillAssigned collection.
        internal static UserSkillAssignments GetItems(SafeDataReader dr)
        {
            return GetItems(dr,false);
        }

        internal static UserSkillAssignments GetItems(SafeDataReader dr,bool login)
        {
            if (login || AyaBizUtils.Right("Object.UserSkillAssigned") > (int)SecurityLevelTypes.NoAccess)
            {//newly create empty collection, user either trusted for login or has access rights to collection
                UserSkillAssignments l = new UserSkillAssignments();
                l.Fetch(dr);
                return l;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.UserSkillAssigned")));//deliberately not using translated name  
        }	//GetItems

        #endregion //factories

        #region Data Access



        private void Fetch(SafeDataReader dr)
        {
            while (dr.Read())
                List.Add(UserSkillAssigned.GetItem(dr));
        }

        //Called by the parent User object when it is saved
        internal void Update(
            User obj,
            IDbTransaction tr)
        {

            //first process the deletions
            foreach (UserSkillAssigned sni in deletedList)
                sni.Update(obj, tr);

            //Clear the deleted list
            deletedList.Clear();

            //now process any additions or changes
            foreach (UserSkillAssigned sni in List)
                sni.Update(obj, tr);

        }

        #endregion //Data Access
    }
}//ns
