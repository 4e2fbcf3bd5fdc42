/*
 * Collects helpers for the Util class. It strips text down to safe characters and compares plugins
 * by name. It supplies a property-grid drop-down editor for work order summary templates and
 * extracts icons through Shell32, always cloning each native handle and destroying the original.
 * UltraGrid cell comparers parse cell text as dates or integers and fall back to plain string
 * order, and a grid filter condition lets every row pass. An enum converter maps enum members to
 * and from their DescriptionAttribute text, sending texts that start with the A.W.A(73687) value
 * through _ControlText.GetLocalizedText.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.ComponentModel;
using System.Collections;
using System.IO;
using System.Drawing;
using Microsoft.Win32;

//CSLA stuff
using CSLA;

//Infragistics stuff
using Infragistics.Win.UltraWinGrid;

//log4net
using log4net;

//GarroNex BLL
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    public partial class Util
    {

        internal static string RemoveSpecialCharacters(string text)
        {
            // Keeps only ASCII letters, digits, periods and underscores, so "My File-1.txt"
            // becomes "MyFile1.txt".
            return Regex.Replace(text, @"[^0-9a-zA-Z\._]", "", RegexOptions.IgnoreCase);
        }



        #region GarroNexPluginSorter

        /// <summary>
        /// Has the shape of a Comparison delegate for sorting plugin lists, using culture-sensitive
        /// string ordering of PluginName.
        /// </summary>
        private static int ComparePluginsByName(GarroNex.PlugIn.IGarroNexPlugin first, GarroNex.PlugIn.IGarroNexPlugin second)
        {
            return first.PluginName.CompareTo(second.PluginName);
        }
        #endregion


        /// <summary>
        /// Property-grid editor that edits a string template by hosting a WorkorderSummaryTemplate
        /// control in the grid's drop-down area.
        /// </summary>
        public class WorkorderTemplateEditor : System.Drawing.Design.UITypeEditor
        {
            public WorkorderTemplateEditor()
                : base()
            {
            }



            public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
            {
                return System.Drawing.Design.UITypeEditorEditStyle.DropDown;
            }

            /// <summary>
            /// Without an editor service the incoming value is returned unchanged. Otherwise
            /// DropDownControl blocks until the drop-down closes, and whatever template text the
            /// control then holds becomes the new value. The value must be a string or null because
            /// of the cast.
            /// </summary>
            public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, System.IServiceProvider provider, object value)
            {
                // get editor service
                System.Windows.Forms.Design.IWindowsFormsEditorService edSvc =
                    provider.GetService(typeof(System.Windows.Forms.Design.IWindowsFormsEditorService))
                        as System.Windows.Forms.Design.IWindowsFormsEditorService;

                // validate
                if (edSvc != null)
                {
                    // create ui
                    WorkorderSummaryTemplate ui = new WorkorderSummaryTemplate();

                    // set template to edit
                    ui.WorkorderSummaryTemplateToEdit = (string)value;
                    ui._wfes = edSvc;

                    // display modal dialog
                    edSvc.DropDownControl(ui);

                    // update value
                    value = ui.WorkorderSummaryTemplateToEdit;
                }

                // return value
                return value;
            }
        }//end of class


        //===============================================================
        //Handler for extracting icons from file/extension
        public class IconHandler
        {
            /// <summary>
            ///  Win32 function to get icons from dll or exe files
            /// </summary>
            /// <param name="lpszFile">File to extract icons from.</param>
            /// <param name="nIconIndex">Index to extract, -1 to get count.</param>
            /// <param name="phiconLarge">Large icons.</param>
            /// <param name="phiconSmall">Small icons.</param>
            /// <param name="nIcons">Number of icons to extract.</param>
            /// <returns>Icon count, or number of icons extracted.</returns>
            [DllImport("Shell32", EntryPoint = "ExtractIconEx", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
            internal static extern int ExtractIconEx([MarshalAs(UnmanagedType.LPTStr)] string lpszFile, int nIconIndex, IntPtr[] phiconLarge, IntPtr[] phiconSmall, int nIcons);

            [DllImport("User32", EntryPoint = "DestroyIcon")]
            private static extern bool DestroyIcon(IntPtr hIcon);

            /// <summary>
            /// Icon.FromHandle does not take ownership of the native handle, so the icon is cloned
            /// into a managed copy and the original handle is destroyed. The caller owns the
            /// returned Icon.
            /// </summary>
            private static Icon OwnedIcon(IntPtr hIcon)
            {
                Icon ic = (Icon)Icon.FromHandle(hIcon).Clone();
                DestroyIcon(hIcon);
                return ic;
            }

            /// <summary>
            /// Get icon list from file
            /// </summary>
            /// <param name="Filename">Name including path to file</param>
            /// <param name="Size">Small/large icons</param>
            /// <returns>Icon stream</returns>
            public static Icon[] IconsFromFile(string Filename, IconSize Size)
            {
                //Get number of icons
                int nIcons = ExtractIconEx(Filename, -1, null, null, 0);

                //Create placeholders
                IntPtr[] shIcons = new IntPtr[nIcons];

                //Get the icons
                if (Size == IconSize.Large)
                {
                    int r = ExtractIconEx(Filename, 0, shIcons, null, nIcons);
                }
                else
                {
                    int r = ExtractIconEx(Filename, 0, null, shIcons, nIcons);
                }

                //Create icon streams
                Icon[] icons = new Icon[nIcons];
                // A file reporting zero icons yields an empty array. In small mode the handles
                // came from the small-icon slot, so the same loop serves both sizes.
                for (int i = 0; i < nIcons; i++)
                {
                    icons[i] = OwnedIcon(shIcons[i]);
                }
                return icons;
            }


            /// <summary>
            /// Get icon from file
            /// </summary>
            /// <param name="Filename">Name including path to file</param>
            /// <param name="Size">Small/large icons</param>
            /// <param name="Index">Index of icon to return</param>
            /// <returns>Icon</returns>
            public static Icon IconFromFile(string Filename, IconSize Size, int Index)
            {
                // A missing file returns null before any Shell32 call.
                if (!File.Exists(Filename))
                    return null;

                int nIcons = ExtractIconEx(Filename, -1, null, null, 0);
                // Indexes run from zero, so a file with 3 icons returns null for Index 3 or above.
                if (nIcons <= Index)
                    return null;

                //Create placeholders
                IntPtr[] phIcon = new IntPtr[1];

                //Get the icons
                if (Size == IconSize.Large)
                {
                    int r = ExtractIconEx(Filename, Index, phIcon, null, 1);
                }
                else
                {
                    int r = ExtractIconEx(Filename, Index, null, phIcon, 1);
                }
                return OwnedIcon(phIcon[0]);
            }


            /// <summary>
            /// Identify large/small icon from file extension
            /// </summary>
            /// <param name="Extension">The extension(without '.')</param>
            /// <param name="Size">Small/large icon</param>
            /// <returns>Associated icon, null on failure</returns>
            public static Icon IconFromExtension(string Extension, IconSize Size)
            {
                // Follows HKCR\.ext, whose default value names a class key, then that key's
                // DefaultIcon default value of the form "path,index". Any exception on the way,
                // such as from an empty Extension or a missing extension key, is caught and yields
                // null.
                try
                {
                    //Add '.' if missing
                    if (Extension[0] != '.')
                        Extension = '.' + Extension;

                    //Access registry
                    RegistryKey rkRoot = Registry.ClassesRoot;
                    RegistryKey rkExtension = rkRoot.OpenSubKey(Extension);
                    rkExtension.GetValueNames();
                    RegistryKey rkIconPath = rkRoot.OpenSubKey(rkExtension.GetValue("").ToString());
                    if (rkIconPath == null)
                        return null;

                    RegistryKey rkIcon = rkIconPath.OpenSubKey("DefaultIcon");
                    if (rkIcon == null)
                        return null;

                    //Get path and icon index
                    object val = rkIcon.GetValue("");
                    if (val == null)
                        return null;

                    //Parse value string
                    string[] tok = val.ToString().Split(',');
                    // A value with no comma, such as "C:\app\doc.ico", is treated as index 0,
                    // while "C:\app\tool.exe,2" yields the path and index 2.
                    if (tok.Length < 2)
                        tok = new string[] { tok[0], "0" };
                    if (tok[1] == null)
                        tok[1] = "0";

                    //Get icon
                    IntPtr[] large = new IntPtr[1];
                    IntPtr[] small = new IntPtr[1];
                    // Both sizes are extracted at once, and the handle that is not wanted is
                    // destroyed below so only the requested icon survives.
                    int r = ExtractIconEx(tok[0], Convert.ToInt16(tok[1]), large, small, 1);

                    if (Size == IconSize.Small)
                    {
                        DestroyIcon(large[0]);
                        return OwnedIcon(small[0]);
                    }
                    else
                    {
                        DestroyIcon(small[0]);
                        return OwnedIcon(large[0]);
                    }


                }//end try
                catch (Exception)
                {
                    return null;
                }

            }//end of method



        }//end of inner class

        //==========
        /// <summary>
        /// Sorter class for Ultrawingrid that sorts strings by their DateTime values
        /// </summary>
        public class AYStringToDateComparer : System.Collections.IComparer
        {
            /// <summary>
            /// Both arguments must be UltraGridCell objects. Cell text is parsed with
            /// DateTime.Parse under the current culture, and if either cell fails to parse, the
            /// pair is ordered by culture-sensitive string comparison of the raw text instead.
            /// </summary>
            public int Compare(object x, object y)
            {
                UltraGridCell cell1 = (UltraGridCell)x;
                UltraGridCell cell2 = (UltraGridCell)y;
                try
                {
                    System.DateTime d1 = System.DateTime.Parse(cell1.Value.ToString());
                    System.DateTime d2 = System.DateTime.Parse(cell2.Value.ToString());
                    return DateTime.Compare(d1, d2);
                }
                catch
                {
                    return string.Compare(cell1.Value.ToString(), cell2.Value.ToString());
                }
            }
        }//end of class
        //==========

        //==========
        /// <summary>
        /// Sorter class for Ultrawingrid that sorts strings by their int values
        /// </summary>
        public class AYStringToIntComparer : System.Collections.IComparer
        {
            /// <summary>
            /// Parsing as int puts "9" before "10", whereas the string fallback, used when either
            /// cell is not a valid int, would put "10" first.
            /// </summary>
            public int Compare(object x, object y)
            {
                UltraGridCell cell1 = (UltraGridCell)x;
                UltraGridCell cell2 = (UltraGridCell)y;
                try
                {
                    int i1 = int.Parse(cell1.Value.ToString());
                    int i2 = int.Parse(cell2.Value.ToString());
                    if (i1 < i2)
                        return -1;

                    if (i1 > i2)
                        return 1;

                    return 0;
                }
                catch
                {
                    return string.Compare(cell1.Value.ToString(), cell2.Value.ToString());
                }
            }
        }//end of class
        //==========


        [Serializable()]
        public class LetSQLDoItFilterCondition : FilterCondition
        {
            /// <summary>
            /// Passes serialized state to the base so the condition can be rebuilt when
            /// deserialized.
            /// </summary>
            public LetSQLDoItFilterCondition(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
                :base(info, context)
            {

            }

            public LetSQLDoItFilterCondition(UltraGridColumn column, FilterComparisionOperator comparisionOperator, object compareValue)
                : base(column, comparisionOperator, compareValue)
            {

            }



            /// <summary>
            /// Every row passes, so the grid hides no rows itself. The column, operator and compare
            /// value stored through the base constructor stay on the condition.
            /// </summary>
            public override bool MeetsCriteria(UltraGridRow row)
            {
                //always return true regardless of the settings
                return true;
            }



        }


        /// <summary>
        /// Bundles the arguments passed when a plugin menu option is activated.
        /// </summary>
        public struct PluginMenuOptionData
        {
            //Used with toolstrip activation of plugin features
            public bool bIsSingleObject;
            public RootObjectTypes oType;
            public object oAyaObject;
            public List<Guid> objectIDList;

            /// <summary>
            /// Stores the arguments as given. IDList is a reference, so later changes to that list
            /// show through objectIDList.
            /// </summary>
            public PluginMenuOptionData(bool SingleObject, RootObjectTypes ObjectType, object AyaObject, List<Guid> IDList)
            {
                bIsSingleObject = SingleObject;
                oType = ObjectType;
                oAyaObject = AyaObject;
                objectIDList = IDList;
            }

    
        }


        /// <summary>
        /// Special enum converter that will show a description value for enums that have a DescriptionAttribute
        /// </summary>
        public class EnumDescConverter : EnumConverter
        {
            /// <summary>
            /// The enum type being converted, used for name lookups in ConvertTo and ConvertFrom.
            /// </summary>
            protected Type myVal;
            public EnumDescConverter(Type type) : base(type)
            {
                myVal = type;
            }

            /// <summary>
            /// Finds the enum field named by value.ToString() and reads its first
            /// DescriptionAttribute. A description starting with the A.W.A(73687) value has that
            /// text removed and the rest looked up through _ControlText.GetLocalizedText, while any
            /// other description is returned as written.
            /// </summary>
            public static string GetEnumDescription(Enum value)
            {
                System.Reflection.FieldInfo fi = value.GetType().GetField(value.ToString());
                System.ComponentModel.DescriptionAttribute[] attributes = ((DescriptionAttribute[])(fi.GetCustomAttributes(typeof(DescriptionAttribute), false)));

                //If the DescriptionAttribute doesn't exist, just return the string version
                //of the value (because that's what an enum does)
                int i = attributes.Length;
                if (i == 0)
                {
                    return value.ToString();
                }
                else
                {
                    //Return the first description attribute that mathces
                    if (attributes[0].Description.StartsWith(global::A.W.A(73687)))
                    {
                        return _ControlText.GetLocalizedText(attributes[0].Description.Replace(global::A.W.A(73687), ""));//parse the localized text using the current language
                    }
                    else
                    {
                        return attributes[0].Description;
                    }
                }
            }

            //Overloaded GetEnumDescription to handle enums passed by name instead of value
            public static string GetEnumDescription(Type value, string name)
            {
                // Same lookup as the Enum overload but starting from a member name, so an enum
                // with no description on that member returns the name itself.
                System.Reflection.FieldInfo fi = value.GetField(name);
                System.ComponentModel.DescriptionAttribute[] attributes = ((System.ComponentModel.DescriptionAttribute[])(fi.GetCustomAttributes(typeof(DescriptionAttribute), false)));

                if (attributes.Length > 0)
                {
                    if (attributes[0].Description.StartsWith(global::A.W.A(73687)))
                    {
                        return _ControlText.GetLocalizedText(attributes[0].Description.Replace(global::A.W.A(73687), ""));//parse the localized text using the current language
                    }
                    else
                    {
                        return attributes[0].Description;
                    }
                }
                else
                {
                    //if no description attribute is present, return the enum name as it appears
                    return name;
                }
            }
            /// <summary>
            /// Scans the type's public fields in order and returns the first member whose localized
            /// description, plain description or name equals the input. For a prefixed description
            /// only the localized text is compared, not the raw description. If nothing matches,
            /// the input string itself is returned, not an enum value.
            /// </summary>
            public static object GetEnumValue(Type value, string description)
            {
                System.Reflection.FieldInfo[] fields = value.GetFields();

                foreach (System.Reflection.FieldInfo field in fields)
                {
                    System.ComponentModel.DescriptionAttribute[] attributes = ((System.ComponentModel.DescriptionAttribute[])(field.GetCustomAttributes(typeof(DescriptionAttribute), false)));
                
                    int i = attributes.Length;
                    if (attributes.Length > 0)
                    {
                        if (attributes[0].Description.StartsWith(global::A.W.A(73687)))
                        {
                            if (_ControlText.GetLocalizedText(attributes[0].Description.Replace(global::A.W.A(73687), "")) == description)
                            {
                                // For a static enum field GetValue ignores its target argument, so
                                // passing the name here still yields the member's value.
                                return field.GetValue(field.Name);
                            }
                        }
                        else if (attributes[0].Description == description)
                        {
                            return field.GetValue(field.Name);
                        }
                    }
                    // The name check runs even after a description mismatch, so member WorkOrder
                    // with description "Work order" matches both "Work order" and "WorkOrder".
                    if (field.Name == description)
                    {
                        return field.GetValue(field.Name);
                    }
                }

                return description;
            }

            /// <summary>
            /// An enum value becomes its description, and a string is treated as a member name of
            /// myVal and turned into that member's description. Every other case goes to
            /// EnumConverter.
            /// </summary>
            public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
            {
                if (value as Enum != null && destinationType == typeof(string))
                {
                    return GetEnumDescription((Enum)value);
                }
                else if (value is string && destinationType == typeof(string))
                {
                    return GetEnumDescription(myVal,(string)value);
                }

                return base.ConvertTo(context, culture, value, destinationType);
            }

            /// <summary>
            /// A string becomes the matching enum value, or comes back unchanged when none matches.
            /// An Enum input becomes its description string rather than a value.
            /// </summary>
            public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
            {
                if (value is string)
                {
                    return GetEnumValue(myVal, (string)value);
                }
                else if (value is Enum)
                {
                    return GetEnumDescription((Enum)value);
                }
                
                return base.ConvertFrom(context, culture, value);
            }

        }

        /// <summary>
        /// Chooses which ExtractIconEx output array IconHandler reads or keeps.
        /// </summary>
        public enum IconSize : uint
        {
            Small = 0,
            Large = 1
        }
    }//end of class
}//end of namespace
