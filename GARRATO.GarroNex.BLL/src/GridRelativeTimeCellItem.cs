using System;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// A string that is for display only, used for relative datetime lists in grid filters
	/// </summary>
	/// <remarks>
	/// </remarks>
	[Serializable()]
	public class GridRelativeTimeCellItem
	{
		private string mDisplay;

		public GridRelativeTimeCellItem(string Display)
		{
			mDisplay = Display;
		}

		public override int GetHashCode()
		{
			return mDisplay.GetHashCode();
		}

		public override bool Equals(object obj)
		{
			GridRelativeTimeCellItem other = obj as GridRelativeTimeCellItem;
			if (other == null) return false;
			return other.Display == this.Display;
		}

		public override string ToString()
		{
			return mDisplay;
		}

		/// <summary>
		/// The string displayed in the UI (name of the object)
		/// </summary>
		/// <value></value>
		/// <returns></returns>
		/// <remarks>
		/// </remarks>
		public string Display
		{
			get {return mDisplay;}
		}
	}
}
