using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using GARRATO.GarroNex.BLL;



/**
 * This module of plugins is intended as an example of how to create plugins for GarroNex 7 and later
 * It includes a basic level of CSV export functionality that can be used as is or modified for alternative uses
 * such as third party integration filters
 * 
 */
namespace GarroNex.PlugIn.ImportExportCSV
{
    //WELCOME TO THE GARRONEX 7 PLUGIN EXAMPLE
    //This file includes the core structures and a couple of examples of GarroNex plugin behavior
    internal class ImportExportCSV : IGarroNexPlugin
    {

        #region Definitions
        //List of object types we want to be able to deal with, populated in Initialize
        private static List<RootObjectTypes> ObjectsWeCanDealWith;
        #endregion

        //Declaration of resource manager to access embedded resources
        private ResourceManager resman;


       
        //the locale text table we will populate
        LocalizedTextTable LocaleText;


        #region "IGarroNexPlugin Interface Implementation"
        // -- Provide basic information to GarroNex about the plugin
        //
        // Name 
        //
        public string PluginName
        {
            // This name is what the host shows in its plugin list.
            get { return "ImportExport.csv"; }
        }

        // Version
        public string PluginVersion
        {
            get { return "7.6"; }
        }

        // About
        //  sets the about descriptive text that will be displayed in the plugin manager// 
        public string About
        {
            get { return "GarroNex Import Export CSV plugin"; }
        }

        //dll ID unique and the same for ALL versions of this DLL
        public Guid PluginID
        {
            //{46BC31D2-3132-4b43-8789-120604573A08}
            get { return new Guid("{46BC31D2-3132-4b43-8789-120604573A08}"); }
        }

        //
        // Set the plugin small and large icons<br>
        //
        public Image PluginSmallIcon
        {
            // The icons come from the embedded resources compiled into this assembly.
            get { return global::GarroNex.PlugIn.ImportExportCSV.Resource.ImportExportCSV16; }
        }

        public Image PluginLargeIcon
        {
            get { return global::GarroNex.PlugIn.ImportExportCSV.Resource.ImportExportCSV32; }
        }

        //Resource manager to allow this plugin to retrieve it's own resources in the plugin
        public System.Resources.ResourceManager GarroNexResourceManager
        {
            // The host supplies the resource manager through this setter. It is also copied to
            // Util.AyaRes so code outside this class can reach the same resources.
            set { resman = value; Util.AyaRes = resman; }
        }

        //LICENSED: true if the licensed duplicate import features are allowed
        public bool LicensedMode;

        //
        // Initialized<br>
        //
        // This event is fired by GarroNex at stratup once for each plugin found
        // Tells GarroNex whether this dll is compatible with the version of GarroNex 
        // trying to load and run it
        // It gives developers a good way to cancel load if plugin needs features not in GarroNex, 
        // or doens't support earler features used by GarroNex, especially important in open ended 
        // plugin system like GarroNex's
        //
        public bool Initialize(Version GarroNexVersion, LocalizedTextTable localizedText)
        {
            // The locale table is stored before the version check, so it is kept even when loading
            // is refused.
            this.LocaleText = localizedText;

            // Only major version 7 is accepted. Any 7.x minor is let through, and 6 or 8 make the
            // host skip the plugin.
            if (GarroNexVersion.Major != 7)
            {
                System.Windows.Forms.MessageBox.Show("This Import Export CSV plugin requires GarroNex version 7");
                return false;
            }



            //LICENSE CHECK::
                //This is how you check for a valid subscription
                //Here we are checking a dummy plugin called "ImportExportCSVDuplicate"
                //change this for the name of your plugin of course

            LicensedMode = AyaBizUtils.PluginAllowed("ImportExportCSVDuplicate", Timestamp.BuildAt);

            //By default PluginAllowed checks the date of the build of the plugin vs the subscription for the plugin.
            //
            //If they are running a version that is more recent than their subscription then we need to notify them
            //that they are not getting those features as they probably expect:
            if (AyaBizUtils.PluginSubscriptionExists("ImportExportCSVDuplicate") && AyaBizUtils.PluginTooNew("ImportExportCSVDuplicate", Timestamp.BuildAt))
            {
                // This warning appears only when a subscription exists but this build is newer
                // than it. Loading still continues, and the extras stay governed by the
                // PluginAllowed result above.
                System.Windows.Forms.MessageBox.Show("EXTRA FEATURES NOT LICENSED!" +
                    "\r\n\r\nThis ImportExportCSVDuplicate plugin was built " + Timestamp.BuildAt.ToString() + "\r\nbut your license subscription for it ended " +
                    AyaBizUtils.PluginSubscriptionDate("ImportExportCSVDuplicate").ToString() + "\r\n\r\nDowngrade back to your previous version or purchase a subscription to " +
                    "\r\ncontinue use of the licensed features of this plugin.");
            }

            // This copies the flag once so Util and the forms see the same licensing state. It
            // must run after PluginAllowed has set LicensedMode. Later changes to the LicensedMode
            // field are not passed on to Util.
            Util.LicensedMode = LicensedMode;

            // The list is static and is only built here, after the version check passes. If
            // Initialize returned false above, it stays null. Any menu method that then calls
            // Contains on it would throw a NullReferenceException.
            ObjectsWeCanDealWith = new List<RootObjectTypes>();
            // Nothing is the type the host's main window passes for its system-wide menu rather than
            // a record type. It is what makes the import entries in SingleObjectMenuOptions reachable.
            ObjectsWeCanDealWith.Add(RootObjectTypes.Nothing); //Enabling Nothing will offer menu selections to import all xxxxx objects where xxxxx is the object type name
            ObjectsWeCanDealWith.Add(RootObjectTypes.Part);
            // Unit is added only when not in Lite mode, because units need a client. Keep this in
            // step with the Lite check in SingleObjectMenuOptions.
            ObjectsWeCanDealWith.Add(RootObjectTypes.Client);
            //Units can't exist without a client so they are not offered in Lite mode
            if (!AyaBizUtils.Lite)
                ObjectsWeCanDealWith.Add(RootObjectTypes.Unit);

            return true;
        }

        
        //
        //When GarroNex closes, not sure if this will actually ever get called!
        //
        public void Close()
        { }
        

