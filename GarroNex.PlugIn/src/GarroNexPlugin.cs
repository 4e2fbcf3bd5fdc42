using System;
using System.Collections.Generic;
using GARRATO.GarroNex.BLL;
using System.Drawing;
using System.Resources;


namespace GarroNex.PlugIn
{
    //GarroNex plugin implementation

    /// <summary>
    /// GarroNexPluginMenuItem represents an entry that the plugin wants added to a menu
    /// This structure is passed in a list to GarroNex for single and multi object menus.
    /// Since structures are value types and thus in some cases copied as they pass across method and property boundaries
    /// public methods and properties return a copy of the internal member instead of a reference to the member itself
    /// </summary>
    [Serializable]
    public struct GarroNexPluginMenuItem
    {
        /// <summary>
        /// Fields are internal so only this assembly can set them; outside code reads them through
        /// the get-only properties below, so an item cannot be changed after construction.
        /// </summary>
        internal String mCommandKey;
        internal String mDisplay;
        internal System.Drawing.Image mMenuItemLargeImage;
        internal System.Drawing.Image mMenuItemSmallImage;

        /// <summary>
        /// Arguments are stored as given with no null check; any of the four may be null and will
        /// come back null from its property.
        /// </summary>
        public GarroNexPluginMenuItem(String ItemKey, String ItemDisplay, System.Drawing.Image LargeMenuImage, System.Drawing.Image SmallMenuImage)
        {
            mCommandKey = ItemKey;
            mDisplay = ItemDisplay;
            mMenuItemLargeImage = LargeMenuImage;
            mMenuItemSmallImage = SmallMenuImage;
        }

        /// <summary>
        /// A text-only entry (no images); the plug-ins call this form.
        /// </summary>
        public GarroNexPluginMenuItem(String ItemKey, String ItemDisplay)
            : this(ItemKey, ItemDisplay, null, null)
        {
        }

        /// <summary>
        /// Key handed back to CommandSelectedForList or CommandSelectedForSingleObject when the
        /// user picks this entry.
        /// </summary>
        public String CommandKey
        {
            get
            {
                return mCommandKey;
            }
        }

        public String Display
        {
            get
            {
                return mDisplay;
            }
        }

        /// <summary>
        /// Returns the stored Image reference itself; copying the struct copies the reference, not
        /// the image.
        /// </summary>
        public System.Drawing.Image MenuItemLargeImage
        {
            get
            {
                return mMenuItemLargeImage;
            }
        }

        public System.Drawing.Image MenuItemSmallImage
        {
            get
            {
                return mMenuItemSmallImage;
            }
        }

    }

    /// <summary>
    /// Interface defines Methods, Properties and other GarroNex "plugin" members
    /// </summary>
    public interface IGarroNexPlugin
    {
        //Plugin Identification
        String PluginName { get; }
        String PluginVersion { get; }
        System.Guid PluginID { get; }
        String About { get; }

        //Plugin Graphical Support
        System.Drawing.Image PluginSmallIcon { get; }
        System.Drawing.Image PluginLargeIcon { get; }


        //Plugin Resources
        ResourceManager GarroNexResourceManager { set; }

        /// <summary>
        /// This pumps AN version information into the PlugIn so it knows what version it's dealing with
        /// It should check this and return false if it doesn't
        /// Also it passes a text table to the plugin that it should use
        /// when displaying any text so that GarroNex localized commands are
        /// On return from that call plugin should use the clients localized texts when displaying messages to the user for consistency with GarroNex
        /// </summary>
        /// <param name="GarroNexVersion"></param>
        /// <param name="localizedText"></param>
        /// <returns></returns>
        bool Initialize(System.Version GarroNexVersion, LocalizedTextTable localizedText);
        /// <summary>
        /// Counterpart to Initialize.
        /// </summary>
        void Close();

        //Plugin menu methodss
        bool SingleObjectMenuShow(RootObjectTypes objectType);
        bool MultipleObjectsMenuShow(RootObjectTypes objectType);
        /// <summary>
        /// Entries for one record; garroNexObject is passed as object, so the plugin must cast it by
        /// objectType.
        /// </summary>
        List<GarroNexPluginMenuItem> SingleObjectMenuOptions(RootObjectTypes objectType, object garroNexObject);
        List<GarroNexPluginMenuItem> MultipleObjectsMenuOptions(RootObjectTypes objectType);
        /// <summary>
        /// Unlike the single-object command this one returns a bool result to the caller.
        /// </summary>
        bool CommandSelectedForList(String commandKey, RootObjectTypes objectType, List<Guid> objectIDList, object listObject);
        void CommandSelectedForSingleObject(String commandKey, RootObjectTypes objectType, object garroNexObject);

    }

}
