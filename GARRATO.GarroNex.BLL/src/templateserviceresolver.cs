/*
 * Picks one default service template ID without prompting the user. ResolveTemplate sends a
 * Criteria holding the client and user IDs through DataPortal.Fetch and returns mTemplateID from
 * the fetched object. DataPortal_Fetch reads the client's default template and the user's default
 * template, then falls back to the global setting.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Security;
using CSLA.Server;
using GARRATO.Data;
using System.ComponentModel;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Faster way to just attempt to find the most relevant available for
    /// Use this when quickly/invisibly creating a new service and not prompting user
    /// </summary>
    [EditorBrowsable(EditorBrowsableState.Never)]
    [Serializable()]
    public class TemplateServiceResolver : ReadOnlyBase
    {

        /// <summary>
        /// Keeps the Guid.Empty set by the constructor when no source yields a template, so callers
        /// receive Guid.Empty when nothing is found.
        /// </summary>
        System.Guid mTemplateID;






        private TemplateServiceResolver()
        {
            mTemplateID = System.Guid.Empty;
        }






        public static System.Guid ResolveTemplate(System.Guid ClientID, System.Guid UserID)
        {
            return ((TemplateServiceResolver)DataPortal.Fetch(new Criteria(ClientID, UserID))).mTemplateID;
        }





        #region Data Access
        /// <summary>
        /// Loads a TemplateServiceResolver
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {

            Criteria crit = (Criteria)Criteria;

            System.Guid clientTemplateID = System.Guid.Empty;
            System.Guid userTemplateID = System.Guid.Empty;

            DBCommandWrapper cmdTask = DBUtil.DB.GetSqlStringCommandWrapper("SELECT ADEFAULTSERVICETEMPLATEID FROM aClient WHERE (AID = @ID)");
            cmdTask.AddInParameter("@ID", DbType.Guid, crit.ClientID);
            clientTemplateID = DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(cmdTask));

            // An empty UserID skips the user query, leaving userTemplateID empty; both queries run
            // before either result is checked.
            if (crit.UserID != System.Guid.Empty)
            {
                DBCommandWrapper cmdTask2 = DBUtil.DB.GetSqlStringCommandWrapper("SELECT ADEFAULTSERVICETEMPLATEID FROM aUser WHERE (AID = @ID)");
                cmdTask2.AddInParameter("@ID", DbType.Guid, crit.UserID);
                userTemplateID = DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(cmdTask2));
            }


            //client overrides user
            if (clientTemplateID != System.Guid.Empty)
            {
                mTemplateID = clientTemplateID;
                return;
            }
            // Order of precedence is client, then user, then the global setting; for example, an
            // empty client default with a set user default and a set global default gives the
            // user's template.
            if (userTemplateID != System.Guid.Empty)
            {
                mTemplateID = userTemplateID;
                return;
            }
            // Reached only when both database lookups gave Guid.Empty.
            if (AyaBizUtils.GlobalSettings.DefaultServiceTemplateID != System.Guid.Empty)
            {
                mTemplateID = AyaBizUtils.GlobalSettings.DefaultServiceTemplateID;
                return;
            }



        }

        #endregion

        #region Criteria
        /// <summary>
        /// Carries both IDs through DataPortal; it is serializable so it can be passed to a remote
        /// data portal.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public System.Guid ClientID;
            public System.Guid UserID;

            public Criteria(System.Guid _ClientID, System.Guid _UserID)
            {
                ClientID = _ClientID;
                UserID = _UserID;
            }
        }

        #endregion


    }

}