        //NOTE: it is recommended that any form that you display have a bool property called "Dirty" that is set to true when values are changed
        //      and that is checked prior to closing if it is false then the form can be closed if it is true then the user is warned and asked
        //      whether to discard te changes, there is a helper class for this, see the notes for the Help Writer plugin

        #endregion "IGarroNexPlugin Interface Implementation"

        #region "Plugin Hook Event Handlers" 
        
        //MENU EVENT CODES
        //you want to test the objectType argument to determine if you should 
        //show some kind of menu for that object type
        //return false unless you're going to be putting a menu item up for this object type

        #region "Events Involving a Single Selected Object"
        //
        //Allow addition of menu items and/or custom locales when
        //an object in GarroNex is displayed in a LIST control and it is single selected
        //either by the user or programatically
        //
        public bool SingleObjectMenuShow(RootObjectTypes objectType)
        {
            // The same list gates both the menu and the options methods. A type shows a menu here
            // only if Initialize added it.
            return ObjectsWeCanDealWith.Contains<RootObjectTypes>(objectType);
        }

        //
        //Allow addition of menu items and/or custom locales when
        //an object in GarroNex is displayed in a LIST control and it is ONE OF multiple 
        //objects selected by the user
        //
        public bool MultipleObjectsMenuShow(RootObjectTypes objectType)
        {
            // Multiple selection uses the same gate. Nothing passes here, but
            // MultipleObjectsMenuOptions then returns null for it.
            return ObjectsWeCanDealWith.Contains<RootObjectTypes>(objectType);

        }
        #endregion


