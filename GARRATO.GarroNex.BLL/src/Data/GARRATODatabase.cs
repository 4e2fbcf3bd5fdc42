// GARRATO.Data: the program's own database layer (missing from the shipped files), written from its callers in the BLL.
using System;
using System.Data;
using System.Data.Common;
using System.Security.Cryptography;
using System.Text;

namespace GARRATO.Data
{
    /// <summary>
    /// Where the business layer meets its database: makes connections and commands and runs them,
    /// alone (own connection, committed at once) or inside the caller's transaction.
    /// Each server's subclass turns the BLL's SQL and parameter values into its own dialect.
    /// </summary>
    public abstract class GARRATODatabase
    {
        protected readonly string ConnectionString;

        protected GARRATODatabase(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public abstract DataBaseType DBType { get; }

        /// <summary>A new, closed connection to the database.</summary>
        public abstract DbConnection GetConnection();

        protected abstract DbCommand CreateCommand();

        /// <summary>Empties the server's connection pool (before a schema update).</summary>
        public abstract void ClearPool();

        /// <summary>The SQL that lists every user table's columns with their types, in a fixed order.</summary>
        protected abstract string SchemaListSql { get; }

        /// <summary>Turns the BLL's SQL into this server's dialect.</summary>
        protected internal virtual string TranslateSql(string sql)
        {
            return sql;
        }

        /// <summary>Sets a parameter's type and value in the form this server stores.</summary>
        protected internal abstract void SetValue(DbParameter p, DbType dbType, object value);

        /// <summary>Sets a parameter for an unbounded text (memo) column.</summary>
        protected internal abstract void SetLargeString(DbParameter p, string value);

        /// <summary>
        /// A hash of the user tables, their columns and column types, so that two databases at the
        /// same schema give the same fingerprint.
        /// </summary>
        public string SchemaFingerPrint
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                using (IDataReader dr = ExecuteReader(GetSqlStringCommandWrapper(SchemaListSql)))
                {
                    while (dr.Read())
                    {
                        for (int i = 0; i < dr.FieldCount; i++)
                        {
                            sb.Append(Convert.ToString(dr.GetValue(i)).Trim());
                            sb.Append(i == dr.FieldCount - 1 ? '\n' : '|');
                        }
                    }
                }
                using (MD5 md5 = MD5.Create())
                {
                    byte[] h = md5.ComputeHash(Encoding.UTF8.GetBytes(sb.ToString()));
                    return BitConverter.ToString(h).Replace("-", "");
                }
            }
        }

        public DBCommandWrapper GetSqlStringCommandWrapper(string sql)
        {
            DbCommand cmd = CreateCommand();
            cmd.CommandType = CommandType.Text;
            cmd.CommandText = sql;
            return new DBCommandWrapper(this, cmd);
        }

        private void Prepare(DBCommandWrapper w, IDbConnection cn, IDbTransaction tr)
        {
            DbCommand cmd = w.Command;
            cmd.Connection = (DbConnection)cn;
            cmd.Transaction = (DbTransaction)tr;
            if (cmd.CommandType == CommandType.Text)
                cmd.CommandText = TranslateSql(cmd.CommandText);
        }

        #region ExecuteNonQuery
        public int ExecuteNonQuery(DBCommandWrapper w)
        {
            using (DbConnection cn = GetConnection())
            {
                cn.Open();
                Prepare(w, cn, null);
                try
                {
                    return w.Command.ExecuteNonQuery();
                }
                finally
                {
                    w.Command.Connection = null;
                }
            }
        }

        public int ExecuteNonQuery(DBCommandWrapper w, IDbTransaction tr)
        {
            if (tr == null)
                return ExecuteNonQuery(w);
            Prepare(w, tr.Connection, tr);
            return w.Command.ExecuteNonQuery();
        }

        public int ExecuteNonQuery(CommandType commandType, string sql)
        {
            DBCommandWrapper w = GetSqlStringCommandWrapper(sql);
            w.Command.CommandType = commandType;
            return ExecuteNonQuery(w);
        }

        public int ExecuteNonQuery(IDbTransaction tr, CommandType commandType, string sql)
        {
            DBCommandWrapper w = GetSqlStringCommandWrapper(sql);
            w.Command.CommandType = commandType;
            return ExecuteNonQuery(w, tr);
        }
        #endregion

        #region ExecuteReader
        /// <summary>
        /// A reader on its own connection, which closes when the reader does.
        /// </summary>
        public IDataReader ExecuteReader(DBCommandWrapper w)
        {
            DbConnection cn = GetConnection();
            cn.Open();
            try
            {
                Prepare(w, cn, null);
                return w.Command.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch
            {
                cn.Dispose();
                throw;
            }
        }

        public IDataReader ExecuteReader(DBCommandWrapper w, IDbTransaction tr)
        {
            if (tr == null)
                return ExecuteReader(w);
            Prepare(w, tr.Connection, tr);
            return w.Command.ExecuteReader();
        }
        #endregion

        #region ExecuteScalar
        public object ExecuteScalar(DBCommandWrapper w)
        {
            using (DbConnection cn = GetConnection())
            {
                cn.Open();
                Prepare(w, cn, null);
                try
                {
                    return w.Command.ExecuteScalar();
                }
                finally
                {
                    w.Command.Connection = null;
                }
            }
        }

        public object ExecuteScalar(DBCommandWrapper w, IDbTransaction tr)
        {
            if (tr == null)
                return ExecuteScalar(w);
            Prepare(w, tr.Connection, tr);
            return w.Command.ExecuteScalar();
        }
        #endregion

        /// <summary>
        /// Values as the BLL hands them (SmartDate, enums, ids) made plain for the data provider.
        /// </summary>
        protected static object PlainValue(object value)
        {
            if (value == null || value == DBNull.Value)
                return DBNull.Value;
            if (value is CSLA.SmartDate)
                return ((CSLA.SmartDate)value).DBValue ?? DBNull.Value;
            //an empty id is "none": stored as NULL (foreign keys; list SQL asks "IS NULL")
            if (value is Guid && (Guid)value == Guid.Empty)
                return DBNull.Value;
            if (value is Enum)
                return Convert.ChangeType(value, Enum.GetUnderlyingType(value.GetType()));
            return value;
        }
    }
}
