// GARRATO.Data: the program's own database layer (missing from the shipped files), written from its callers in the BLL.
using System;
using System.Data;
using System.Data.Common;
using System.Text;
using System.Text.RegularExpressions;
using FirebirdSql.Data.FirebirdClient;

namespace GARRATO.Data
{
    /// <summary>
    /// Firebird through FirebirdSql.Data.FirebirdClient. Ids are kept as text "{XXXXXXXX-...}"
    /// (upper case, in braces, as the BLL's own SQL literals write them), flags as SMALLINT 0/1
    /// (the D_BOOL domain), memos as text blobs. The BLL's T-SQL-flavoured statements are turned
    /// into Firebird's: TOP n becomes FIRST n, N'' literals plain '', [name] plain name, a closing
    /// semicolon is dropped and an unfilled ~MAXRECS~ token is removed.
    /// </summary>
    public class FirebirdDatabase : GARRATODatabase
    {
        public FirebirdDatabase(string connectionString) : base(connectionString)
        {
        }

        public override DataBaseType DBType
        {
            get { return DataBaseType.FireBird; }
        }

        public override DbConnection GetConnection()
        {
            return new FbConnection(ConnectionString);
        }

        protected override DbCommand CreateCommand()
        {
            return new FbCommand();
        }

        public override void ClearPool()
        {
            FbConnection.ClearAllPools();
        }

        protected override string SchemaListSql
        {
            get
            {
                // Lists every column of every user relation, with its domain's type, sub type,
                // length and scale. System relations are left out, and a NULL system flag counts
                // as user. The ORDER BY keeps the rows in a fixed order, so the base class's
                // fingerprint stays stable.
                return "SELECT RF.RDB$RELATION_NAME, RF.RDB$FIELD_NAME, F.RDB$FIELD_TYPE, F.RDB$FIELD_SUB_TYPE, F.RDB$FIELD_LENGTH, F.RDB$FIELD_SCALE " +
                    "FROM RDB$RELATION_FIELDS RF JOIN RDB$RELATIONS R ON R.RDB$RELATION_NAME = RF.RDB$RELATION_NAME " +
                    "JOIN RDB$FIELDS F ON F.RDB$FIELD_NAME = RF.RDB$FIELD_SOURCE " +
                    "WHERE COALESCE(R.RDB$SYSTEM_FLAG, 0) = 0 ORDER BY RF.RDB$RELATION_NAME, RF.RDB$FIELD_NAME";
            }
        }

        public static string GuidText(Guid g)
        {
            // Guid.ToString() gives 36 lowercase hex-and-hyphen characters; upper-casing them and
            // adding braces gives the 38-character form stored in the id columns.
            return "{" + g.ToString().ToUpperInvariant() + "}";
        }

        protected internal override void SetValue(DbParameter p, DbType dbType, object value)
        {
            FbParameter fp = (FbParameter)p;
            // PlainValue has already turned null and Guid.Empty into DBNull, so only a real id
            // gets formatted below; an empty id is stored as NULL.
            value = PlainValue(value);
            switch (dbType)
            {
                case DbType.Guid:
                    fp.FbDbType = FbDbType.VarChar;
                    // A value that is already text passes through unchanged.
                    if (value is Guid)
                        value = GuidText((Guid)value);
                    break;
                case DbType.Boolean:
                    fp.FbDbType = FbDbType.SmallInt;
                    // true becomes 1 and false becomes 0, while DBNull stays NULL;
                    // Convert.ToBoolean also accepts strings such as "True".
                    if (value != DBNull.Value)
                        value = Convert.ToBoolean(value) ? (short)1 : (short)0;
                    break;
                case DbType.Object:
                    // Byte arrays go to a binary blob; any other object keeps the generic mapping.
                    if (value is byte[])
                        fp.FbDbType = FbDbType.Binary;
                    else
                        fp.DbType = dbType;
                    break;
                default:
                    fp.DbType = dbType;
                    break;
            }
            fp.Value = value;
        }