        //MENUS
        //This opt in event is related to events testing the "...MenuShow" methods)
        //Provide zero, one or more menu items to be added to the command button for that object type list
        //
        #region "Events Involving a Single Selected Object"
        //
        //Allow addition of menu items and/or custom locales when
        //a single selected object in GarroNex is displayed in a LIST control
        //
        public List<GarroNexPluginMenuItem> SingleObjectMenuOptions(RootObjectTypes objectType, object garroNexObject)
        {
            // Unsupported types get null rather than an empty list, matching the check in the
            // MenuShow methods.
            if (!ObjectsWeCanDealWith.Contains<RootObjectTypes>(objectType))
                return null;

            List<GarroNexPluginMenuItem> ret = new List<GarroNexPluginMenuItem>();

            switch (objectType)
            {
                // These keys must match the case labels in CommandSelectedForSingleObject exactly.
                // A key with no matching case falls through to default and does nothing.
                case RootObjectTypes.Nothing:
                    //<system-wide>
                    //Return menu items for the import of all objects
                    ret.Add(new GarroNexPluginMenuItem("MAIN_CLIENTS", "Clients"));
                    ret.Add(new GarroNexPluginMenuItem("MAIN_PARTS", "Parts"));
                    ret.Add(new GarroNexPluginMenuItem("MAIN_ASSEMBLIES", "Part assemblies"));
                    ret.Add(new GarroNexPluginMenuItem("MAIN_PART_CATEGORY", "Part categories"));
                    ret.Add(new GarroNexPluginMenuItem("MAIN_PRIORITIES", "Priorities"));
                    ret.Add(new GarroNexPluginMenuItem("MAIN_RATES", "Rates"));
                    //Units can't exist without a client so these objects can't be imported in Lite mode
                    //So lets not show that option then as it will error out and thus appear that this plugin doesn't work
                    if (!AyaBizUtils.Lite)
                    {
                        // The unit menus are hidden in Lite mode so the user cannot start an
                        // import that depends on clients owning units.
                        ret.Add(new GarroNexPluginMenuItem("MAIN_UNITS", "Units"));
                        ret.Add(new GarroNexPluginMenuItem("MAIN_UNIT_SERVICE_TYPES", "Unit service types"));
                    }
                    ret.Add(new GarroNexPluginMenuItem("MAIN_WORKORDER_STATUS", "Workorder status"));
                    ret.Add(new GarroNexPluginMenuItem("MAIN_WORKORDER_CATEGORY", "Workorder categories"));
                    ret.Add(new GarroNexPluginMenuItem("MAIN_WORKORDER_ITEM_TYPES", "Workorder item types"));

                    //when used in licensed mode, include this menu item:
                    if (LicensedMode)
                        ret.Add(new GarroNexPluginMenuItem("OPTIONS", "Duplicate import options"));
                    break;

                //</system-wide>
                default:

                    //<object specific>
                    ret.Add(new GarroNexPluginMenuItem("EXPORT_SELECTED", "Export item"));

                    //when used in licensed mode, include this menu item:
                    if (LicensedMode)
                        ret.Add(new GarroNexPluginMenuItem("OPTIONS", "Duplicate import options"));
                    break;
                //</object specific>


            }

            return ret;
        }
        #endregion

        //
        //Allow addition of menu items for MULTIPLE selected objects
        //See notes under single selected objects above
        //
        #region "Events Involving Multiple Selected Objects"
        public List<GarroNexPluginMenuItem> MultipleObjectsMenuOptions(RootObjectTypes objectType)
        {
            if (!ObjectsWeCanDealWith.Contains<RootObjectTypes>(objectType))
                return null;

            // Nothing has no meaning for a multi-selection, so no menu is offered for it.
            if (objectType == RootObjectTypes.Nothing)
                return null; //Not valid

            List<GarroNexPluginMenuItem> ret = new List<GarroNexPluginMenuItem>();

            // Only export is offered for multiple records, because imports are started from the
            // system-wide menu.
            ret.Add(new GarroNexPluginMenuItem("EXPORT_SELECTED", "Export selected items"));

            //when used in licensed mode, include this menu item:
            if (LicensedMode)
                ret.Add(new GarroNexPluginMenuItem("OPTIONS", "Duplicate import options"));

            return ret;
        }

       
        #endregion



