// Stand-in for CSLA.Security.BusinessPrincipal (1.x-style CSLA), written from its callers:
// the principal the business layer sets on the thread at login, with the per-user settings the BLL reads and sets.
using System;
using System.Security.Principal;
using System.Threading;

namespace CSLA.Security
{
    [Serializable()]
    public class BusinessIdentity : IIdentity
    {
        private string mName;
        private bool mIsAuthenticated;

        public BusinessIdentity(string name, bool isAuthenticated)
        {
            mName = name ?? "";
            mIsAuthenticated = isAuthenticated;
        }

        public string AuthenticationType { get { return "CSLA"; } }
        public bool IsAuthenticated { get { return mIsAuthenticated; } }
        public string Name { get { return mName; } }
    }

    [Serializable()]
    public class BusinessPrincipal : IPrincipal
    {
        private BusinessIdentity mIdentity;
        private Guid mID;

        /// <summary>A principal for the user with the given id and login name; an empty id is not authenticated.</summary>
        public BusinessPrincipal(Guid id, string name)
        {
            mID = id;
            mIdentity = new BusinessIdentity(name, id != Guid.Empty);
        }

        public IIdentity Identity { get { return mIdentity; } }

        public virtual bool IsInRole(string role) { return false; }

        public Guid ID { get { return mID; } }

        public double TimeZoneOffset { get; set; }
        public bool OverrideTimeZone { get; set; }
        public bool CJKIndex { get; set; }
        public bool UseNotification { get; set; }

        /// <summary>The id of the user on the current thread, Guid.Empty when none is logged in.</summary>
        public static Guid CurrentID
        {
            get
            {
                BusinessPrincipal p = Thread.CurrentPrincipal as BusinessPrincipal;
                return p == null ? Guid.Empty : p.ID;
            }
        }
    }
}
