/*
 * Supplies a drop-down of service template descriptions and converts between a template's Guid and
 * its description. The constructor loads one TemplatePickList that GetStandardValues, ConvertTo
 * and ConvertFrom all share. So the list offered, the text shown for a Guid and the Guid found for
 * chosen text all come from the same snapshot taken when the converter is built.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Collections;


namespace GARRATO.GarroNex.BLL
{
    public class TemplateConverter : StringConverter
    {
        TemplatePickList mList;

        public TemplateConverter()
        {
            mList = TemplatePickList.GetList(WorkorderTypes.TemplateService, false);
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // Only descriptions are offered; ConvertFrom later maps the chosen description back to
            // its ID through the same list.
            ArrayList values = new ArrayList(mList.Count + 1);
            foreach (TemplatePickList.TemplatePickListInfo ItemInfo in mList)
            {
                values.Add(ItemInfo.Description);
            }

            return new System.ComponentModel.TypeConverter.StandardValuesCollection(values);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture,
           object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is Guid)
            {
                string strValue = "";
                // Guid.Empty maps to an empty string, so an unset template shows blank instead of
                // going through the lookup.
                if ((Guid)value == Guid.Empty)
                    return strValue;

                try
                {
                    strValue = mList[(Guid)value].Description;
                }
                catch (Exception e)
                {
                    // A failed lookup shows the exception's message as the text instead of
                    // propagating the exception.
                    return e.Message;
                }

                return strValue;

            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (value == null)
            {
                return Guid.Empty;
            }

            if (value is string)
            {
                string tValue = (string)value;
                if (tValue == "-")
                {
                    //prob can't get here but safety
                    return Guid.Empty;
                }
                else if (String.IsNullOrEmpty(tValue))
                {
                    return Guid.Empty;
                }
                // Any other text is treated as a description and looked up in mList to get its ID.
                return (Guid)mList[(string)value].ID;
            }
            return base.ConvertFrom(context, culture, value);
        }




    }
}
