using System;
using System.Collections;
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// This class converts between a user displayed name and the Guid ID so users can see names and the business object knows about ID's
    /// </summary>
    public class TaxCodeIDConverter : StringConverter
    {
        #region data members
        private TaxCodeList mList;
        #endregion

        #region Constructor
        public TaxCodeIDConverter()
        {
            //Initialize the list
            mList = TaxCodeList.GetList();
        }
        #endregion

        #region Overridden methods
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            //indicates we do provide a pick list GetStandardValues will be called soon after by the ui of the control using us
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            //provide the list of names
            ArrayList v = new ArrayList(mList.Count + 1);
            //add empty item option
            v.Add("-");

            foreach (TaxCodeList.TaxCodeListInfo d in mList)
            {
                //Can't return a guid cause that's exactly what there whole point of this was, to hide that. So I'm returning the value name
                //and the GUID will be mapped to the property as intended by ConvertFrom below.
                v.Add(d.Name);
            }
            return new StandardValuesCollection(v);
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(String))
            {
                if (value is Guid)
                {
                    string v = "-";

                    if (((Guid)value) == Guid.Empty)
                    {
                        return v;
                    }
                    try
                    {
                        //inthis case the value in targetted property is a Guid and we want to convert it to something meaningful
                        //for th user to see so we return the name associated with that  ID
                        v = mList[((Guid)value)].Name;
                    }
                    catch (Exception ex)
                    {
                        return ex.Message;
                    }
                    return v;
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value == null)
            {
                return Guid.Empty;
            }
            if (value is String)
            {
                //maps whatever the user has chosen (value) and goes through the pick lsit to get the associated
                //GUID ID value and returns it for storage in the property target when the user changes it.
                //So here the value param must have been a user friendly name so we
                //convert it and return the guid for that
                String v = (string)value;
                if (v == "-")
                {
                    return Guid.Empty;
                }
                if (String.IsNullOrEmpty(v))
                {
                    return Guid.Empty;
                }
                else
                {
                    return mList[(String)value].ID;
                }


            }
            return base.ConvertFrom(context, culture, value);
        }
        #endregion
    }//CType
}//ns
