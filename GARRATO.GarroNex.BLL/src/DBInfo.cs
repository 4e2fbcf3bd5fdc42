/*
 * Reads the database server type, the server version and the schema fingerprint into a read-only
 * object through the CSLA data portal. GetInfo sends an empty Criteria to DataPortal.Fetch, which
 * runs DataPortal_Fetch to fill the fields from DBUtil.DB, so the properties hold values only on
 * instances returned by GetInfo.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class DBInfo : ReadOnlyBase<DBInfo>
    {
        private string mVersion;
        private string mDBServerType;
        /// <summary>
        /// The fingerprint is the only settable member; DataPortal_Fetch fills it from
        /// DBUtil.DB.SchemaFingerPrint.
        /// </summary>
        private string _FingerPrint;
        public string Version
        {
            get
            {
                return mVersion;
            }
        }

        public string DBServerType
        {
            get
            {
                return mDBServerType;
            }
        }

        public string FingerPrint
        {
            get
            {
                return _FingerPrint;
            }
            set
            {
                _FingerPrint = value;
            }
        }

        private DBInfo() { /* require use of factory methods */ }

        /// <summary>
        /// Return db server info and schema fingerprint
        /// </summary>
        /// <returns></returns>
        public static DBInfo GetInfo()
        {
            return DataPortal.Fetch<DBInfo>(new Criteria());
        }

        /// <summary>
        /// Only the MSSQL branch asks the server for its version. FireBird sets the type and
        /// reports the version as "Unknown", and any other DBType leaves both null. Exceptions are
        /// not thrown to the caller: the message goes into Version instead, so callers must read
        /// Version as text that may hold an error. The fingerprint stays unset when the failure
        /// happens before it is read.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {

            Criteria crit = (Criteria)Criteria;

            String VersionSql = "";
            try
            {
                DataBaseType dbt = DBUtil.DB.DBType;
                if (dbt == DataBaseType.MSSQL)
                {
                    VersionSql = "select SERVERPROPERTY('PRODUCTVERSION')";
                    mDBServerType = "MSSQL";
                    mVersion = Convert.ToString(DBUtil.GetScalarFromSQLString(VersionSql));
                }            
                else if (dbt == DataBaseType.FireBird)
                {
                    VersionSql = "SELECT rdb$get_context('SYSTEM', 'ENGINE_VERSION') from rdb$database";
                    mDBServerType = "FireBird";
                    mVersion = "Unknown";
                }
                //Get fingerprint of schema
                _FingerPrint = DBUtil.DB.SchemaFingerPrint;
                
            }
            catch (Exception ex)
            {
                mVersion = "Error: Can't retrieve database server version, likely an old unsupported version, error was:\r\n " + ex.Message;

            }

        }

        /// <summary>
        /// The criteria holds no data; it exists so DataPortal.Fetch has an object to route to this
        /// class.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }
        }
    }
}
