using System;
using CSLA;
using System.Collections;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
/// Class to handle portable manipulation of locale files
/// </summary>
	[Serializable()]
	public class LocalePortable
	{
		private ArrayList mItems;
		private string mLocale;


		#region Properties
		public ArrayList Items
		{
			get { return mItems; }
			set { mItems = value; }
		}

		public string Locale
		{
			get { return mLocale; }
			set { mLocale = value; }
		}
		#endregion
	}
}
