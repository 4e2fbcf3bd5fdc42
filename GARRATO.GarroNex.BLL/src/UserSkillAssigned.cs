using System;
using System.Security;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    #region UserSkillAssigned

///<summary>
///Business object class for UserSkillAssigned
///</summary>

[Serializable()] 
public class UserSkillAssigned : BusinessBase //must be public per Microsoft
{

#region Private instance variables

    private bool bReadOnly;//for object level security

    private Guid mID;

    private Guid mCreator;       //set by trigger or business logic
    private Guid mModifier;      //set by trigger or business logic
    private SmartDate mCreated;  //created date cannot be changed anyhow so no need to business rule it
    private SmartDate mModified; //modified date cannot be changed anyhow so no need to business rule it
    private Guid mUserSkillID;
private Guid mUserID;


#endregion //instance variables

#region Constructor
    //this constructor now includes setting of default field values for new fields
    private UserSkillAssigned()
    {//constructor
        bReadOnly = false;
        mID = Guid.NewGuid();//client manages its own keys
        MarkAsChild();          //required due to BusinessBase
        mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
        mModified = new SmartDate();//uninitialized date should be empty
        
        mCreator  = Guid.Empty;
        mModifier = Guid.Empty;
        
    }//constructor

#endregion //constructor

#region Public Properties

    public string Created
    {
        get { return mCreated.ToString(); }
    }


    public Guid Creator
    {
        get { return mCreator; }
    }


    public string Modified
    {
        get { return mModified.ToString(); }
    }


    public Guid Modifier
    {
        get { return mModifier; }
    }


    public  Guid ID
    {
        get { return mID; }
    }
    //Exposes a writeable property.  Required by CSLA.
    public  Guid UserSkillID
    {
        set
        {
            if (bReadOnly)
                ThrowSetError();
            else
                if (mUserSkillID != value)
                {
                    mUserSkillID = value;
                    MarkDirty();                     
                }
        }
        get { return mUserSkillID; }
    }

//Exposes a writeable property.  Required by CSLA.
public  Guid UserID
{
set
    {
       if(bReadOnly)
          ThrowSetError();
       else
          if(mUserID != value)
             {
             mUserID = value;
             MarkDirty();                     
             }
    }
get
{
    return mUserID;
}
}



#endregion //Public Properties

#region Private Methods

    //Throw exception if someone tries to change a property that I have declared as read only
    private void ThrowSetError()
    {
        throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.UserSkillAssigned")));//deliberately not using translated name  
    }//ThrowSetError

#endregion //Private Methods

#region overridden methods

    //Returns a string identifying the skill and user of this object instance.
    public override string ToString()
    {
       return "UserSkillAssigned" + mUserSkillID.ToString()+ mUserID.ToString();//not translated it is a system object
    }

    public override bool Equals(object obj)
    {
        //2 instances are the same if they have the same type and the same skill and user
        if (obj == null || this.GetType() != obj.GetType())
        {
            return false;
        }
        UserSkillAssigned x = (UserSkillAssigned)obj;
        return (
        mUserSkillID == x.UserSkillID &&  mUserID == x.UserID
        );
    }

    public override int GetHashCode()
    {
        string s=  "UserSkillAssigned" + mUserSkillID.ToString() + mUserID.ToString();
        return s.GetHashCode();
    }

#endregion //object.overridden

#region Object Factory Methods

    //Object factory method.  Use this static method to create a new instance.
    internal static UserSkillAssigned NewItem(
        User obj
        )
    {
        if(AyaBizUtils.Right("Object.UserSkillAssigned") > (int)SecurityLevelTypes.NoAccess)
            {//Creating an item inside new parent so do have access so can create
           UserSkillAssigned n = new UserSkillAssigned();
           n.UserSkillID = Guid.Empty;//flag for UNDEFINED
            n.UserID = obj.ID;
            return n;
            }
        else
          throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.UserSkillAssigned")));//deliberately not using translated name  
    }//NewItem

    //Object factory method.  Use this method to load an existing object
    //off a safe datareader
    internal static UserSkillAssigned GetItem(SafeDataReader dr)
    {
        UserSkillAssigned n = new UserSkillAssigned();
        n.Fetch(dr);
        return n;
    }//GetItem

#endregion //Factory stuff

#region Retrieve

