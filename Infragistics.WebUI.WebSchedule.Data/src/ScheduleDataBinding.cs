using System;
using System.ComponentModel;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebSchedule;

namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// Base of the data bindings (activity, appointment, variance, recurrence, resource): which
	/// columns of a data source fill which properties of the schedule's objects, and how those
	/// objects are made. (Written from its subclasses and WebScheduleGenericDataProvider.)
	/// </summary>
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public abstract class ScheduleDataBinding : WebObjectBase
	{
		private WebScheduleInfo webScheduleInfo;

		protected ScheduleDataBinding() : base( false )
		{
		}

		/// <summary>The schedule the objects are made for.</summary>
		[Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public WebScheduleInfo WebScheduleInfo
		{
			get { return this.webScheduleInfo; }
			set { this.webScheduleInfo = value; }
		}

		/// <summary>Name of the table or view of the data source the rows come from.</summary>
		[LocalizedCategory( "LC_Data" )]
		[LocalizedDescription( "LD_DataBinding_P_DataMember" )]
		[DefaultValue( "" )]
		[NotifyParentProperty( true )]
		public virtual string DataMember
		{
			get { return this.GetValue( "DataMember", string.Empty ); }
			set { this.SetValue( "DataMember", value ); }
		}

		/// <summary>Name of the column holding each row's version (compared when concurrency checks are on).</summary>
		[LocalizedCategory( "LC_Data" )]
		[LocalizedDescription( "LD_DataBinding_P_TimestampMember" )]
		[DefaultValue( "Timestamp" )]
		[NotifyParentProperty( true )]
		public virtual string TimestampMember
		{
			get { return this.GetValue( "TimestampMember", "Timestamp" ); }
			set { this.SetValue( "TimestampMember", value ); }
		}

		/// <summary>Name of the column holding each row's unique key.</summary>
		public abstract string DataKeyMember { get; set; }

		protected virtual bool ShouldSerializeDataKeyMember()
		{
			return this.DataKeyMember.Length > 0;
		}

		public abstract void ResetDataKeyMember();

		/// <summary>True when any member differs from its default (the binding is then kept with the page).</summary>
		protected virtual bool ShouldSerialize()
		{
			return this.DataMember.Length > 0 || this.ShouldSerializeDataKeyMember();
		}

		/// <summary>Makes the object a row fills.</summary>
		protected internal abstract object CreateInstance();

		/// <summary>Gives an object made by CreateInstance the key of its row.</summary>
		protected internal abstract void SetDataKeyProperty( object instance, object[] keyValue );

		/// <summary>The type of the objects the binding fills.</summary>
		protected internal virtual Type UnderlyingType
		{
			get { return typeof( WebDataObject ); }
		}
	}

	/// <summary>
	/// Marks a binding's column-name property with the property of the schedule object it fills and
	/// the type the column holds. (Written from the bindings that carry it.)
	/// </summary>
	[AttributeUsage( AttributeTargets.Property, AllowMultiple = false, Inherited = true )]
	public sealed class WebScheduleDataBindingAttribute : Attribute
	{
		private readonly Type objectType;
		private readonly string propertyName;
		private readonly Type columnType;

		public WebScheduleDataBindingAttribute( Type objectType, string propertyName, Type columnType )
		{
			this.objectType = objectType;
			this.propertyName = propertyName;
			this.columnType = columnType;
		}

		public Type ObjectType { get { return this.objectType; } }
		public string PropertyName { get { return this.propertyName; } }
		public Type ColumnType { get { return this.columnType; } }
	}
}
