/*
 * Holds application-wide static UI state and uses it to restore, save and localize forms,
 * toolbars, grids, tabs and dock panes. InitUtil runs first: it reads the command line for the
 * font switch, stores the main form and error icon, and builds PrivateColumns.
 * SaveFormCustomization writes window size, position, splitter values and toolbar docking as XML
 * into the per-form entry returned by GetFormSettings. LoadFormCustomization applies that entry's
 * LayoutDS tables "Main" and "Toolbars" back onto a form. Localization swaps captions or keys
 * prefixed "GridFormat" or "Localize" for text from _ControlText, and GridPreLocalize adds the
 * "GridFormat" prefix that LocalizeGrid later removes.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.IO;
using System.Text;
using System.Xml;
using GarroNex.PlugIn;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Data;
using System.Reflection;
using System.Drawing;
using System.Data.SqlTypes;

using log4net;

using GARRATO.GarroNex.BLL;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinScrollBar;
using GarroNex;

namespace GarroNex
{
    /// <summary>
    /// 
    /// </summary>
    public partial class Util
    {

        #region Fields And Constants

        /// <summary>
        /// Logger for the declaring type, resolved once through reflection when the class is first
        /// used.
        /// </summary>
        private readonly static ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        /// <summary>
        /// _FormSettings is the current user's collection that GetFormSettings reads and adds to,
        /// and it must be assigned before any form layout call. _FormSettingsDefault is the
        /// fallback source used for non-admin users.
        /// </summary>
        internal static UIUserGridLastViews _GridLayouts = null;
        internal static UIUserFormSettings _FormSettings = null;
        internal static UIUserFormSettings _FormSettingsDefault = null;
        /// <summary>
        /// Column captions that GridPreLocalize leaves without a prefix. Only the keys matter,
        /// because every value is 0. A non-null value also tells InitUtil that it has already run.
        /// </summary>
        public static Hashtable PrivateColumns = null;
        /// <summary>
        /// Bitmap of the default ErrorProvider icon, set once by InitUtil.
        /// </summary>
        private static Bitmap _ErrorIcon = null;

        public static Global GlobalSettings = null;
        public static GARRATO.GarroNex.BLL.Region RegionalSettings = null;

        public static Guid CurrentUserDefaultPartWarehouseID = Guid.Empty;

        public static bool CurrentUserIsAdminType = false;

        /// <summary>
        /// Source of every localized string in this class. It is dereferenced without a null check,
        /// so it must be set before any Localize call.
        /// </summary>
        internal static LocalizedTextTable _ControlText = null;

        internal static Form1 _MainForm = null;

        public static string TempFolder = "";

        public static bool pluginsLoaded = false;

        /// <summary>
        /// Of these style values, the shown code applies _tbtStyle and _tButtonUseTheme to toolbar
        /// managers in Localize, and _scrollBarViewStyle to grids in LocalizeGrid.
        /// </summary>
        private static UltraExplorerBarViewStyle _eBarStyle = UltraExplorerBarViewStyle.Default;
        private static UIElementButtonStyle _eButtonStyle = UIElementButtonStyle.Default;
        private static DefaultableBoolean _tButtonUseTheme = DefaultableBoolean.True;
        private static EmbeddableElementDisplayStyle _eClientDisplayStyle = EmbeddableElementDisplayStyle.Default;
        private static ToolbarStyle _tbtStyle = ToolbarStyle.Default;
        private static ScrollBarViewStyle _scrollBarViewStyle = ScrollBarViewStyle.Default;

        /// <summary>
        /// Defaults to true and is cleared by InitUtil when the "c101" argument is present.
        /// </summary>
        public static bool fixFonts = true;

        private static List<IGarroNexPlugin> GarroNexPlugins = null;

        //contains list of plugin paths for a given plugin so we can 
        //refer to them at a later time, e.g.: launching the plugin web pages
        private static Dictionary<string, List<string>> PluginPaths = null;

        private static bool sortingPluginsDisplayed = false;

        private static Comparison<IGarroNexPlugin> comparisonOfDisplayOrder;
        #endregion Fields And Constants



        #region Constructor

        /// <summary>
        /// 
        /// </summary>
        public Util() { }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="form1"></param>
        public static void InitUtil(Form1 form1)
        {
            //Fix fonts for certain machines with strange font issues
            Util.fixFonts = true;
            // The argument list includes the executable path as its first entry. The test
            // lowercases each argument, so "C101" matches too.
            foreach (string arg in System.Environment.GetCommandLineArgs())
            {
                if (arg.ToLowerInvariant() == "c101")
                {
                    // One match is enough, so the loop stops at the first.
                    Util.fixFonts = false;
                    break;
                }

            }

            // Once PrivateColumns exists, later calls stop here, so _MainForm and _ErrorIcon keep
            // their first values while fixFonts is still checked again on every call.
            if (PrivateColumns != null)
                return;


            // Get global error icon
            _MainForm = form1;
            // Creates a throwaway ErrorProvider only to copy its default icon into a bitmap.
            _ErrorIcon = new ErrorProvider().Icon.ToBitmap();


            // Hashtable.Add throws ArgumentException on a duplicate key, so each name may appear
            // only once. Lookups with the default comparer are case-sensitive, so "cache" would
            // not count as private.
            PrivateColumns = new Hashtable();
            //System column names which are treated as PrivateColumn. They are not diplayed in grids.
            PrivateColumns.Add("Cache", 0);
            PrivateColumns.Add("ChildObjects", 0);
            PrivateColumns.Add("this", 0);
            PrivateColumns.Add("RowOID", 0);
            PrivateColumns.Add("FullText", 0);
            PrivateColumns.Add("FullNameText", 0);
            PrivateColumns.Add("ADRESS_TEXT", 0);
            PrivateColumns.Add("LastUpdateTime", 0);
            PrivateColumns.Add("LastUpdateMichine", 0);
            PrivateColumns.Add("UpdateUser", 0);
            PrivateColumns.Add("TimeStamp", 0);
            PrivateColumns.Add("DTSUpdated", 0);
            PrivateColumns.Add("EMPLOYEE_CODE", 0);
            PrivateColumns.Add("FullEmployeeName", 0);
            PrivateColumns.Add("USE_VEHICLE", 0);
            PrivateColumns.Add("IsDirty", 0);

        }
        #endregion Constructor


        #region Public Methods


        /// <summary>
        /// Get Form settings for the specified "FormName"
        /// </summary>
        /// <param name="FormName"></param>
        /// <returns></returns>
        public static UIUserFormSetting GetFormSettings(string FormName)
        {
            // Looks first in the user's own settings and returns a hit directly. Every other path
            // adds the result to _FormSettings, so the next call for the same name ends here.
            if (_FormSettings.Contains(FormName))
            {
                return _FormSettings[FormName];
            }

            // Admins never receive defaults. A missing entry for them always becomes a new entry
            // keyed by FormName.
            if (User.IsAdmin == false)
            {
                if (_FormSettingsDefault.Contains(FormName))
                {
                    // For a non-admin, a default entry for this name is added to the user's
                    // collection and returned. Example: "Orders" missing for the user but present
                    // in the defaults yields the default layout.
                    return _FormSettings.Add(_FormSettingsDefault[FormName]);
                }
            }

            return _FormSettings.Add(FormName);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="FormName"></param>
        /// <param name="TheForm"></param>
        /// <param name="TheToolBarManager"></param>
        /// <param name="ToolBarOnly"></param>
        public static void LoadFormCustomization(string FormName, Form TheForm, UltraToolbarsManager TheToolBarManager, bool ToolBarOnly)
        {
            // These split values are local and discarded, because callers of this overload have no
            // splitters to restore.
            int Split1 = 0;
            int Split2 = 0;
            LoadFormCustomization(FormName, TheForm, TheToolBarManager, ToolBarOnly, ref Split1, ref Split2);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="FormName"></param>
        /// <param name="TheForm"></param>
        /// <param name="TheToolBarManager"></param>
        /// <param name="ToolBarOnly"></param>
        /// <param name="Split1"></param>
        public static void LoadFormCustomization(string FormName, Form TheForm, UltraToolbarsManager TheToolBarManager, bool ToolBarOnly, ref int Split1)
        {
            // Split2 is filled in by the full overload but then dropped.
            int Split2 = 0;
            LoadFormCustomization(FormName, TheForm, TheToolBarManager, ToolBarOnly, ref Split1, ref Split2);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="FormName"></param>
        /// <param name="TheForm"></param>
        /// <param name="TheToolBarManager"></param>
        /// <param name="ToolBarOnly"></param>
        /// <param name="Split1"></param>
        /// <param name="Split2"></param>
        public static void LoadFormCustomization(string FormName, Form TheForm, UltraToolbarsManager TheToolBarManager, bool ToolBarOnly, ref int Split1, ref int Split2)
        {
            // Calls GetFormSettings, so an unknown form name creates a settings entry as a side
            // effect. A dataset with no tables means no layout has been saved.
            DataSet ds = GetFormSettings(FormName).LayoutDS;	// Get Form Settings
            if (ds.Tables.Count == 0)
            {

                //WARNING: heinous hack follows
                //resize needed to get join within window to render correctly
                TheForm.Width = TheForm.Width - 1;
                TheForm.Width = TheForm.Width + 1;
                // On this early path the customize-dialog handler below is never attached.
                EnsureFormVisible(TheForm);

                return;
            }

            // ToolBarOnly skips window geometry and splitters. Only the first "Main" row is read.
            if (!ToolBarOnly && ds.Tables.Contains("Main") && ds.Tables["Main"].Rows.Count > 0)
            {
                DataRow dr = ds.Tables["Main"].Rows[0];
                // The values are stored as text. int.Parse throws FormatException on empty or
                // non-numeric values and FormatException/OverflowException on out-of-range ones.
                int w = int.Parse(dr["Width"].ToString());
                int h = int.Parse(dr["Height"].ToString());
                // A width or height of 0 is the marker SaveFormCustomization writes for a
                // maximized window. For example, Width "0" and Height "0" maximize the form and
                // ignore Left and Top.
                if (w == 0 || h == 0)
                {
                    TheForm.WindowState = FormWindowState.Maximized;
                }
                else
                {
                    TheForm.Width = w;
                    TheForm.Height = h;
                    TheForm.Left = int.Parse(dr["Left"].ToString());
                    TheForm.Top = int.Parse(dr["Top"].ToString());
                }
                // The splitter values are read even for a maximized form and handed back through
                // ref for the caller to apply.
                Split1 = int.Parse(dr["Split1"].ToString());
                Split2 = int.Parse(dr["Split2"].ToString());
            }
            else if (FormName == FormNames.Form1)
            {
                // The form named FormNames.Form1 opens maximized when geometry is skipped or no
                // "Main" row exists.
                TheForm.WindowState = FormWindowState.Maximized;
            }
            if (TheToolBarManager != null)
            {

                if (ds.Tables.Contains("Toolbars"))
                {
                    if (ds.Tables["Toolbars"].Rows.Count > 0)
                    {
                        foreach (DataRow dr in ds.Tables["Toolbars"].Rows)
                        {
                            // Saved rows whose key does not match a toolbar on this manager are
                            // skipped silently.
                            if (TheToolBarManager.Toolbars.Exists(dr["Key"].ToString()))
                            {
                                // This flag belongs to the whole manager, so the last matching row
                                // decides it.
                                TheToolBarManager.UseLargeImagesOnToolbar = bool.Parse(dr["LargeIcon"].ToString());
                                UltraToolbar t = TheToolBarManager.Toolbars[dr["Key"].ToString()];
                                t.DockedColumn = int.Parse(dr["Column"].ToString());
                                t.DockedRow = int.Parse(dr["Row"].ToString());
                                // The text comes from DockedPosition.ToString() when saved. Any
                                // value not listed falls back to Left.
                                switch (dr["Position"].ToString())
                                {
                                    case "Left":
                                        t.DockedPosition = DockedPosition.Left;
                                        break;
                                    case "Bottom":
                                        t.DockedPosition = DockedPosition.Bottom;
                                        break;
                                    case "Right":
                                        t.DockedPosition = DockedPosition.Right;
                                        break;
                                    case "Top":
                                        t.DockedPosition = DockedPosition.Top;
                                        break;
                                    case "Floating":
                                        t.DockedPosition = DockedPosition.Floating;
                                        break;
                                    default:
                                        t.DockedPosition = DockedPosition.Left;
                                        break;
                                }
                            }
                        }
                    }
                }
            }

            // The same one-pixel resize and off-screen correction as the empty-layout path,
            // applied after the layout is restored.
            TheForm.Width = TheForm.Width - 1;
            TheForm.Width = TheForm.Width + 1;
            EnsureFormVisible(TheForm);

            if (TheToolBarManager != null)
            {
                // Attaches the handler that hides the reset buttons. A new subscription is added
                // on every call that reaches this point.
                TheToolBarManager.BeforeDisplayCustomizeDialog += new BeforeDisplayCustomizeDialogEventHandler(tb_BeforeDisplayCustomizeDialog);
            }
        }

        /// <summary>
        /// Hide the reset buttons on the toolbar customize dialog
        /// </summary>
        /// <param name="e"></param>
        public static void tb_BeforeDisplayCustomizeDialog(object sender, BeforeDisplayCustomizeDialogEventArgs e)
        {
            // The dialog is searched as a control tree, so the buttons are hidden wherever they
            // are nested.
            HideButton(e.CustomizerForm);

        }
        /// <summary>
        /// Debugger Methods
        /// </summary>
        /// <param name="C"></param>
        /// <returns></returns>
        private static string FormLayout(Control C)
        {
            // Builds a depth-first text dump of the control tree, listing each control's name and
            // runtime type on its own line.
            StringBuilder S = new StringBuilder();
            S.Append("\r\nControl[" + C.Name + "] of type " + C.GetType().ToString() + "\r\n");
            foreach (Control I in C.Controls)
            {
                S.Append(FormLayout(I));
            }
            return S.ToString();
        }
        /// <summary>
        /// Hide the ResetToolbar button
        /// </summary>
        /// <param name="C"></param>
        private static void HideButton(Control C)
        {
            // Each button name is searched across the whole tree. Missing buttons are ignored.
            Control CurFC = FindControl(C, "cmdResetToolbar");
            if (CurFC != null)
            {
                CurFC.Visible = false;
            }
            CurFC = FindControl(C, "cmdReset");
            if (CurFC != null)
            {
                CurFC.Visible = false;
            }

        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="C"></param>
        /// <param name="key"></param>
        /// <returns></returns>
        private static Control FindControl(Control C, string key)
        {
            // Depth-first search that checks the node itself, then each child's name before
            // descending into it. It returns the first match, or null when nothing matches.
            if (C.Name == key)
            {
                return C;
            }
            else
            {
                foreach (Control I in C.Controls)
                {
                    if (I.Name == key)
                    {
                        return I;
                    }
                    else
                    {
                        if (I.Controls.Count > 0)
                        {
                            // Recurses only into children that have their own controls. A null
                            // result lets the loop continue with the next sibling.
                            Control r = FindControl(I, key);
                            if (r != null)
                            {
                                return r;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Ensure form isn't off the edge
        /// </summary>
        /// <param name="form"></param>
        public static void EnsureFormVisible(Form form)
        {
            // Uses the working area, which excludes the taskbar, of the screen that contains the
            // largest part of the form.
            Rectangle ss = Screen.GetWorkingArea(form);
            Rectangle wa = ss;
            // The top edge is clamped first, so a window taller than the screen stays pinned to
            // the top, with its title bar reachable.
            if (form.Top < wa.Top)
            {
                form.Top = wa.Top;
            }
            // Keeps at least 40 pixels of the top visible. Example: with wa.Bottom 1040 and Top
            // 1100, Top becomes 1000.
            if (form.Top + 40 > wa.Bottom)
            {
                form.Top = wa.Bottom - 40;
            }
            // If less than 80 pixels would show on the left side, the form moves so its right 80
            // pixels are on screen. Example: wa.Left 0, Width 800, Left -900 gives Right -100, so
            // Left becomes -720.
            if (form.Right - 80 < wa.Left)
            {
                form.Left = wa.Left - form.Width + 80;
            }
            // Keeps at least 60 pixels visible when the form hangs off the right edge. Example:
            // wa.Right 1920 and Left 1900 give Left 1860.
            if (form.Left + 60 > wa.Right)
            {
                form.Left = wa.Right - 60;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="FormName"></param>
        /// <param name="TheForm"></param>
        /// <param name="TheToolBarManager"></param>
        /// <param name="ToolBarOnly"></param>
        public static void SaveFormCustomization(string FormName, Form TheForm, UltraToolbarsManager TheToolBarManager, bool ToolBarOnly)
        {
            // Saves zero splitter values for forms without splitters.
            SaveFormCustomization(FormName, TheForm, TheToolBarManager, ToolBarOnly, 0, 0);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="FormName"></param>
        /// <param name="TheForm"></param>
        /// <param name="TheToolBarManager"></param>
        /// <param name="ToolBarOnly"></param>
        /// <param name="Split1"></param>
        public static void SaveFormCustomization(string FormName, Form TheForm, UltraToolbarsManager TheToolBarManager, bool ToolBarOnly, int Split1)
        {
            SaveFormCustomization(FormName, TheForm, TheToolBarManager, ToolBarOnly, Split1, 0);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="FormName"></param>
        /// <param name="TheForm"></param>
        /// <param name="TheToolBarManager"></param>
        /// <param name="ToolBarOnly"></param>
        /// <param name="Split1"></param>
        /// <param name="Split2"></param>
        public static void SaveFormCustomization(string FormName, Form TheForm, UltraToolbarsManager TheToolBarManager, bool ToolBarOnly, int Split1, int Split2)
        {
            // The XML is built in memory and never written to disk here. Its element and attribute
            // names match the tables and columns read by LoadFormCustomization.
            StringBuilder S = new StringBuilder();
            StringWriter W = new StringWriter(S);
            XmlTextWriter X = new XmlTextWriter(W);
            X.Formatting = System.Xml.Formatting.Indented;

            // Writes the XML declaration with standalone="yes".
            X.WriteStartDocument(true);
            X.WriteStartElement("Form");

            if (!ToolBarOnly)
            {
                // A minimized window has no useful size, so the live form is actually switched to
                // maximized before its state is recorded.
                if (TheForm.WindowState == FormWindowState.Minimized)
                {
                    TheForm.WindowState = FormWindowState.Maximized;
                }
                X.WriteStartElement("Main");
                // Maximized forms store 0 for both dimensions, which is the marker the loader
                // turns back into Maximized. Left and Top are still written from the current
                // location.
                if (TheForm.WindowState == FormWindowState.Maximized)
                {
                    X.WriteAttributeString("Width", "0");
                    X.WriteAttributeString("Height", "0");
                }
                else
                {
                    X.WriteAttributeString("Width", TheForm.Width.ToString());
                    X.WriteAttributeString("Height", TheForm.Height.ToString());
                }
                X.WriteAttributeString("Left", TheForm.Location.X.ToString());
                X.WriteAttributeString("Top", TheForm.Location.Y.ToString());
                X.WriteAttributeString("Split1", Split1.ToString());
                X.WriteAttributeString("Split2", Split2.ToString());
                X.WriteEndElement();
            }

            if (TheToolBarManager != null)
            {
                foreach (UltraToolbar t in TheToolBarManager.Toolbars)
                {
                    // One "Toolbars" element per toolbar. Each repeats the manager-wide
                    // large-image flag, which becomes one row per toolbar when read back as a
                    // table.
                    X.WriteStartElement("Toolbars");
                    X.WriteAttributeString("LargeIcon", TheToolBarManager.UseLargeImagesOnToolbar.ToString());
                    X.WriteAttributeString("Key", t.Key);
                    X.WriteAttributeString("Column", t.DockedColumn.ToString());
                    X.WriteAttributeString("Row", t.DockedRow.ToString());
                    X.WriteAttributeString("Position", t.DockedPosition.ToString());
                    X.WriteEndElement();
                }
            }
            X.WriteEndElement();
            X.WriteEndDocument();

            W.Close();

            // Stores the XML on the form's settings entry, creating the entry through
            // GetFormSettings if it does not exist yet.
            GetFormSettings(FormName).Layout = W.ToString();
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="Grid"></param>
        public static void LocalizeGrid(UltraGrid Grid)
        {

            // Applies the shared scrollbar style before any caption is rewritten.
            Grid.DisplayLayout.ScrollBarLook.ViewStyle = _scrollBarViewStyle;

            //Localize Grid Columns
            foreach (UltraGridBand band in Grid.DisplayLayout.Bands)
            {
                foreach (UltraGridColumn Column in band.Columns)
                {
                    // Only captions prefixed by GridPreLocalize are translated. Replace removes
                    // every "GridFormat" occurrence, and "___" becomes Constants.KeySep to form
                    // the lookup key. Example: "GridFormatCustomer___Name" looks up "Customer" +
                    // KeySep + "Name".
                    if (Column.Header.Caption.StartsWith("GridFormat"))
                    {
                        //Localize column caption
                        string S = Column.Header.Caption.Replace("GridFormat", "");
                        Column.Header.Caption = _ControlText.GetLocalizedText(S.Replace("___", Constants.KeySep));
                    }

                }
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="ObjectName"></param>
        /// <param name="Band"></param>
        public static void GridPreLocalize(string ObjectName, UltraGridBand Band)
        {
            foreach (UltraGridColumn Column in Band.Columns)
            {
                // Private system columns keep their raw caption and so are skipped by
                // LocalizeGrid. This method must run before LocalizeGrid on the same band.
                if (PrivateColumns.Contains(Column.Header.Caption))
                {
                    continue;
                }
                Column.Header.Caption = "GridFormat" + ObjectName + "___" + Column.Header.Caption;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="tbm"></param>
        public static void Localize(UltraToolbarsManager tbm)
        {

            // Applies the shared toolbar style and theme setting to the manager.
            tbm.Style = _tbtStyle;
            tbm.UseOsThemes = _tButtonUseTheme;

            // Localize Toolbar
            foreach (UltraToolbar tb in tbm.Toolbars)
            {
                // The key without "Localize" is the lookup key. Replace drops every occurrence of
                // the word, not just the prefix.
                if (tb.Key.StartsWith("Localize"))
                {
                    tb.Text = _ControlText.GetLocalizedText(tb.Key.Replace("Localize", ""));
                }
            }

            foreach (ToolBase t in tbm.Tools)
            {
                if (t.Key.StartsWith("Localize"))
                {
                    // The same localized text serves as both caption and tooltip.
                    t.SharedProps.Caption = _ControlText.GetLocalizedText(t.Key.Replace("Localize", ""));
                    t.SharedProps.ToolTipText = _ControlText.GetLocalizedText(t.Key.Replace("Localize", ""));
                }

                // Inside popup menus, only LabelTool and StateButtonTool children are checked
                // again, and only their captions change. Other nested tool types are left as they
                // are.
                if (t is PopupMenuTool)
                {
                    PopupMenuTool p = (PopupMenuTool)t;
                    foreach (ToolBase t2 in p.Tools)
                    {
                        if (t2 is LabelTool)
                        {
                            LabelTool l = (LabelTool)t2;
                            if (l.Key.StartsWith("Localize"))
                            {
                                l.SharedProps.Caption = _ControlText.GetLocalizedText(l.Key.Replace("Localize", ""));
                            }
                        }
                        else if (t2 is StateButtonTool)
                        {
                            StateButtonTool l = (StateButtonTool)t2;
                            if (l.Key.StartsWith("Localize"))
                            {
                                l.SharedProps.Caption = _ControlText.GetLocalizedText(l.Key.Replace("Localize", ""));
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="t"></param>
        public static void Localize(UltraTab t)
        {
            // Hands each top-level control on the tab page to the Control overload of Localize.
            foreach (Control C in t.TabPage.Controls)
            {
                Localize(C);
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="udm"></param>
        public static void Localize(UltraDockManager udm)
        {
            //localize pane titles
            foreach (DockAreaPane D in udm.DockAreas)
            {
                // Localizes each pane's tab text when it starts with "Localize". Control panes
                // also pass their hosted control to the Control overload.
                foreach (Infragistics.Win.UltraWinDock.DockablePaneBase p in D.Panes)
                {
                    if (p.TextTab.StartsWith("Localize"))
                    {
                        p.TextTab = _ControlText.GetLocalizedText(p.TextTab.Replace("Localize", ""));
                    }
                    if (p is DockableControlPane)
                    {
                        Localize(((DockableControlPane)p).Control);
                    }

                }
            }
        }

        #endregion Public Methods
    }
}