    //Retrieve from SafeDataReader
    private void Fetch(SafeDataReader dr)
    {
        mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
        mCreator = dr.GetGuid("aCreator");
        mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
        mModifier = dr.GetGuid("aModifier");
        mUserSkillID = dr.GetGuid("aUserSkillID");
mUserID = dr.GetGuid("aUserID");
        mID = dr.GetGuid("aID");
        bReadOnly = AyaBizUtils.Right("Object.UserSkillAssigned") < (int)SecurityLevelTypes.ReadWrite;
        MarkOld();//object is now marked as old since db fetch
    }//fetch

#endregion //fetch routines

#region Update

//Update UserSkillAssigned object
internal void Update(
    User obj,//parent
    IDbTransaction tr)
{

    //don't update if not changed
    if(!this.IsDirty)
    {
        return;
    }

    //To capture modified date handling and concurrency properly, 
    //	1. every aux table that is ever kept in it's own columns needs a modifieddate column
    //	2. if a child object is modified the query will return the parent modified date from the trigger after 
    //		the update.
    //	This break concurrency detectionwhich effectively is detected by this query and comparing returned modified date
    //	against existing modified date, they better match or this object has changed
    //	Therefore child objects need the code to check concurrency and update the parent every time
    //	the save is called on them
    if(!base.IsNew)
    {//not used for new ARs since it hasn't got a record in the db yet
        DBUtil.CheckSafeToUpdate(mModified.Date,mID,"aUserSkillAssigned");
    }

    if (this.IsDeleted)
    {
        //delete the child object
        if (!this.IsNew)
        {
            DBCommandWrapper dbCommandWrapper = DBUtil.GetCommandFromSQL(@"DELETE FROM aUserSkillAssigned WHERE aID = @ID;");
            dbCommandWrapper.AddInParameter("@ID", DbType.Guid, mID);
            DBUtil.DB.ExecuteNonQuery(dbCommandWrapper, tr);
        }
        base.MarkNew(); //this ensures that if the user re-saves, it is treated as a new insert update and our UNDO comes back	
        return;
    }//deleted


    //Get the current date/time
    DateTime currentDT = DBUtil.CurrentWorkingDateTime;
    //Get a timestamp for update/creation is new code for objects with those properties
    //if not a new object, the time is only grabbed here
    //If it's a new object the created timestamp has been set in the constructor
    //but it's still grabbed here in the same place in code to be sure that the update timestamp and created timestamp match exactly

    
        DBCommandWrapper dbCommand = null;
    if (this.IsNew)
    {
        dbCommand = DBUtil.GetCommandFromSQL(@"INSERT INTO aUserSkillAssigned (aUserID, aUserSkillID, aID, aCreated, aModified, aCreator,aModifier) VALUES (@UserID,@UserSkillID,@ID,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
    }
    else
    {
        dbCommand = DBUtil.GetCommandFromSQL(@"UPDATE aUserSkillAssigned SET aUserID=@UserID, aUserSkillID=@UserSkillID, aID=@ID, aModifier=@CurrentUserID, aModified=@Modified where aID=@ID");
    }

    //Common code
    dbCommand.AddInParameter("@ID",  DbType.Guid, mID);
dbCommand.AddInParameter("@UserID",  DbType.Guid, mUserID);
    dbCommand.AddInParameter("@UserSkillID",  DbType.Guid, mUserSkillID);
    dbCommand.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
    dbCommand.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
    dbCommand.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(currentDT));
    DBUtil.DB.ExecuteNonQuery(dbCommand, tr);
    MarkOld();

    //store updated timestamp in created/modified members, so object is now in synch with db 
    mModified.Date = currentDT;

    //NOTE:NOTE:NOTE: You need to set the value here in the object because the object may be alive sometime after the
    //update and will need to know the exact date and time to test for concurrency.
    //Do not update mCreated, only set. It's only changed if this object is destroyed, then recreated.


}//update routine


#endregion //data access


    } //class



    #endregion
}//ns
