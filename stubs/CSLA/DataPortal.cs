// Stand-in for CSLA.DataPortal (1.x-style CSLA), written from its callers: the client side of the
// data portal, running in process through CSLA.Server.LocalDataPortal.
using System;
using CSLA.Server;

namespace CSLA
{
    public static class DataPortal
    {
        public static object Create(object criteria)
        {
            return LocalDataPortal.Create(LocalDataPortal.BusinessType(criteria), criteria);
        }

        public static object Fetch(object criteria)
        {
            return LocalDataPortal.Fetch(LocalDataPortal.BusinessType(criteria), criteria);
        }

        public static T Fetch<T>(object criteria)
        {
            return (T)LocalDataPortal.Fetch(typeof(T), criteria);
        }

        public static object Update(object obj)
        {
            return LocalDataPortal.Update(obj);
        }

        public static void Delete(object criteria)
        {
            LocalDataPortal.Delete(LocalDataPortal.BusinessType(criteria), criteria);
        }
    }
}
