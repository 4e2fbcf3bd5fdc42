/*
 * Reports whether a wiki page is attached to a given object. WikiPageExists sends the object id
 * through the DataPortal. DataPortal_Fetch then selects the page id by AROOTOBJECTID and sets
 * mExists according to whether DBUtil.ToGuid gives a non-empty Guid.
 */
using System;
using System.ComponentModel;
using CSLA;
using GARRATO.GarroNex.DAL;
using System.Data.SqlClient;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
/// returns true if page exists
/// </summary>
[Serializable()]
[EditorBrowsable(EditorBrowsableState.Never)]//this will keep it from showing up in intellisense
internal class WikiPageExistanceChecker: ReadOnlyBase
    {
        private bool mExists;
                
    private WikiPageExistanceChecker()
    {
    }
    #region Factory Method, returns true if wiki page exists
    internal static bool WikiPageExists(Guid SourceObjectID)
    {
            return ((WikiPageExistanceChecker)(DataPortal.Fetch(new Criteria(SourceObjectID)))).mExists;
    }


    #endregion

    #region Data Access
    [Serializable()]
    private class Criteria
    {
        public Guid objectID;

        public Criteria(Guid _objectID)
        {
            this.objectID = _objectID;
        }
    }
    protected override void DataPortal_Fetch(object Criteria)
    {
        Criteria crit = (Criteria)Criteria;
        // Any result that DBUtil.ToGuid turns into Guid.Empty counts as no page.
        if (DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aID FROM aWikiPage WHERE (AROOTOBJECTID = @ID)", crit.objectID)) == Guid.Empty)
            mExists = false;
        else
            mExists = true;
    }

    #endregion

}
}
