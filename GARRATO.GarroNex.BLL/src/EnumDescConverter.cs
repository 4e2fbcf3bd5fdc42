/*
 * Converts enum values to and from display text using the DescriptionAttribute on each enum field,
 * falling back to the field name. A description prefixed "LT:" is a localized text key and is
 * shown in the current language. Describe is the one rule shared by the forward lookups (by value
 * or by name) and by the reverse lookup GetEnumValue, so text produced for a member maps back to
 * that member. ConvertTo and ConvertFrom route to these lookups, using the enum type given to the
 * constructor.
 */
using System;
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Enum converter that shows the DescriptionAttribute of an enum value;
    /// a description starting with "LT:" is a localized text key and is shown localized
    /// </summary>
    public class EnumDescConverter : EnumConverter
    {
        protected Type myVal;
        public EnumDescConverter(Type type) : base(type)
        {
            myVal = type;
        }

        private static string Describe(DescriptionAttribute[] attributes, string name)
        {
            if (attributes.Length == 0)
                return name;
            // Only the first attribute counts. For example, "LT:Status.Open" is looked up as the
            // key "Status.Open".
            if (attributes[0].Description.StartsWith("LT:"))
                return LocalizedTextTable.GetLocalizedTextDirect(attributes[0].Description.Replace("LT:", ""));
            return attributes[0].Description;
        }

        public static string GetEnumDescription(Enum value)
        {
            // A value with no matching field, such as a number outside the enum or a combined
            // flags value, has no field to read, so its plain text is returned.
            System.Reflection.FieldInfo fi = value.GetType().GetField(value.ToString());
            if (fi == null)
                return value.ToString();
            return Describe((DescriptionAttribute[])fi.GetCustomAttributes(typeof(DescriptionAttribute), false), value.ToString());
        }

        public static string GetEnumDescription(Type value, string name)
        {
            System.Reflection.FieldInfo fi = value.GetField(name);
            return Describe((DescriptionAttribute[])fi.GetCustomAttributes(typeof(DescriptionAttribute), false), name);
        }

        /// <summary>
        /// Reverse of the description lookup: the value whose description or name matches
        /// </summary>
        public static object GetEnumValue(Type value, string description)
        {
            // Each public static field is one enum member. The comparison uses the localized
            // description, so text shown in the current language maps back, and the bare member
            // name matches too. With no match, the input string itself is returned rather than an
            // enum value.
            foreach (System.Reflection.FieldInfo field in value.GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
            {
                if (Describe((DescriptionAttribute[])field.GetCustomAttributes(typeof(DescriptionAttribute), false), field.Name) == description || field.Name == description)
                    return field.GetValue(null);
            }
            return description;
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (value is Enum && destinationType == typeof(string))
                return GetEnumDescription((Enum)value);
            // A string asked for as a string is taken as a member name of the enum type and turned
            // into its description.
            if (value is string && destinationType == typeof(string))
                return GetEnumDescription(myVal, (string)value);
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
                return GetEnumValue(myVal, (string)value);
            return base.ConvertFrom(context, culture, value);
        }
    }
}
