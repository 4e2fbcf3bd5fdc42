// GARRATO.Data: the program's own database layer (missing from the shipped files), written from its callers in the BLL.
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;

namespace GARRATO.Data
{
    /// <summary>
    /// Microsoft SQL Server through System.Data.SqlClient; the BLL's SQL is already in its dialect.
    /// </summary>
    public class SqlServerDatabase : GARRATODatabase
    {
        public SqlServerDatabase(string connectionString) : base(connectionString)
        {
        }

        public override DataBaseType DBType
        {
            get { return DataBaseType.MSSQL; }
        }

        public override DbConnection GetConnection()
        {
            // Returned unopened; the base class's execute methods open it and dispose it.
            return new SqlConnection(ConnectionString);
        }

        protected override DbCommand CreateCommand()
        {
            return new SqlCommand();
        }

        public override void ClearPool()
        {
            // Empties every SqlClient pool in the process, not just this connection string's.
            SqlConnection.ClearAllPools();
        }

        protected override string SchemaListSql
        {
            get
            {
                // Reads the columns of all tables and views in the dbo schema, in a fixed order. A
                // NULL length or scale ends up as an empty field in the fingerprint.
                return "SELECT TABLE_NAME, COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS " +
                    "WHERE TABLE_SCHEMA = 'dbo' ORDER BY TABLE_NAME, COLUMN_NAME";
            }
        }

        protected internal override void SetValue(DbParameter p, DbType dbType, object value)
        {
            value = PlainValue(value);
            // An id given as text, braced or not, is parsed to a Guid; text that is not a Guid
            // throws FormatException.
            if (dbType == DbType.Guid && value is string)
                value = new Guid((string)value);
            // Byte arrays are sent as binary instead of the generic object mapping.
            if (dbType == DbType.Object && value is byte[])
                dbType = DbType.Binary;
            p.DbType = dbType;
            p.Value = value;
        }

        protected internal override void SetLargeString(DbParameter p, string value)
        {
            SqlParameter sp = (SqlParameter)p;
            // NText is unbounded Unicode text; null becomes DBNull.
            sp.SqlDbType = SqlDbType.NText;
            sp.Value = (object)value ?? DBNull.Value;
        }
    }
}
