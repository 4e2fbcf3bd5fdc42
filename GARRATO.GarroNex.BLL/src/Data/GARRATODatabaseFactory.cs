// GARRATO.Data: the program's own database layer (missing from the shipped files), written from its callers in the BLL.
using System;
using GARRATO.Profile;

namespace GARRATO.Data
{
    public static class GARRATODatabaseFactory
    {
        /// <summary>
        /// The database object for the connection that config.txt describes.
        /// </summary>
        public static GARRATODatabase CreateDatabase(GarroNexConnectionSettings settings)
        {
            if (settings == null)
                throw new ArgumentNullException("settings");
            string cs = settings.DataBaseConnectionStringUnTokenized;
            switch (settings.DBType)
            {
                case GarroNexConnectionSettings.DataBaseType.FireBird:
                    return new FirebirdDatabase(cs);
                case GarroNexConnectionSettings.DataBaseType.MSSQL:
                    return new SqlServerDatabase(cs);
                default:
                    throw new ApplicationException("GARRATODatabaseFactory: unsupported database type \"" + settings.DBType.ToString() + "\"");
            }
        }
    }
}
