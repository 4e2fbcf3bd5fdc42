using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnHeader = Infragistics.Win.UltraWinGrid.ColumnHeader;

namespace GarroNex
{
    /// <summary>
    /// Util members that forms call and no file held: grid header hit tests, the forms'
    /// customization without a toolbar, number formats, grid layout keys and enum display names.
    /// </summary>
    public partial class Util
    {
        /// <summary>The band whose column header was right clicked, or null.</summary>
        public static UltraGridBand BandRightClicked(UltraGrid Grid, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
                return null;
            ColumnHeader h = HeaderAt(Grid, e);
            return h == null ? null : h.Band;
        }

        /// <summary>The key of the column whose header was left clicked, or null.</summary>
        public static string HeaderClicked(UltraGrid Grid, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left)
                return null;
            ColumnHeader h = HeaderAt(Grid, e);
            return h == null ? null : h.Column.Key;
        }

        private static ColumnHeader HeaderAt(UltraGrid Grid, MouseEventArgs e)
        {
            if (Grid.DisplayLayout.UIElement == null)
                return null;
            UIElement element = Grid.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
            if (element == null)
                return null;
            HeaderUIElement he = element.GetAncestor(typeof(HeaderUIElement)) as HeaderUIElement;
            return he == null ? null : he.Header;
        }

        /// <summary>Loads a form's saved size and position (forms without a toolbar).</summary>
        public static void LoadFormCustomization(string FormName, Form TheForm)
        {
            LoadFormCustomization(FormName, TheForm, null, false);
        }

        /// <summary>Saves a form's size and position (forms without a toolbar).</summary>
        public static void SaveFormCustomization(string FormName, Form TheForm)
        {
            SaveFormCustomization(FormName, TheForm, null, false);
        }

        /// <summary>Format of decimal entry columns (all significant digits).</summary>
        public static string DecimalMaskEdit
        {
            get { return Resources.DecimalEntryMaskFormat; }
        }

        /// <summary>Formats that grid columns use.</summary>
        public class Resources
        {
            public const string DecimalEntryMaskFormat = "g29";
        }

        /// <summary>Keys under which grid layouts are saved.</summary>
        public class LayoutClass
        {
            public const string Workorder = "Workorder";
        }

        /// <summary>
        /// The display name of a value of a business layer enum given by its type name (its
        /// localized description), or the number when the type is not known.
        /// </summary>
        public static string GetNonBizName(string EnumName, int Value)
        {
            Type t = typeof(RootObjectTypes).Assembly.GetType(typeof(RootObjectTypes).Namespace + "." + EnumName);
            if (t == null || !t.IsEnum || !Enum.IsDefined(t, Value))
                return Value.ToString();
            return EnumDescConverter.GetEnumDescription((Enum)Enum.ToObject(t, Value));
        }
    }
}
