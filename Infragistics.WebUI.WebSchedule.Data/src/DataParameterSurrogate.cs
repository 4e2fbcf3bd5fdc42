/*
 * Holds a provider-neutral parameter description (name, type, direction, size, source column and
 * version) and turns it into a real OleDbParameter or SqlParameter through IConvertible.ToType,
 * for example via Convert.ChangeType. ToType builds the provider parameter from the name, the
 * mapped type and the size. InitializeAdditionalProperties then copies the other settings, writing
 * precision and scale only when they were set explicitly. Types are mapped through two static
 * lookup tables indexed by the DbType value. Renaming raises ParameterNameChanged first, and a
 * handler that throws cancels the rename.
 */
namespace Infragistics.WebUI.Data
{
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Data.OleDb;
    using System.Data.SqlClient;

    /// <summary>
    /// This object is used by class DataProvider. It acts like a surrogate to populate and provide access to
    /// connection, command and parameter objects for use in data-access code. This type is necessary because
    /// it is used as a concrete value for the identifiers in OperationContext.KnownParameters. It exposes
    /// as public a subset of the object model exposed by OleDbParameter and SqlParameter. This type
    /// also can be converted to either a SQL or OLE DB parameter at runtime, by querying of the
    /// type via IConvertible.Convert().
    /// </summary>
    public class DataParameterSurrogate : IDbDataParameter, IDataParameter, IConvertible
    {
        /// <summary>
        /// Becomes the provider parameter's name in ToType and is also the result of
        /// IConvertible.ToString.
        /// </summary>
        private string name;
        private DbType type;
        private ParameterDirection dir;
        /// <summary>
        /// Passed as the size argument to the provider parameter constructors; it is 0 when a
        /// shorter constructor is used.
        /// </summary>
        private int sizeBytes;
        /// <summary>
        /// False until SetAllowNulls is called; it is read only by IsNullable and is not copied to
        /// a converted provider parameter.
        /// </summary>
        private bool nullsAllowed;
        private string srcCol;
        private DataRowVersion version;
        private object currentValue;
        private byte prec;
        private byte scale;
        /// <summary>
        /// The Precision and Scale setters set these flags even when they assign 0. This lets
        /// InitializeAdditionalProperties tell an explicit 0 from the field default and overwrite
        /// the provider's own value only in that case.
        /// </summary>
        private bool precSpecified;
        private bool scaleSpecified;

        /// <summary>
        /// Raised when the parameter name changes
        /// </summary>
        public event PropertyChangedEventHandler ParameterNameChanged;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parameterName"></param>
        public DataParameterSurrogate(string parameterName) : this(parameterName, DbType.String, ParameterDirection.Input, 0)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parameterName"></param>
        /// <param name="parameterType"></param>
        public DataParameterSurrogate(string parameterName, DbType parameterType) : this(parameterName, parameterType, ParameterDirection.Input, 0)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parameterName"></param>
        /// <param name="parameterType"></param>
        /// <param name="parameterDir"></param>
        public DataParameterSurrogate(string parameterName, DbType parameterType, ParameterDirection parameterDir) : this(parameterName, parameterType, parameterDir, 0)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parameterName"></param>
        /// <param name="parameterType"></param>
        /// <param name="parameterDir"></param>
        /// <param name="columnSizeInBytes"></param>
        public DataParameterSurrogate(string parameterName, DbType parameterType, ParameterDirection parameterDir, int columnSizeInBytes)
        {
            // Null and empty names are both rejected. Every shorter constructor ends here, with
            // DbType.String, Input direction and size 0 filled in for any argument it does not
            // take.
            if ((parameterName == null) || (parameterName.Length == 0))
            {
                throw new ArgumentNullException(SR.GetString("LE_WebScheduleDbProvider_NonEmptyStringArgRequired"), "parameterName");
            }
            this.name = parameterName;
            this.type = parameterType;
            this.dir = parameterDir;
            this.sizeBytes = columnSizeInBytes;
            this.srcCol = "";
            this.version = DataRowVersion.Current;
            this.currentValue = null;
            // Assigned directly rather than through the properties, so precSpecified and
            // scaleSpecified stay false after construction.
            this.prec = 0;
            this.scale = 0;
        }

        /// <summary>
        /// DbType
        /// </summary>
        public DbType DbType
        {
            get
            {
                return this.type;
            }
            set
            {
                this.type = value;
            }
        }

