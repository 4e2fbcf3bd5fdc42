// Stand-in for CSLA.Data.SafeDataReader (1.x-style CSLA), written from its callers: wraps an
// IDataReader and answers null columns with empty values ("" , Guid.Empty, 0, false, empty SmartDate);
// every getter also takes the column name.
using System;
using System.Data;

namespace CSLA.Data
{
    public class SafeDataReader : IDataReader
    {
        private IDataReader mDataReader;

        public SafeDataReader(IDataReader dataReader)
        {
            mDataReader = dataReader;
        }

        /// <summary>The wrapped reader.</summary>
        protected IDataReader DataReader { get { return mDataReader; } }

        public int GetOrdinal(string name) { return mDataReader.GetOrdinal(name); }

        public bool IsDBNull(int i) { return mDataReader.IsDBNull(i); }
        public bool IsDBNull(string name) { return IsDBNull(GetOrdinal(name)); }

        public object GetValue(int i) { return mDataReader.IsDBNull(i) ? null : mDataReader.GetValue(i); }
        public object GetValue(string name) { return GetValue(GetOrdinal(name)); }

        public string GetString(int i)
        {
            // Non-string columns are turned into text with Convert.ToString here, whereas the CSLA
            // reader calls the wrapped GetString, which throws for a column that does not hold
            // text.
            if (mDataReader.IsDBNull(i)) return "";
            object v = mDataReader.GetValue(i);
            return v as string ?? Convert.ToString(v);
        }
        public string GetString(string name) { return GetString(GetOrdinal(name)); }

        public Guid GetGuid(int i)
        {
            if (mDataReader.IsDBNull(i)) return Guid.Empty;
            // Unlike the CSLA reader, which just calls the wrapped GetGuid, this stub also reads a
            // byte array or parses a string, and blank text gives Guid.Empty.
            object v = mDataReader.GetValue(i);
            if (v is Guid) return (Guid)v;
            if (v is byte[]) return new Guid((byte[])v);
            if (v is string) return ((string)v).Trim().Length == 0 ? Guid.Empty : new Guid((string)v);
            return mDataReader.GetGuid(i);
        }
        public Guid GetGuid(string name) { return GetGuid(GetOrdinal(name)); }

        /// <summary>
        /// The numeric getters here go through the Convert class, so a column of another numeric
        /// type or numeric text still reads; the CSLA reader calls the wrapped typed getter
        /// instead.
        /// </summary>
        public int GetInt32(int i) { return mDataReader.IsDBNull(i) ? 0 : Convert.ToInt32(mDataReader.GetValue(i)); }
        public int GetInt32(string name) { return GetInt32(GetOrdinal(name)); }

        public short GetInt16(int i) { return mDataReader.IsDBNull(i) ? (short)0 : Convert.ToInt16(mDataReader.GetValue(i)); }
        public short GetInt16(string name) { return GetInt16(GetOrdinal(name)); }

        public long GetInt64(int i) { return mDataReader.IsDBNull(i) ? 0 : Convert.ToInt64(mDataReader.GetValue(i)); }
        public long GetInt64(string name) { return GetInt64(GetOrdinal(name)); }

        public decimal GetDecimal(int i) { return mDataReader.IsDBNull(i) ? 0m : Convert.ToDecimal(mDataReader.GetValue(i)); }
        public decimal GetDecimal(string name) { return GetDecimal(GetOrdinal(name)); }

        public double GetDouble(int i) { return mDataReader.IsDBNull(i) ? 0d : Convert.ToDouble(mDataReader.GetValue(i)); }
        public double GetDouble(string name) { return GetDouble(GetOrdinal(name)); }

        public float GetFloat(int i) { return mDataReader.IsDBNull(i) ? 0f : Convert.ToSingle(mDataReader.GetValue(i)); }
        public float GetFloat(string name) { return GetFloat(GetOrdinal(name)); }