        protected internal override void SetLargeString(DbParameter p, string value)
        {
            FbParameter fp = (FbParameter)p;
            // Text makes the parameter a text blob, so there is no length limit; null becomes
            // DBNull.
            fp.FbDbType = FbDbType.Text;
            fp.Value = (object)value ?? DBNull.Value;
        }

        /// <summary>
        /// Group 1 is an optional DISTINCT, group 2 a count in parentheses and group 3 a bare
        /// count. For example, "SELECT DISTINCT TOP (5) aName" becomes "SELECT FIRST 5 DISTINCT
        /// aName", because FIRST must come before DISTINCT.
        /// </summary>
        private static readonly Regex rxTop = new Regex(@"\bSELECT\s+(DISTINCT\s+)?TOP\s*(?:\(\s*(\d+)\s*\)|(\d+))", RegexOptions.IgnoreCase | RegexOptions.Compiled);
        /// <summary>
        /// Only simple identifiers lose their brackets: "[aName]" becomes "aName", while a
        /// bracketed name with spaces is left as written.
        /// </summary>
        private static readonly Regex rxBracket = new Regex(@"\[([A-Za-z_][A-Za-z0-9_$]*)\]", RegexOptions.Compiled);

        protected internal override string TranslateSql(string sql)
        {
            if (string.IsNullOrEmpty(sql))
                return sql;
            // The text is split at quotes. Code between literals collects in seg and is rewritten,
            // but each quoted literal or quoted identifier is copied verbatim, so TOP, brackets or
            // ~MAXRECS~ inside quotes are never touched.
            StringBuilder outSql = new StringBuilder(sql.Length);
            StringBuilder seg = new StringBuilder();
            int i = 0;
            while (i < sql.Length)
            {
                char c = sql[i];
                // An N is dropped only when it stands alone before the quote. "N'x'" loses it, but
                // in "aN'x'" the N follows an identifier character and is kept.
                if (c == '\'' || c == '"')
                {
                    //unicode literal prefix N'...' : Firebird's literals take the connection's charset
                    if (c == '\'' && seg.Length > 0 && (seg[seg.Length - 1] == 'N' || seg[seg.Length - 1] == 'n')
                        && (seg.Length == 1 || !IsIdentChar(seg[seg.Length - 2])))
                        seg.Length--;
                    outSql.Append(TranslateSegment(seg.ToString()));
                    seg.Length = 0;
                    // Scans to the closing quote; a doubled quote is an escaped quote, so 'it''s'
                    // stays one literal.
                    int j = i + 1;
                    while (j < sql.Length)
                    {
                        if (sql[j] == c)
                        {
                            if (j + 1 < sql.Length && sql[j + 1] == c) { j += 2; continue; }
                            break;
                        }
                        j++;
                    }
                    // If a literal is never closed, j ends at sql.Length, and the clamp copies the
                    // rest of the text as is.
                    int end = Math.Min(j, sql.Length - 1);
                    outSql.Append(sql, i, end - i + 1);
                    i = end + 1;
                }
                else
                {
                    seg.Append(c);
                    i++;
                }
            }
            // Translates whatever code follows the last literal.
            outSql.Append(TranslateSegment(seg.ToString()));
            string s = outSql.ToString().TrimEnd();
            // Strips any run of trailing semicolons and spaces. For example, "... = @ID ; ;" ends
            // as "... = @ID"; semicolons inside the statement stay.
            while (s.EndsWith(";"))
                s = s.Substring(0, s.Length - 1).TrimEnd();
            return s;
        }

        private static bool IsIdentChar(char c)
        {
            // char.IsLetterOrDigit counts any Unicode letter or digit.
            return char.IsLetterOrDigit(c) || c == '_' || c == '$';
        }

        private static string TranslateSegment(string s)
        {
            if (s.Length == 0)
                return s;
            // The token is removed outright, not filled with a count.
            s = s.Replace("~MAXRECS~", "");
            s = rxTop.Replace(s, m => "SELECT FIRST " + (m.Groups[2].Success ? m.Groups[2].Value : m.Groups[3].Value) + " " + m.Groups[1].Value);
            // Runs after the TOP rewrite; neither pattern produces the other's input.
            s = rxBracket.Replace(s, "$1");
            return s;
        }
    }
}
