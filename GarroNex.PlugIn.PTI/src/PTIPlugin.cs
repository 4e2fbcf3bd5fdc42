using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Resources; //for PIs
using GARRATO.GarroNex.BLL;
using AyaLocal = GarroNex.PlugIn.PTI;



namespace GarroNex.PlugIn.PTI
	{
	/// <summary>
	/// Main plugIn class object
	/// </summary>
	class PTIPlugin : GarroNex.PlugIn.IGarroNexPlugin
		{
		///IMPORTANT NOTE
		/// If you subscribe to an object and it requests the property to know if you have the menu items set
		/// make sure that the method to populate the menus can work properly even if the drivers aren't available
		/// otherwise the bad log errors will shoot off the charts because the commands will not be available at the
		/// right moment and then the client code will call it again
		#region INTERFACE PROPERTIES


		/*IMPORTANT SUBSCRIPTION NOTE:
		 * DO NOT CHANGE THE NAME OR CLIENT NUMBER PASSED
		 * TO THESE THREE FUNCTIONS THIS IS THE ITENTIFIER 
		 * THAT USERS PURCHASE TO ENABLE SUBSCRIPTION ACCESS
		 * 
		 * hard coded in this interface are the calls to:
		 * 
		 * AyaBizUtils.PluginSubscriptionExists(string plugInName)
		 * AyaBizUtils.PluginAllowed(string plugInName, DateTime PluginBuildTime);
		 * AyaBizUtils.PluginTooNew(string plugInName, DateTime PluginBuildTime);
		 * (inside Init method below)
		 */

		///<summary>
		///Plugin name to register with PlugIn manager and show user
		///</summary>
		public string PluginName
			{
			// The displayed name comes from the string table and is a different entry from the
			// subscription name that Initialize checks.
			get { return StringTable.Get(9794); }
			}

		///<summary>
		///ID of this plugin, must be unique
		///</summary>
		public System.Guid PluginID
			{
			// Built from a string-table entry on every call. new Guid throws FormatException if
			// that entry is not a valid Guid string.
			get { return new System.Guid(StringTable.Get(19278)); }
			}


		///<summary>
		///small icon to identify this plugin, 16x16 pixel bitmap preferred
		///</summary>
		public System.Drawing.Image PluginSmallIcon
			{
			get
				{
				return PTIResources.PTI16;
				}
			}

		///<summary>
		///Larger icon to identify this plugin, 32x32 pixel bitmap preferred
		///</summary>
		public System.Drawing.Image PluginLargeIcon
			{
			get
				{
				return PTIResources.PTI32;
				}
			}



		///<summary>
		///Each plugin to GarroNex needs a resource manager that will operate on it's resources
		///</summary>
		public System.Resources.ResourceManager GarroNexResourceManager
			{
			set
				{
				AyaLocal.Util.AyaResource = value;
				}
			}

		///<summary>
		///Version of this plugin, should be incremented when upgrades occur
		///</summary>
		public string PluginVersion
			{
			get { return StringTable.Get(19355); }
			}

		///<summary>
		///Set About string with anything interesting text wise to appear in Help->About
		///</summary>
		public string About
			{
			get { return StringTable.Get(19362); }
			}

		#endregion



		/// <summary>
		/// Static, so these values are shared by all instances of the plug-in. They are set by
		/// Initialize and PreFlightCheck.
		/// </summary>
		private static bool pluginAllowed = false;
		private static bool preFlightPassed = false;
		private static List<GARRATO.GarroNex.BLL.RootObjectTypes> objectTypes;






		#region INTERFACE METHODS
		///<summary>
		///Initialize plugin with the GarroNex version, running region code and the loclized text table (not the full translation family see the LocalizedTextTable class in BLL)
		/// </summary>
		public bool Initialize(System.Version GarroNexVersion, LocalizedTextTable localizedText)
			{
			//store it
			AyaLocal.Util.LocaleText = localizedText;

			// If no subscription exists under the first name, a second name is tried. The result
			// of that second lookup is not checked here; PluginAllowed decides.
			string pluginName = StringTable.Get(19399);
			//see if the subscription is in effect
			if (!GARRATO.GarroNex.BLL.AyaBizUtils.PluginSubscriptionExists(pluginName))
				{
				pluginName = StringTable.Get(19450);
				}

			pluginAllowed = GARRATO.GarroNex.BLL.AyaBizUtils.PluginAllowed(pluginName, AyaLocal.Timestamp.BuildAt);
			// A plug-in that is merely not allowed still loads. Only the too-new case refuses
			// here; otherwise the refusal shows up later, when a menu is requested.
			if (!pluginAllowed)
				{
				//NOT allowed
				if (GARRATO.GarroNex.BLL.AyaBizUtils.PluginTooNew(pluginName, AyaLocal.Timestamp.BuildAt))
					{
					System.Windows.Forms.MessageBox.Show(StringTable.Get(19523) + AyaLocal.Timestamp.BuildAt.ToString() + StringTable.Get(19610)
						+ GARRATO.GarroNex.BLL.AyaBizUtils.PluginSubscriptionDate(pluginName).ToString() + StringTable.Get(19701));
					return false;
					}
				}

			//Be sure to check it's a plugin with it's built for garroNex version so you have the right API calls available
			if (GarroNexVersion.Major != 7)
				{
				// Only major version 7 is accepted. Any other major version, older or newer, stops
				// the plug-in from loading.
				DialogResult response = System.Windows.Forms.MessageBox.Show(StringTable.Get(19883));
				return false;
				}

			//GarroNex global settings
			AyaLocal.Util.GlobalSettings = GARRATO.GarroNex.BLL.AyaBizUtils.GlobalSettings;
			//Load only the root objects that plugin is interested in so as not to waste time on "flowthrough"
			objectTypes = new List<GARRATO.GarroNex.BLL.RootObjectTypes>();
			//main window and service workorder form (the types the host passes)
			objectTypes.Add(GARRATO.GarroNex.BLL.RootObjectTypes.Nothing);
			objectTypes.Add(GARRATO.GarroNex.BLL.RootObjectTypes.WorkorderService);
			// objectTypes is only created on this successful path. If Initialize returned false
			// earlier and the menu methods were still called, they would throw
			// NullReferenceException.
			return true;
			}

		///<summary>
		///This is last call to plugin before unloading so it can clean up anything it needs to
		///</summary>
		public void Close()
			{
			}



		///<summary>
		///This method returns true/false when GarroNex wants to know if it should show options to the user on it's object menu
		///PlugIn should return true only if it has commands to offer for the given objectType otherwise it will be never called for that object
		///</summary>
		public bool SingleObjectMenuShow(GARRATO.GarroNex.BLL.RootObjectTypes objectType)
			{
			// Only the main window and service work orders get a menu, for both single-object and list views.
			if (objectTypes.Contains(objectType))
				return true;
			else
				return false;
			}



		///<summary>
		///This method returns true/false when GarroNex wants to know if it should show options to the user on it's list menu
		///Plugin should return true only if it has commands to offer for the given objectType
		///</summary>
		public bool MultipleObjectsMenuShow(GARRATO.GarroNex.BLL.RootObjectTypes objectType)
			{
			if (objectTypes.Contains(objectType))
				return true;
			else
				return false;
			}



		///<summary>
		///Return plugin menu choices for a single object
		///These will be styled to match the rest of GarroNexClient menu items so don't try to set fonts for these
		///</summary>
		public List<GarroNex.PlugIn.GarroNexPluginMenuItem> SingleObjectMenuOptions(GARRATO.GarroNex.BLL.RootObjectTypes objectType, object garroNexObject)
			{
			// The refusal message is shown each time the menu is built for the main window or a
			// service work order while the plug-in is not allowed.
			if (!objectTypes.Contains(objectType))
				return null;

			//------------------------------------------------------------
			//Check that the driver object is OK First
			if (!pluginAllowed)
				{
				DialogResult response = System.Windows.Forms.MessageBox.Show(StringTable.Get(19982));
				return null;
				}
			if (!PreFlightCheck())
				{
				return null;
				}

			//----------------------------------------------------------------

			List<GarroNex.PlugIn.GarroNexPluginMenuItem> ret = new List<GarroNex.PlugIn.GarroNexPluginMenuItem>();
			switch (objectType)
				{
				case GARRATO.GarroNex.BLL.RootObjectTypes.Nothing:
				case GARRATO.GarroNex.BLL.RootObjectTypes.WorkorderService:
					ret.Add(new GarroNex.PlugIn.GarroNexPluginMenuItem(StringTable.Get(20138), StringTable.Get(20147), PTIResources.PTI32, PTIResources.PTI16));
					// The first item is added whenever PreFlightCheck returned true, and reaching
					// this point requires that, so preFlightPassed is already true here and both
					// items are shown.
					if (preFlightPassed)
						{
						ret.Add(new GarroNex.PlugIn.GarroNexPluginMenuItem(StringTable.Get(20164), StringTable.Get(20181), null, null));
						}
					break;
				}
			return ret;
			}

		///<summary>
		///Return plugin menu choices for list of objects
		///Styled by GarroNex to match rest of menu choices
		///
		///</summary>
		public List<GarroNex.PlugIn.GarroNexPluginMenuItem> MultipleObjectsMenuOptions(GARRATO.GarroNex.BLL.RootObjectTypes objectType)
			{
			// No list commands are offered, even though MultipleObjectsMenuShow returns true for
			// the registered types.
			return null;
			}


		///<summary>
		///Commans selected for a list of objects
		///</summary>
		public bool CommandSelectedForList(string commandKey, GARRATO.GarroNex.BLL.RootObjectTypes objectType,
				List<System.Guid> objectIDList, object listObject)
			{
			return false;
			}



		///<summary>
		///Commans selected for a single object
		///</summary>
		public void CommandSelectedForSingleObject(string commandKey, GARRATO.GarroNex.BLL.RootObjectTypes objectType,
				object garroNexObject)
			{
			if (!objectTypes.Contains(objectType))
				return;

			// Command keys are matched against the same string-table entries used when building
			// the menu. Changing one side breaks the dispatch.
			if (commandKey == StringTable.Get(20138))
				{
				MainForm frm = new MainForm();
				frm.Show();
				}
			else if (commandKey == StringTable.Get(20164))
				{
				// The accounting list cache is rebuilt before the GarroNex list cache.
				AyaLocal.Util.PopulatePTListCache();
				AyaLocal.Util.PopulateAyaListCache();
				}
			}

		#endregion Interface methods




		// THESE MUST BE FAST BECAUSE THEY ARE CALLED EVERY TIME THE PLUGIN MENU SHOWS!
		private bool PreFlightCheck()
			{
			//First run check?
			if (preFlightPassed)
				return true;
			AyaLocal.Util.pfstat pref = AyaLocal.Util.PreFlightCheck();
			if (pref == AyaLocal.Util.pfstat.OK)
				{
				preFlightPassed = true;
				return true;
				}
			else
				{
				GARRATO.GarroNex.BLL.IntegrationLog.Log(AyaLocal.Util.PTID, StringTable.Get(20238));
				preFlightPassed=false;
				return false;
				}
			}
		}//eof class
	}//eof namespace