        public bool GetBoolean(int i)
        {
            if (mDataReader.IsDBNull(i)) return false;
            object v = mDataReader.GetValue(i);
            // Text is read as true only for "1", "true", "T" or "Y" (trimmed, any case) and as
            // false for any other text; the CSLA reader calls the wrapped GetBoolean instead.
            if (v is string) { string s = ((string)v).Trim(); return s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s.Equals("T", StringComparison.OrdinalIgnoreCase) || s.Equals("Y", StringComparison.OrdinalIgnoreCase); }
            return Convert.ToBoolean(v);
        }
        public bool GetBoolean(string name) { return GetBoolean(GetOrdinal(name)); }

        public byte GetByte(int i) { return mDataReader.IsDBNull(i) ? (byte)0 : Convert.ToByte(mDataReader.GetValue(i)); }
        public byte GetByte(string name) { return GetByte(GetOrdinal(name)); }

        public char GetChar(int i) { return mDataReader.IsDBNull(i) ? char.MinValue : mDataReader.GetChar(i); }
        public char GetChar(string name) { return GetChar(GetOrdinal(name)); }

        public DateTime GetDateTime(int i) { return mDataReader.IsDBNull(i) ? DateTime.MinValue : mDataReader.GetDateTime(i); }
        public DateTime GetDateTime(string name) { return GetDateTime(GetOrdinal(name)); }

        public SmartDate GetSmartDate(int i) { return GetSmartDate(i, true); }
        public SmartDate GetSmartDate(string name) { return GetSmartDate(GetOrdinal(name), true); }
        public SmartDate GetSmartDate(string name, bool minIsEmpty) { return GetSmartDate(GetOrdinal(name), minIsEmpty); }

        public SmartDate GetSmartDate(int i, bool minIsEmpty)
        {
            if (mDataReader.IsDBNull(i)) return new SmartDate(minIsEmpty);
            return new SmartDate(mDataReader.GetDateTime(i), minIsEmpty);
        }

        public long GetBytes(int i, long fieldOffset, byte[] buffer, int bufferoffset, int length)
        {
            return mDataReader.IsDBNull(i) ? 0 : mDataReader.GetBytes(i, fieldOffset, buffer, bufferoffset, length);
        }
        public long GetBytes(string name, long fieldOffset, byte[] buffer, int bufferoffset, int length)
        {
            return GetBytes(GetOrdinal(name), fieldOffset, buffer, bufferoffset, length);
        }

        public long GetChars(int i, long fieldoffset, char[] buffer, int bufferoffset, int length)
        {
            return mDataReader.IsDBNull(i) ? 0 : mDataReader.GetChars(i, fieldoffset, buffer, bufferoffset, length);
        }
        public long GetChars(string name, long fieldoffset, char[] buffer, int bufferoffset, int length)
        {
            return GetChars(GetOrdinal(name), fieldoffset, buffer, bufferoffset, length);
        }

        public IDataReader GetData(int i) { return mDataReader.GetData(i); }
        public IDataReader GetData(string name) { return GetData(GetOrdinal(name)); }

        public string GetDataTypeName(int i) { return mDataReader.GetDataTypeName(i); }
        public string GetDataTypeName(string name) { return GetDataTypeName(GetOrdinal(name)); }

        public Type GetFieldType(int i) { return mDataReader.GetFieldType(i); }
        public Type GetFieldType(string name) { return GetFieldType(GetOrdinal(name)); }

        public string GetName(int i) { return mDataReader.GetName(i); }

        public int GetValues(object[] values) { return mDataReader.GetValues(values); }

        public object this[int i] { get { return GetValue(i); } }
        public object this[string name] { get { return GetValue(name); } }

        public int FieldCount { get { return mDataReader.FieldCount; } }
        public int Depth { get { return mDataReader.Depth; } }
        public bool IsClosed { get { return mDataReader.IsClosed; } }
        public int RecordsAffected { get { return mDataReader.RecordsAffected; } }

        public bool Read() { return mDataReader.Read(); }
        public bool NextResult() { return mDataReader.NextResult(); }
        public void Close() { mDataReader.Close(); }
        public DataTable GetSchemaTable() { return mDataReader.GetSchemaTable(); }

        public void Dispose()
        {
            if (mDataReader != null) mDataReader.Dispose();
        }
    }
}