        /// <summary>
        /// Direction
        /// </summary>
        public ParameterDirection Direction
        {
            get
            {
                return this.dir;
            }
            set
            {
                this.dir = value;
            }
        }

        /// <summary>
        /// IsNullable
        /// </summary>
        public bool IsNullable
        {
            get
            {
                return this.nullsAllowed;
            }
        }

        /// <summary>
        /// ParameterName
        /// </summary>
        public string ParameterName
        {
            get
            {
                return this.name;
            }
            set
            {
                // Assigning the same name raises nothing. Otherwise the event runs before the
                // field changes, and the args carry the proposed new name in PropertyName rather
                // than the property's own name.
                if (value != this.name)
                {
                    PropertyChangedEventArgs args1 = new PropertyChangedEventArgs(value);
                    // If any handler throws, OnParameterNameChanged returns false and the old name
                    // is kept, so a subscriber can veto a rename by throwing.
                    if (this.OnParameterNameChanged(args1))
                    {
                        this.name = value;
                    }
                }
            }
        }

        /// <summary>
        /// Value
        /// </summary>
        public object Value
        {
            get
            {
                return this.currentValue;
            }
            set
            {
                this.currentValue = value;
            }
        }

        /// <summary>
        /// SourceColumn
        /// </summary>
        public string SourceColumn
        {
            get
            {
                return this.srcCol;
            }
            set
            {
                this.srcCol = value;
            }
        }

        /// <summary>
        /// SourceVersion
        /// </summary>
        public DataRowVersion SourceVersion
        {
            get
            {
                return this.version;
            }
            set
            {
                this.version = value;
            }
        }

        /// <summary>
        /// Precision
        /// </summary>
        public byte Precision
        {
            get
            {
                return this.prec;
            }
            set
            {
                this.precSpecified = true;
                this.prec = value;
            }
        }

        /// <summary>
        /// Scale
        /// </summary>
        public byte Scale
        {
            get
            {
                return this.scale;
            }
            set
            {
                this.scaleSpecified = true;
                this.scale = value;
            }
        }

        /// <summary>
        /// Size
        /// </summary>
        public int Size
        {
            get
            {
                return this.sizeBytes;
            }
            set
            {
                this.sizeBytes = value;
            }
        }

        /// <summary>
        /// Called when the parameter name changes
        /// </summary>
        /// <param name="args"></param>
        protected virtual bool OnParameterNameChanged(PropertyChangedEventArgs args)
        {
            // Starts as true, so a rename with no subscribers always succeeds.
            bool flag1 = true;
            // Copying the delegate to a local means the null check and the call use the same
            // delegate, even if a subscriber is removed in between.
            PropertyChangedEventHandler handler = this.ParameterNameChanged;
            if (handler != null)
            {
                try
                {
                    handler(this, args);
                }
                catch (Exception)
                {
                    // The exception is swallowed here; the caller only sees that the rename was
                    // rejected.
                    flag1 = false;
                }
            }
            return flag1;
        }

        /// <summary>
        /// Sets whether nullValues are allowed
        /// </summary>
        /// <param name="allowNullsState"></param>
        protected internal void SetAllowNulls(bool allowNullsState)
        {
            this.nullsAllowed = allowNullsState;
        }

        /// <summary>
        /// Initializes additional properties
        /// </summary>
        /// <param name="param"></param>
        /// <returns></returns>
        protected virtual IDataParameter InitializeAdditionalProperties(IDbDataParameter param)
        {
            // Name, type and size are already set by the constructor calls in ToType, and this
            // fills in the rest. Value and IsNullable are not copied here.
            param.Direction = this.dir;
            if (this.scaleSpecified)
            {
                param.Scale = this.scale;
            }
            if (this.precSpecified)
            {
                param.Precision = this.prec;
            }
            param.SourceColumn = this.srcCol;
            param.SourceVersion = this.version;
            return param;
        }

        private OleDbType ToOleDbType(DbType type)
        {
            // The DbType's numeric value is used as the index, so the table must follow DbType's
            // enumeration order. For example, DbType.String is 16 and entry 16 is
            // OleDbType.VarWChar. Values past 23 fall outside the 24-entry table, and the indexing
            // throws IndexOutOfRangeException.
            return db_to_oleDb[(int) type];
        }

