/*
 * Wraps a provider parameter and passes every member straight through to it, except the Value
 * setter, which first applies the special rule given at construction. Under TreatNullAsMaxDate,
 * assigning null stores 31 Dec 9999 23:59:59 instead, so the database receives a concrete date
 * rather than a null.
 */
namespace Infragistics.WebUI.Data
{
	using System.Data;

	/// <summary>
	/// This class wraps a IDbDataParameter and catches the setting of Value property
	/// and changes values appropriately according to the special rule binding with the parameter.
	/// </summary>
	internal class DataParameterSpecialRuleAdapter : IDbDataParameter, IDataParameter 
	{
		/// <summary>
		/// Set only in the constructor and exposed without a setter, so the rule cannot change for
		/// the life of the wrapper.
		/// </summary>
		private OperationContext.ParameterEntry.SpecialRule specialRule;
		private IDbDataParameter impl;

		public DataParameterSpecialRuleAdapter(IDbDataParameter innerImpl, OperationContext.ParameterEntry.SpecialRule specialRule) 
		{
			this.impl = innerImpl;
			this.specialRule = specialRule;
		}

		#region Internal Members

		internal OperationContext.ParameterEntry.SpecialRule SpecialRule
		{
			get { return this.specialRule; }
		}

		#endregion

		#region IDataParameter Members
		public System.Data.DbType DbType 
		{
			get{ return this.impl.DbType; }
			set{ this.impl.DbType = value; }
		}

		public System.Data.ParameterDirection Direction 
		{
			get{ return this.impl.Direction; }
			set{ this.impl.Direction = value; }
		}

		public bool IsNullable
		{
			get{ return this.impl.IsNullable; }
		}

		public string ParameterName 
		{
			get{ return this.impl.ParameterName; }
			set{ this.impl.ParameterName = value; }
		}

		public object Value 
		{
			get{ return this.impl.Value; }
			// This is where the special rule is taken into account.
			set
			{
				// Only a C# null triggers the substitution; DBNull.Value, and any value under
				// another rule, goes through unchanged.
				if ( this.specialRule == OperationContext.ParameterEntry.SpecialRule.TreatNullAsMaxDate &&
						null == value ) {
					// Milliseconds are zero, so this is the last whole second in DateTime's year
					// range.
					this.impl.Value = new System.DateTime( 9999, 12, 31, 23, 59, 59, 0 );
				}
				else {
					this.impl.Value = value;
				}
			}
		}
	

		public string SourceColumn 
		{
			get{ return this.impl.SourceColumn; }
			set{ this.impl.SourceColumn = value; }
		}

		public System.Data.DataRowVersion SourceVersion 
		{
			get{ return this.impl.SourceVersion; }
			set{ this.impl.SourceVersion = value; }
		}
        #endregion 

		#region IDbDataParameter Members

		public byte Precision 
		{
			get{ return this.impl.Precision; }
			set{ this.impl.Precision = value; }
		}

		public byte Scale 
		{
			get{ return this.impl.Scale; }
			set{ this.impl.Scale = value; }
		}

		public int Size 
		{
			get{ return this.impl.Size; }
			set{ this.impl.Size = value; }
		}
        #endregion 
	}
}
