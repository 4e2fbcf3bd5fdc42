// GARRATO.Data: the program's own database layer (missing from the shipped files), written from its callers in the BLL.
using System;
using System.Data;
using System.Data.Common;

namespace GARRATO.Data
{
    /// <summary>
    /// One SQL command with its parameters; the database it was made by turns the values
    /// into the form its server stores (see GARRATODatabase.SetValue).
    /// </summary>
    public class DBCommandWrapper
    {
        private readonly GARRATODatabase _db;
        private readonly DbCommand _command;
        private readonly System.Collections.Generic.Dictionary<string, DbType> _declared =
            new System.Collections.Generic.Dictionary<string, DbType>(StringComparer.OrdinalIgnoreCase);

        internal DBCommandWrapper(GARRATODatabase db, DbCommand command)
        {
            _db = db;
            _command = command;
        }

        public DbCommand Command
        {
            get { return _command; }
        }

        public void AddInParameter(string name, DbType dbType, object value)
        {
            DbParameter p = _command.CreateParameter();
            p.ParameterName = name;
            p.Direction = ParameterDirection.Input;
            _db.SetValue(p, dbType, value);
            _declared[name] = dbType;
            _command.Parameters.Add(p);
        }

        /// <summary>
        /// A string parameter for a memo (unbounded text) column.
        /// </summary>
        public void AddLargeStringInParameter(string name, string value)
        {
            DbParameter p = _command.CreateParameter();
            p.ParameterName = name;
            p.Direction = ParameterDirection.Input;
            _db.SetLargeString(p, value);
            _command.Parameters.Add(p);
        }

        public void SetParameterValue(string name, object value)
        {
            DbParameter p = _command.Parameters[name];
            DbType declared;
            if (!_declared.TryGetValue(name, out declared))
                declared = p.DbType;
            _db.SetValue(p, declared, value);
        }
    }
}