        private SqlDbType ToSqlDbType(DbType type)
        {
            // VarNumeric (21) is rejected before the lookup. For other values the lookup works
            // like the OLE DB one, for example DbType.Int32 (11) gives SqlDbType.Int.
            if (type == DbType.VarNumeric)
            {
                throw new NotSupportedException("LE_DataParameterSurrogate_CannotMapVarNumeric");
            }
            return db_to_sqlDb[(int) type];
        }

        TypeCode IConvertible.GetTypeCode()
        {
            return TypeCode.Object;
        }

        /// <summary>
        /// Every primitive conversion throws. Only ToString, which returns the name, and ToType to
        /// a provider parameter type are supported.
        /// </summary>
        bool IConvertible.ToBoolean(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        byte IConvertible.ToByte(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        char IConvertible.ToChar(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        DateTime IConvertible.ToDateTime(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        decimal IConvertible.ToDecimal(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        double IConvertible.ToDouble(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        short IConvertible.ToInt16(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        int IConvertible.ToInt32(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        long IConvertible.ToInt64(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        sbyte IConvertible.ToSByte(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        float IConvertible.ToSingle(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        string IConvertible.ToString(IFormatProvider provider)
        {
            return this.name;
        }

        object IConvertible.ToType(Type conversionType, IFormatProvider provider)
        {
            object obj1 = null;
            // The comparison is on the exact type, so a subclass of OleDbParameter or
            // SqlParameter, like any other target, ends in InvalidCastException.
            if (conversionType == typeof(OleDbParameter))
            {
                // Example: a surrogate named "@ID" with DbType.Int32 and size 0 becomes an
                // OleDbParameter of OleDbType.Integer with size 0. Its direction, source column
                // and version are then copied over.
                OleDbParameter parameter1 = new OleDbParameter(this.name, this.ToOleDbType(this.type), this.sizeBytes);
                obj1 = this.InitializeAdditionalProperties(parameter1);
            }
            else if (conversionType == typeof(SqlParameter))
            {
                SqlParameter parameter2 = new SqlParameter(this.name, this.ToSqlDbType(this.type), this.sizeBytes);
                obj1 = this.InitializeAdditionalProperties(parameter2);
            }
            else
            {
                throw new InvalidCastException();
            }
            return obj1;
        }

        ushort IConvertible.ToUInt16(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        uint IConvertible.ToUInt32(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }

        ulong IConvertible.ToUInt64(IFormatProvider provider)
        {
            throw new InvalidCastException();
        }


        /// <summary>
        /// Both tables are indexed by the numeric DbType value, 0 through 23, in enumeration order.
        /// Several DbTypes share one SQL type, for example Date, DateTime and Time all map to
        /// SqlDbType.DateTime.
        /// </summary>
        private static readonly OleDbType[] db_to_oleDb = new OleDbType[] { OleDbType.VarChar, OleDbType.VarBinary, OleDbType.UnsignedTinyInt, OleDbType.Boolean, OleDbType.Currency, OleDbType.DBDate, OleDbType.DBTimeStamp, OleDbType.Decimal, OleDbType.Double, OleDbType.Guid, OleDbType.SmallInt, OleDbType.Integer, OleDbType.BigInt, OleDbType.Variant, OleDbType.TinyInt, OleDbType.Single, OleDbType.VarWChar, OleDbType.DBTime, OleDbType.UnsignedSmallInt, OleDbType.UnsignedInt, OleDbType.UnsignedBigInt, OleDbType.VarNumeric, OleDbType.Char, OleDbType.WChar };
        private static readonly SqlDbType[] db_to_sqlDb = new SqlDbType[] { SqlDbType.VarChar, SqlDbType.VarBinary, SqlDbType.SmallInt, SqlDbType.Bit, SqlDbType.Money, SqlDbType.DateTime, SqlDbType.DateTime, SqlDbType.Decimal, SqlDbType.Float, SqlDbType.UniqueIdentifier, SqlDbType.SmallInt, SqlDbType.Int, SqlDbType.BigInt, SqlDbType.Variant, SqlDbType.TinyInt, SqlDbType.Real, SqlDbType.NVarChar, SqlDbType.DateTime, SqlDbType.Int, SqlDbType.BigInt, SqlDbType.BigInt, SqlDbType.BigInt, SqlDbType.Char, SqlDbType.NChar };

    }
}
