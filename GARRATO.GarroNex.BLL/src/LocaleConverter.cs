/*
 * Supplies a string type converter whose standard values are the Locale of each entry in
 * LocaleList, loaded once when the converter is built. Strings pass through unchanged in both
 * directions, and a null incoming value becomes an empty string.
 */
using System;
using System.Collections;
using System.Globalization;
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    public class LocaleConverter : StringConverter
    {
        private LocaleList mList;

        public LocaleConverter() : base()
        {
            mList = LocaleList.GetList();
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // Capacity matches the list count, giving one locale string per entry in list order.
            ArrayList alValue = new ArrayList(mList.Count);
            foreach (LocaleList.LocaleListInfo UserInfo in mList)
            {
                alValue.Add(UserInfo.Locale);
            }
            return new StandardValuesCollection(alValue);
        }

        public override object ConvertTo(
            ITypeDescriptorContext context,
            CultureInfo culture,
            object value,
            Type destinationType)
        {
            if (destinationType == typeof(string) && value is string)
            {
                return value;
            }
            // Non-string values or other target types fall back to the base StringConverter.
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(
            ITypeDescriptorContext context,
            CultureInfo culture,
            object value)
        {
            // Null maps to an empty string instead of reaching the base converter.
            if (value == null)
                return "";
            if (value is string)
                return value;
            return base.ConvertFrom(context, culture, value);
        }

    }
}
