using System;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// A Display and Value combination holder Class  for Grid names/relation possibilities, returned by commands from the list on the object,
	/// or by the 'from grid' option on the object editors, example
	///    Display="some name"  Value="{someguid}"
	/// </summary>
	/// <remarks>
	/// </remarks>
    [Serializable()]	
    public class GridNameValueCellItem : IComparable
	{
        #region Members

        private Guid mValue;
        private String mDisplay;
        private RootObjectTypes mRootObjectType;

        #endregion


        #region Generated Code

        public GridNameValueCellItem(Guid Value, String Display, RootObjectTypes RootObjectType)
        {
            mValue = Value;
            mDisplay = Display;
            mRootObjectType = RootObjectType;
        }

        public override Int32 GetHashCode()
        {
            return Display.GetHashCode();
        }


        // Two items are equal if their display strings match
        public override Boolean Equals(object obj)
        {
            // Handle the first case
            if (obj.GetType() == typeof(String))
                return Display == obj.ToString();

            // Handle the second case
            if (obj.GetType() == typeof(Guid))
                return Value == (Guid)obj;

            // Handle the last case: Object is a GridNameValueCellItem
            return obj.GetType() == typeof(GridNameValueCellItem) && ((GridNameValueCellItem)obj).Display == this.Display;
        }




        public Int32 CompareTo(object obj)
        {
            if (!(obj is GridNameValueCellItem))
                throw new ArgumentException("Object is not a GridNameValueCellItem.");

            GridNameValueCellItem o = (obj as GridNameValueCellItem);

            //if it's 
            //-workorders
            //-workorder quotes
            //-service workorders
            //-preventive maintenance workorders
            //-part inventory adjustments
            //then they are compared as numbers
            //otherwise a compare of the "Display" member
            if (o.RootObjectType == RootObjectTypes.Workorder ||
                o.RootObjectType == RootObjectTypes.WorkorderQuote ||
                o.RootObjectType == RootObjectTypes.WorkorderService ||
                o.RootObjectType == RootObjectTypes.WorkorderPreventiveMaintenance ||
                o.RootObjectType == RootObjectTypes.PartInventoryAdjustment
                )
            {
                //Numeric compare numbers not text
                //problem: numbers longer than int types will throw
                try
                {
                    int iD = int.Parse(o.Display);
                    int iMy = int.Parse(this.Display);
                    if (iMy < iD)
                        return -1;
                    else if (iMy > iD)
                        return 1;
                    else
                        return 0;
                }
                catch
                {
                    //it's not parsable as int so compare as a string after all
                    return this.Display.CompareTo(o.Display);
                }
            }
            else
            {
                return this.Display.CompareTo(o.Display);
            }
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
        public String Display
        {
            get
            {
                return mDisplay;
            }
        }

		/// <summary>
		/// The guid value of this item
		/// </summary>
		/// <value></value>
		/// <returns></returns>
		/// <remarks>
		/// </remarks>
        public Guid Value
        {
            get
            {
                return mValue;
            }
        }

		/// <summary>
		/// The originator object type
		/// </summary>
		/// <value></value>
		/// <returns></returns>
		/// <remarks>
		/// </remarks>
        public RootObjectTypes RootObjectType
        {
            get
            {
                return mRootObjectType;
            }
        }

        #endregion
    }
}