        //
        //Raised when one of the menu items added above is executed by a user
        //commandKey is the key that was provided in the GarroNexPluginMenuItem item when the menu items were created above
        //
        #region "Events Involving a Single Selected Object"
        //
        //AFTER list evet, User has selected an opt-in menu item or double clicked a selected item
        //
        public bool CommandSelectedForList(string commandKey, RootObjectTypes objectType, List<Guid> objectIDList, object listObject)
        {
            // The method returns false for every key, including unknown ones. The host therefore
            // treats the event as handled even when nothing was done.
            switch (commandKey)
            {
                //Add a menu key for each opt-in menu option you previously provided

                case "EXPORT_SELECTED":
                    // The host's ID list is passed straight through, so the export works on
                    // exactly the rows the user selected.
                    ExportCSV.ExportList(objectType, objectIDList);
                    break;

                case "OPTIONS":
                    Util.ShowOptionsDialog();
                    break;

                default:
                    break;
            }

            //FALSE if plugin HANDLED the event, TRUE if further handling should occcur
            return false;
        }
        #endregion
        #region "Events Involving a Single Selected Object"
        //
        //AFTER menu event,User has selected an opt-in systemwide object menu from the GarroNex menu hook
        //
        public void CommandSelectedForSingleObject(string commandKey, RootObjectTypes objectType, object garroNexObject)
        {
            /**
             * This looks convoluted but because you can't just get any old object choice automatically from a cast
             * it needs cases for each choice
             * and we also need the ID of the object being selected whichever system menu it's from so a nested case is used
             * to grab this info.
             * If we didn't care about the ID of the object we would have a simple case statement and just display the form we want
             * for the choice made
             */
            Util.DupeCheck();

            // Util.DupeCheck above runs before every command here, including keys that end up in
            // default.
            switch (commandKey)
            {
                //the 'complications' are that you need to know the type first then get the appropriate info
                #region "system wide options"
                //SYSTEM WIDE OPTION NOTES
                //Allow initializing the object for import/export or to do other things
                //Most plugins would only deal with a single object type so nested case's would work here
            
                //<system-wide>
                case "MAIN_CLIENTS":
                    /**This is an example of how to display a form from inside this plugin */
                    ImportClient fc = new ImportClient();
                    // ShowDialog blocks until the form closes. A form shown modally is not
                    // disposed on close, so each case disposes it explicitly afterwards.
                    fc.ShowDialog();
                    fc.Dispose();
                    break;

                case "MAIN_PARTS":
                    ImportPart fp = new ImportPart();
                    fp.ShowDialog();
                    fp.Dispose();
                    break;

                case "MAIN_ASSEMBLIES":
                    ImportAssembly fa = new ImportAssembly();
                    fa.ShowDialog();
                    fa.Dispose();
                    break;

                case "MAIN_UNITS":
                    ImportUnit fu = new ImportUnit();
                    fu.ShowDialog();
                    fu.Dispose();
                    break;

                case "EXPORT_SELECTED":
                    //LIST ITEM COMMON

                    /**This is an example of how you can use the "garroNexObject" by grabbing it's ID property,
                     * which all garroNexobjects have.
                     * Use the 'common' method GetBizObjectID and feed that Guid to the export list method*/
                    List<Guid> ls = new List<Guid>(1);
                    // GetBizObjectID returns Guid.Empty when no ID can be read. In that case
                    // nothing is exported and the object's ToString text is shown instead.
                    Guid workorderitemID = AyaBizUtils.GetBizObjectID(garroNexObject);
                    if (workorderitemID == Guid.Empty)
                        System.Windows.Forms.MessageBox.Show("Can't export selected object, ID not found: " + garroNexObject.ToString());
                    else
                    {
                        // A one-item list is built so the single-record path can reuse the same
                        // ExportList call as multiple selection.
                        ls.Add(workorderitemID);
                        ExportCSV.ExportList(objectType, ls);

                    }
                    break;

                case "OPTIONS":
                    // Options does not depend on the object or its type, so it behaves the same
                    // from every menu.
                    Util.ShowOptionsDialog();
                    break;

                case "MAIN_WORKORDER_STATUS":
                    ImportWorkorderStatus fws = new ImportWorkorderStatus();
                    fws.ShowDialog();
                    fws.Dispose();
                    break;

                case "MAIN_WORKORDER_CATEGORY":
                    ImportWorkorderCategory fwc = new ImportWorkorderCategory();
                    fwc.ShowDialog();
                    fwc.Dispose();
                    break;

                case "MAIN_WORKORDER_ITEM_TYPES":
                    ImportWorkorderItemType fwit = new ImportWorkorderItemType();
                    fwit.ShowDialog();
                    fwit.Dispose();
                    break;

                case "MAIN_UNIT_SERVICE_TYPES":
                    ImportUnitServiceType fust = new ImportUnitServiceType();
                    fust.ShowDialog();
                    fust.Dispose();
                    break;

                case "MAIN_PRIORITIES":
                    ImportPriority fpri = new ImportPriority();
                    fpri.ShowDialog();
                    fpri.Dispose();
                    break;

                case "MAIN_PART_CATEGORY":
                    ImportPartCategory fpc = new ImportPartCategory();
                    fpc.ShowDialog();
                    fpc.Dispose();
                    break;

                case "MAIN_RATES":
                    ImportRate fr = new ImportRate();
                    fr.ShowDialog();
                    fr.Dispose();
                    break;

                //</system-wide>
                #endregion
                default:

                    // Unrecognised keys are ignored silently.
                    break;


            }//END MENU CHOICE SELECTED

        }
        #endregion



        #endregion //end EVENT HANDLERS interface methods


    }//EOF
}//eons
//======================================== CORE DATA STRUCTURES

#region TIMESTAMP
namespace GarroNex.PlugIn.ImportExportCSV
{

    public static class Timestamp
    {
        /// <summary>
        /// BuildAt hands this tick count to PluginAllowed and PluginTooNew in Initialize. Changing
        /// it changes whether the licensed extras are enabled and whether the expiry warning
        /// appears.
        /// </summary>
        private static DateTime timeStamp = new DateTime(638053345281656588L); //This is overwritten as part of the build process

        public static DateTime BuildAt
        {
             get { return timeStamp; }
        }
        public static string TimeStampedBy
        {
            get { return "GARRATO.GarroNex.BLL.TS";}
        }
    }//end of class
}//END NAMESPACE
#endregion
