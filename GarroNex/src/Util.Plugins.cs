/*
 * Finds, loads, initializes and unloads plugin assemblies, and connects them to toolbar menus.
 * LoadPluginsEx fills the shared GarroNexPlugins list and sets pluginsLoaded. PluginInsertMenu
 * reads that flag and list to build a parent menu of plugin buttons. Clicking a button opens a
 * context popup of that plugin's commands, and choosing a command passes it to the plugin. Menu
 * context travels between the handlers in the Tag of the parent and popup tools, and the plugin
 * identity travels in '|'-separated tool keys. The file also holds helpers for trimming process
 * memory, choosing a help base URL and adding a delete-button column to a grid.
 */
namespace GarroNex
{
    using System;
    using System.Text;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Collections;
    using System.Reflection;
    using System.Collections.Generic;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinToolbars;
    using log4net;
    using GARRATO.Profile;

    using GARRATO.GarroNex.BLL;

    using GarroNex.PlugIn;


    public partial class Util
    {
        #region A-16-7 Plugins

        /// <summary>
        /// Finds plugin assemblies under the plugin folder and its subfolders, creates every type
        /// that implements IGarroNexPlugin, initializes them, and keeps only those that initialize.
        /// </summary>
        public static void LoadPluginsEx()
        {
            // The list is created once and reused, so every caller sees the same instance.
            if (GarroNexPlugins == null)
                GarroNexPlugins = new List<IGarroNexPlugin>();

            // Closes and clears any plugins from an earlier load, so a reload never holds two
            // copies of the same plugin.
            UnloadPluginsEx();

            string tstbase;
            try
            {
                // The plugin folder is a fixed subfolder of the executable's directory, and a
                // trailing separator is added.
                tstbase = System.IO.Path.GetDirectoryName(
                    Application.ExecutablePath
                    ) + System.IO.Path.DirectorySeparatorChar + global::A.W.A(164356) + System.IO.Path.DirectorySeparatorChar;


                Assembly objtst;
                // AllDirectories makes the search recursive, so assemblies in nested subfolders
                // are picked up too.
                string[] tstplugins = System.IO.Directory.GetFiles(tstbase, global::A.W.A(164371), System.IO.SearchOption.AllDirectories);
                System.Text.StringBuilder sberrors = new System.Text.StringBuilder();
                if (tstplugins.Length == 0)
                {
                    // Returning here skips initialization and sorting, and pluginsLoaded stays
                    // false because UnloadPluginsEx cleared it.
                    debugLog(global::A.W.A(164382) + tstbase);
                    return;
                }

                debugLog(global::A.W.A(164481));
                foreach (string p in tstplugins)
                    debugLog(p);


                foreach (string f in tstplugins)
                {
                    //Load the assembly from the file
                    try
                    {
                        // Each file has its own try block, so one bad assembly is recorded in
                        // sberrors and loading goes on with the next file.
                        objtst = Assembly.LoadFrom(f);

                        //Walk through each type in the assembly looking for our class
                        foreach (Type type in objtst.GetTypes())
                        {
                            // Every type in the assembly that can be assigned to IGarroNexPlugin
                            // is instantiated, so one assembly may add several plugins.
                            if (typeof(IGarroNexPlugin).IsAssignableFrom(type))
                            {
                                //create an instance.
                                IGarroNexPlugin result = (IGarroNexPlugin)Activator.CreateInstance(type);
                                // A plugin must have a non-empty ID, because menu keys and click
                                // lookups rely on it. The break stops scanning the rest of this
                                // assembly's types.
                                if (result.PluginID == Guid.Empty)
                                {
                                    sberrors.Append(global::A.W.A(164621) + f + global::A.W.A(164644));
                                    break;
                                }
                                // A name is required, because the list is later sorted by name and
                                // the menus show it as the caption.
                                if (string.IsNullOrEmpty(result.PluginName))
                                {
                                    sberrors.Append(global::A.W.A(164621) + f + global::A.W.A(164778));
                                    break;
                                }
                                GarroNexPlugins.Add(result);  //actual instance added to list here
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // When GetTypes fails, the outer message is not enough, so each loader
                        // exception is also listed under this file.
                        ReflectionTypeLoadException ex2 = ex as ReflectionTypeLoadException;
                        if (ex2 != null)
                        {
                            Exception[] CustomLoaderExceptions = ex2.LoaderExceptions;
                            sberrors.AppendLine(global::A.W.A(164916) + f + global::A.W.A(335) + ex.Message);
                            sberrors.AppendLine(global::A.W.A(164971));
                            for (int i = 0; i < CustomLoaderExceptions.Length; i++)
                            {
                                sberrors.AppendLine(global::A.W.A(165012) + f + global::A.W.A(335) + CustomLoaderExceptions[i].Message);
                            }
                        }
                        else
                        {
                            sberrors.AppendLine(global::A.W.A(164916) + f + global::A.W.A(335) + ex.Message);
                        }
                    }
                }
                // Collected errors are thrown as one exception and caught just below, so the user
                // sees a single report. Plugins already added stay in the list and go on to
                // initialization.
                if (sberrors.Length > 0)
                    throw new System.ApplicationException(sberrors.ToString());
            }
            catch (System.Exception ex)
            {
                // The error is reported and not rethrown, so the method continues to the
                // initialization step.
                Error(global::A.W.A(165047), ex.Message);
            }


            //initialize plugins and remove those that don't initialize
            List<IGarroNexPlugin> removeplugins = new List<IGarroNexPlugin>();
            // Plugins that decline are collected and removed after the loop, because removing from
            // a List during foreach throws.
            foreach (IGarroNexPlugin pi in GarroNexPlugins)
            {
                try
                {
                    // Each plugin receives the host assembly's version and _ControlText. Only a
                    // plugin that returns true gets the resource manager.
                    if (pi.Initialize(Assembly.GetExecutingAssembly().GetName().Version, _ControlText))
                        //Pass the garronex resources to the plugin for display of localized text
                        pi.GarroNexResourceManager = global::A.B.ResourceManager;
                    else
                    {
                        debugLog(global::A.W.A(164621) + pi.PluginName + global::A.W.A(165110));
                        removeplugins.Add(pi);
                    }
                }
                catch (Exception ex)
                {
                    debugLog(global::A.W.A(164621) + pi.PluginName + global::A.W.A(165187) + ex.Message);
                }
            }
            foreach (IGarroNexPlugin pi in removeplugins)
                GarroNexPlugins.Remove(pi);


            // Sorting by name sets the button order in PluginInsertMenu. For example, "Export"
            // comes before "Import". Names were checked as non-empty during loading.
            GarroNexPlugins.Sort(delegate(IGarroNexPlugin o1, IGarroNexPlugin o2)
            {
                return o1.PluginName.CompareTo(o2.PluginName);
            });


            // pluginsLoaded is set only when at least one plugin remains. PluginInsertMenu does
            // nothing while it is false.
            if (GarroNexPlugins.Count > 0)
            {
                pluginsLoaded = true;
                debugLog(global::A.W.A(165335));
                foreach (IGarroNexPlugin pg in GarroNexPlugins)
                {
                    debugLog(global::A.W.A(165438) + pg.PluginName + global::A.W.A(165451) + pg.PluginVersion + global::A.W.A(165472) + pg.PluginID);
                }
            }
            else
                debugLog(global::A.W.A(165483));

        }
        /// <summary>
        /// Clears the flag first, so no menu is built during or after unloading.
        /// </summary>
        public static void UnloadPluginsEx()
        {
            pluginsLoaded = false;
            // Each plugin is closed in its own try block, so one failing Close does not stop the
            // others. Their messages are reported together in a single Error call.
            if (GarroNexPlugins != null && GarroNexPlugins.Count > 0)
            {
                StringBuilder sberrors = new StringBuilder();
                foreach (IGarroNexPlugin p in GarroNexPlugins)
                {
                    try
                    {
                        p.Close();
                        debugLog(global::A.W.A(165548) + p.PluginName);
                    }
                    catch (System.Exception ex)
                    {
                        debugLog(global::A.W.A(165611) + p.PluginName);
                        sberrors.Append(global::A.W.A(165698) + p.PluginName + global::A.W.A(335) + ex.Message);
                    }
                }
                if (sberrors.Length > 0)
                {
                    Error(global::A.W.A(165755), sberrors.ToString());
                }
                // The list is cleared even when some Close calls failed.
                GarroNexPlugins.Clear();
            }
        }

        /// <summary>
        /// Builds one parent menu for the object or list described by pmod. Only plugins that
        /// accept that object type get a button in it.
        /// </summary>
        public static void PluginInsertMenu(UltraToolbarsManager t, PluginMenuOptionData pmod)
        {
            if (!Util.pluginsLoaded)
                return;
            // Earlier plugin tools are removed first, so repeated calls do not stack duplicate
            // menus.
            PluginRemoveMenu(t);

            //Add the main menu object with all plugin items and the command info for the plugin
            PopupMenuTool mParentMenu = new PopupMenuTool(global::A.W.A(165822));
            mParentMenu.SharedProps.AppearancesLarge.Appearance.Image = global::A.B.Plugin32;
            mParentMenu.SharedProps.AppearancesSmall.Appearance.Image = global::A.B.Plugin16;
            mParentMenu.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText;
            // pmod is stored in the parent menu's Tag. PluginMenuToolClick finds this menu by key
            // in the clicked tool's manager and reads the Tag back.
            mParentMenu.SharedProps.Tag = pmod;


            //Add plugin contents to menu
            foreach (IGarroNexPlugin pi in GarroNexPlugins)
            {

                bool bDisplayPluginCommands = false;
                // A single object is checked with SingleObjectMenuShow, and a list with
                // MultipleObjectsMenuShow.
                if (pmod.bIsSingleObject)
                {
                    if (pi.SingleObjectMenuShow(pmod.oType))
                        bDisplayPluginCommands = true;
                }
                if (!pmod.bIsSingleObject && pi.MultipleObjectsMenuShow(pmod.oType))
                    bDisplayPluginCommands = true;

                if (!bDisplayPluginCommands)
                    continue;

                debugLog(global::A.W.A(165845) + pi.PluginName);
                // PluginMenuToolClick splits this key on '|' and parses element 1 as a Guid, so
                // the plugin ID must stay in that position.
                ButtonTool mPI = new ButtonTool(global::A.W.A(165908) + pi.PluginID.ToString());
                mPI.SharedProps.Caption = pi.PluginName;
                mPI.SharedProps.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
                mPI.SharedProps.AppearancesSmall.Appearance.Image = pi.PluginSmallIcon;
                mPI.SharedProps.AppearancesLarge.Appearance.Image = pi.PluginLargeIcon;

                mPI.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(PluginMenuToolClick);
                // The button is registered in the manager's Tools collection first and only then
                // placed in the parent menu. Every tool in this file follows that order.
                t.Tools.Add(mPI);
                int i = mParentMenu.Tools.Add(mPI);
            }


            // The parent menu is attached only when at least one plugin added a button, so an
            // empty Plugins menu never appears.
            if (mParentMenu.Tools.Count > 0)
            {
                t.Tools.Add(mParentMenu);
                // When a toolbar exists, the menu goes into its second slot. Otherwise it is added
                // under a popup with a known key, if one is found.
                if (t.Toolbars.Count > 0)//extra checks since BLOB can be loaded here
                {
                    ToolBase tt = t.Toolbars[0].Tools.InsertTool(1, mParentMenu.Key);
                }
                else
                {
                    PopupMenuTool tmoe = null;
                    foreach (ToolBase tb in t.Tools)
                    {
                        if (tb.Key == global::A.W.A(159469))//Move ext for shortcuts too
                        {
                            tmoe = (PopupMenuTool)tb;
                            break;
                        }
                    }
                    if (tmoe != null)
                        tmoe.Tools.AddTool(mParentMenu.Key);

                }
            }

        }
        /// <summary>
        /// Opens a popup at the mouse position listing the clicked plugin's commands for the
        /// current object or list.
        /// </summary>
        private static void PluginMenuToolClick(Object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            #region puzzle select
            // While the trial has expired or the user is locked out, a message is shown and no
            // plugin command is offered.
            if (AyaBizUtils.TrialExpired || AyaBizUtils.LockedOut)
            {
                DialogResult wtfdr = System.Windows.Forms.MessageBox.Show(/*No trial exe*/global::A.W.A(165923));
                return;
            }
            #endregion

            // The cursor position is captured before the popup is built, so the menu opens where
            // the click happened.
            Point p = System.Windows.Forms.Cursor.Position;

            // The popup belongs to a new toolbars manager created for this click, so items from
            // earlier popups do not carry over.
            PopupMenuTool pmtl = new PopupMenuTool(global::A.W.A(166034));
            UltraToolbarsManager t = new UltraToolbarsManager();
            t.Tools.Add(pmtl);

            // The Tag that PluginInsertMenu stored on the parent menu is copied to the popup.
            // PluginMenuOptionClick reads it from there.
            PluginMenuOptionData pmod = (PluginMenuOptionData)e.Tool.ToolbarsManager.Tools[global::A.W.A(165822)].SharedProps.Tag;
            pmtl.SharedProps.Tag = pmod;

            //Add plugin contents to sub menu


            List<GarroNexPluginMenuItem> cmditems = new List<GarroNexPluginMenuItem>();

            //Figure out which one to query
            IGarroNexPlugin thepi = null;
            string strkey = e.Tool.Key;
            string[] keyarr = strkey.Split(new char[] { '|' });
            // The Guid constructor throws on a malformed value, so the button key must keep the
            // layout built in PluginInsertMenu.
            Guid tst = new Guid(keyarr[1]); //0 is "plugin" string ID 1 is the guid
            foreach (IGarroNexPlugin pluginitem in GarroNexPlugins)
            {
                if (pluginitem.PluginID == tst)
                {
                    thepi = pluginitem;
                    break;
                }
            }

            // Nothing is shown when no loaded plugin has the clicked ID, for example after a
            // reload.
            if (thepi == null)
                return;


            cmditems.Clear();
            if (!pmod.bIsSingleObject)
                cmditems = thepi.MultipleObjectsMenuOptions(pmod.oType);
            else
                cmditems = thepi.SingleObjectMenuOptions(pmod.oType, pmod.oAyaObject);


            // A null list shows nothing, and an empty list returns early.
            if (cmditems != null)
            {
                if (cmditems.Count < 1)
                    return;
                debugLog(global::A.W.A(166073) + thepi.PluginName);

                foreach (GarroNexPluginMenuItem cmditem in cmditems)
                {
                    // Items without a command key cannot be dispatched, and items without text or
                    // image would be invisible, so both kinds are skipped.
                    if (string.IsNullOrEmpty(cmditem.CommandKey))
                        continue;

                    if (string.IsNullOrEmpty(cmditem.Display) && cmditem.MenuItemLargeImage == null && cmditem.MenuItemSmallImage == null)
                        continue;

                    // PluginMenuOptionClick splits this key on '|' and needs exactly four parts. A
                    // '|' in the command key would add parts, so it becomes a space. For example,
                    // command key "a|b" arrives at the plugin as "a b".
                    string strOptionKey = global::A.W.A(166148) + thepi.ToString() + global::A.W.A(166179) + cmditem.CommandKey.Replace('|', ' ') + global::A.W.A(166179) + thepi.PluginID;//Make sure the ToString method doesn't mess this up
                    ButtonTool mi = new ButtonTool(strOptionKey);
                    mi.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(PluginMenuOptionClick);
                    mi.SharedProps.Caption = cmditem.Display;
                    debugLog(global::A.W.A(166182) + cmditem.Display + global::A.W.A(166237) + mi.Key); ;

                    if (cmditem.MenuItemSmallImage != null)
                        mi.SharedProps.AppearancesSmall.Appearance.Image = cmditem.MenuItemSmallImage;

                    if (cmditem.MenuItemLargeImage != null)
                        mi.SharedProps.AppearancesLarge.Appearance.Image = cmditem.MenuItemLargeImage;
                    t.Tools.Add(mi);
                    pmtl.Tools.Add(mi);
                }

                // The popup's manager borrows the docking container of the clicked tool's manager,
                // so the popup is shown within the same form.
                t.DockWithinContainer = e.Tool.ToolbarsManager.DockWithinContainer;
                t.ShowPopup(global::A.W.A(166034), p);
            }
        }

        /// <summary>
        /// Removes every tool whose key starts with the plugin menu prefix. This covers both the
        /// parent menu and the plugin buttons that PluginInsertMenu added.
        /// </summary>
        public static void PluginRemoveMenu(UltraToolbarsManager t)
        {
            //Remove existing items if found.
            ArrayList removelist = new ArrayList();
            // The first pass only collects the matching tools. The enumerator is disposed by the
            // using block.
            using (ToolsCollection.ToolEnumerator ToolsEnumerator = t.Tools.GetEnumerator())
            {
                while (ToolsEnumerator.MoveNext())
                {
                    if (!ToolsEnumerator.Current.Key.StartsWith(global::A.W.A(166258)))//pluginMenu key string constant in vars
                        continue;
                    int i = removelist.Add(ToolsEnumerator.Current);
                }
            }

            //enumerate the remove list rather than the tools collection as we can't remove in a foreach
            IEnumerator ri = removelist.GetEnumerator();
            while (ri.MoveNext())
                t.Tools.Remove((ToolBase)ri.Current);


        }

        /// <summary>
        /// Sends the chosen command to the plugin whose ToString value matches the key. The command
        /// goes out with either the single object or the list selection taken from the popup's Tag.
        /// </summary>
        private static void PluginMenuOptionClick(Object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {

            // Tools that do not carry the option prefix are ignored.
            if (!e.Tool.Key.StartsWith(global::A.W.A(166148)))//OptionPluginTag constant in vars
                return;

            PluginMenuOptionData pmod = (PluginMenuOptionData)e.Tool.ToolbarsManager.Tools[global::A.W.A(166034)].SharedProps.Tag;//plugin contextmenu key string constant in vars
            string[] keyarr = e.Tool.Key.Split(new char[] { '|' });
            // The key layout is prefix, plugin ToString, command key, plugin ID. Any other part
            // count is ignored.
            if (keyarr.GetLength(0) != 4)
                return;

            //Disable auto MRU and auto closed status for SO classes.
            //Clienttype needs them for the plugin result, but final result in the local object shouldn't be changed
            bool bAMRU = AyaBizUtils.AllowAutomaticMRUOnUpdate;
            bool bACS = AyaBizUtils.AllowAutomaticClosedWorkorderStatus;

            // Both flags are process-wide and are turned off only for the length of the plugin
            // call, then set back. The restore is in a finally block, so an exception thrown by a
            // plugin does not leave them off.
            AyaBizUtils.AllowAutomaticMRUOnUpdate = false;
            AyaBizUtils.AllowAutomaticClosedWorkorderStatus = false;
            try
            {

            foreach (IGarroNexPlugin pi in GarroNexPlugins)
            {
                // The match is case-insensitive, and only the first matching plugin receives the
                // command.
                if (pi.ToString().Equals(keyarr[1], StringComparison.InvariantCultureIgnoreCase))
                {
                    debugLog(global::A.W.A(166271) + e.Tool.Key);

                    //Send selections
                    if (pmod.bIsSingleObject)
                    {
                        // keyarr[2] is the command key with any '|' already replaced by a space.
                        pi.CommandSelectedForSingleObject(keyarr[2], pmod.oType, pmod.oAyaObject);
                    }
                    else
                    {
                        if (pmod.oAyaObject is MainGrid)
                        {
                            MainGrid mg = (MainGrid)(object)pmod.oAyaObject;
                            // For a grid, the plugin gets the grid's object type, its selected IDs
                            // and its list object. When the plugin returns true, the grid is
                            // rebound so changes show.
                            if (pi.CommandSelectedForList(keyarr[2], mg.BaseObjectType, mg.SelectedIDList, mg.ListObject))
                            {
                                mg.BindData(true);
                            }
                        }
                        else
                        {
                            // Any list context that is not a MainGrid is treated as a schedule
                            // form. Its visible users and selected appointments are sent under the
                            // User object type.
                            ScheduleFormEx sobj = (ScheduleFormEx)pmod.oAyaObject;
                            pi.CommandSelectedForList(keyarr[2], RootObjectTypes.User, sobj.VisibleUsers, sobj.SelectedAppointments);
                        }
                    }
                    break;
                }
            }



            }
            finally
            {
            //Restore
            AyaBizUtils.AllowAutomaticMRUOnUpdate = bAMRU;
            AyaBizUtils.AllowAutomaticClosedWorkorderStatus = bACS;
            }
        }
        /// <summary>
        /// Returns an empty string when plugins were never loaded, and a fixed message when the
        /// list is empty. Otherwise it returns a header followed by one line per plugin.
        /// </summary>
        public static string PluginsList()
        {
            if (GarroNexPlugins == null)
                return String.Empty;

            if (GarroNexPlugins.Count < 1)
                return global::A.W.A(166310);

            StringBuilder sb = new StringBuilder();
            sb.AppendLine(global::A.W.A(166347));

            string tstname = string.Empty;
            foreach (IGarroNexPlugin pi in GarroNexPlugins)
            {
                sb.Append(global::A.W.A(162551));
                try
                {
                    tstname = pi.PluginName;
                    // Each line is the plugin's About text, with one substring replaced, followed
                    // by its version.
                    sb.AppendLine(pi.About.Replace(global::A.W.A(335), global::A.W.A(21020)) + global::A.W.A(166380) + pi.PluginVersion);
                }
                catch (Exception ex)
                {
                    ex.ToString();
                    // If a plugin throws while its details are read, a short line using the last
                    // name read is added, and listing goes on.
                    sb.AppendLine(tstname + global::A.W.A(166385));
                }
            }

            return sb.ToString();
        }
        #endregion

        /// <summary>
        /// Sets the process's maximum working set to its current value, which leaves the limit
        /// unchanged. Every exception is swallowed, so callers never see a failure.
        /// </summary>
        public static void EmptyWorkingSet()
        {
            //A-07-07
            //Trim the memory!! release back to OS what's being held!!! 
            //Suggested by empty working sets here: http://www.codeproject.com/csharp/workingset.asp
            //
            //This will call EmptyWorkingSet to trim trailing memory off the process

            try
            {
                System.Diagnostics.Process ThisP = System.Diagnostics.Process.GetCurrentProcess();
                ThisP.MaxWorkingSet = (IntPtr)ThisP.MaxWorkingSet;
            }
            catch { };
        }

        #region Magic Help Strings
        //This database of strings is so the help system can function without being tied to a particular version
        //It enhances flexibility and lets us maintain one authoritative reference.
        public static string BaseHelpUrl
        {
            get
            {
                // Lite installations get a different help base URL from full installations.
                if (AyaBizUtils.Lite)
                    return global::A.W.A(166440);

                return global::A.W.A(166529);
            }
        }


        #endregion

        /// <summary>
        /// Adds a fixed-width button column to the grid's first band and allows rows to be deleted.
        /// Only band 0 is changed.
        /// </summary>
        public static void GridAddDeleteButton(UltraGrid Grid)
        {
            //Add the delete button in the grid (only used on new object forms like workorder tools/notify/parts)
            //and linked object grids like client notes

            //First clear any delete button column if already shown
            if (Grid.DisplayLayout.Bands[0].Columns.Exists(global::A.W.A(37621)))
            {
                // Any existing delete column is removed first, so calling this again leaves
                // exactly one column.
                Grid.DisplayLayout.Bands[0].Columns.Remove(global::A.W.A(37621));
            }


            //Now add the delete buttons
            UltraGridColumn btnCol = Grid.DisplayLayout.Bands[0].Columns.Add(global::A.W.A(37621), "");
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].Hidden = false;
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].Header.Caption = "";
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;

            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].CellButtonAppearance.Image = global::A.B.Delete16;
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].CellButtonAppearance.ImageHAlign = Infragistics.Win.HAlign.Center;
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].CellButtonAppearance.ImageVAlign = Infragistics.Win.VAlign.Middle;
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].Header.Appearance.Image = global::A.B.Delete16;
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].Header.Appearance.ImageHAlign = Infragistics.Win.HAlign.Center;

            // Width, MinWidth and MaxWidth are all 24, so the column cannot be resized.
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].Width = 24;
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].MinWidth = 24;
            Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(37621)].MaxWidth = 24;
            // Delete is enabled on the grid-wide override, so it applies to the whole layout and
            // not only to this column.
            Grid.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
        }




    }
}
