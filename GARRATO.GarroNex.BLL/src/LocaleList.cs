/*
 * Builds a read-only list of every distinct locale code found in the localized text table. GetList
 * passes an empty Criteria to DataPortal.Fetch, which runs DataPortal_Fetch to read one struct per
 * locale; the two Contains overloads then test membership by scanning.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Summary description for LocaleList.
	/// </summary>
	[Serializable()]
	public class LocaleList : ReadOnlyCollectionBase
	{
		#region Business Methods

		#region List and struct
		public LocaleListInfo this[int Item] { get { return (LocaleListInfo)List[Item]; } }

		[Serializable()]
		public struct LocaleListInfo
		{
			internal string mLocale;
			public string Locale { get { return mLocale; } }
			public bool Equals(LocaleListInfo obj)
			{
				return Locale.Equals(obj.Locale);
			}
		}
		public bool Contains(LocaleListInfo obj)
		{
			foreach (LocaleListInfo e in this.List)
				if (e.Equals(obj))
					return true;
			return false;
		}
		/// <summary>
		/// Uses case-sensitive string Equals, so "en" and "EN" are different locales, and a null
		/// name returns false.
		/// </summary>
		public bool Contains(string LocaleName)
		{
			foreach (LocaleListInfo e in this.List)
				if (e.mLocale.Equals(LocaleName))
					return true;
			return false;
		}
		#endregion
		#endregion

		protected LocaleList() { }

		#region Data Access

		/// <summary>
		/// Loads all distinct locales.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			SafeDataReader dr = null;
			try
			{
				// DISTINCT with ORDER BY yields each locale once, in sorted order.
				dr = DBUtil.GetReaderFromSQLString("SELECT DISTINCT aLocale FROM aLocalizedText ORDER BY aLocale");
				while (dr.Read())
				{
					LocaleListInfo lt = new LocaleListInfo();
					lt.mLocale = dr.GetString("aLocale");
					this.InnerList.Add(lt);
				}
			}
			finally
			{
				if (dr != null)
					dr.Close();
			}
		}
		#endregion

		#region Criteria
		[Serializable()]
		class Criteria
		{
			/// <summary>
			/// Carries no data; DataPortal_Fetch ignores it, and it exists only so DataPortal.Fetch
			/// has a criteria object to dispatch on.
			/// </summary>
			public Criteria()
			{

			}
		}
		#endregion

		#region Factory Methods
		public static LocaleList GetList()
		{
			return (LocaleList)DataPortal.Fetch(new Criteria());
		}
		#endregion
	}
}
