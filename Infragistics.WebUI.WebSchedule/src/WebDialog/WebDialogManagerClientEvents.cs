/*
 * Exposes six client-side dialog event settings as string properties. Each one is stored and read
 * through the inherited GetValue and SetValue, keyed by a name from one static table.
 * GetClientEventNameList returns that same table, so the property keys and the reported list
 * always agree. Instances are built only inside this assembly, and the owner and view-state flag
 * pass straight to the base class.
 */
using System;

using Infragistics.WebUI.WebControls;
using System.ComponentModel;


namespace Infragistics.WebUI.WebDialog
{
	/// <summary>
	/// Summary description for WebDialogManagerClientEvents.
	/// </summary>
	public class WebDialogManagerClientEvents : SmartClientEvents
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="WebDialogManagerClientEvents"/> class.
		/// </summary>
		/// <param name="owner">
		/// A <see cref="System.Object"/>
		/// </param>
		/// <param name="trackViewState">
		/// A <see cref="System.Boolean"/>
		/// </param>
		internal WebDialogManagerClientEvents(object owner, bool trackViewState) : base(owner, trackViewState){}


		#region Client Event List

		/// <summary>
		/// Index order matters: DialogLoading uses slot 0 and DialogClosed uses slot 5. Reordering
		/// or inserting names here rebinds the properties to other keys. A new event needs its name
		/// appended here and a property that reads the new index.
		/// </summary>
		private static readonly string[]	clientNames =							new string[]{"DialogLoading","DialogLoaded","DialogValidating","DialogValidated","DialogClosing","DialogClosed"};

		[ DefaultValue(""),
		NotifyParentProperty( true ),
		LocalizedDescription("LC_WebDialogManager_P_DialogLoading")]
		public string DialogLoading
		{
			get
			{
				// Falls back to string.Empty when nothing has been stored, which matches the
				// DefaultValue of "" declared on the property.
				return GetValue( WebDialogManagerClientEvents.clientNames[0],string.Empty);
			}
			set
			{
				SetValue( WebDialogManagerClientEvents.clientNames[0], value);
			}
		}

		[ DefaultValue(""),
		NotifyParentProperty( true ),
		LocalizedDescription("LC_WebDialogManager_P_DialogLoaded")]
		public string DialogLoaded
		{
			get
			{
				return GetValue( WebDialogManagerClientEvents.clientNames[1],string.Empty);
			}
			set
			{
				SetValue(  WebDialogManagerClientEvents.clientNames[1], value);
			}
		}

		[ DefaultValue(""),
		NotifyParentProperty( true ),
		LocalizedDescription("LC_WebDialogManager_P_DialogValidating")]
		public string DialogValidating
		{
			get
			{
				return GetValue(WebDialogManagerClientEvents.clientNames[2],string.Empty);
			}
			set
			{
				SetValue( WebDialogManagerClientEvents.clientNames[2], value);
			}
		}

		[ DefaultValue(""),
		NotifyParentProperty( true ),
		LocalizedDescription("LC_WebDialogManager_P_DialogValidated")]
		public string DialogValidated
		{
			get
			{
				return GetValue( WebDialogManagerClientEvents.clientNames[3],string.Empty);
			}
			set
			{
				SetValue(  WebDialogManagerClientEvents.clientNames[3], value);
			}
		}

		[ DefaultValue(""),
		NotifyParentProperty( true ),
		LocalizedDescription("LC_WebDialogManager_P_DialogClosing")]
		public string DialogClosing
		{
			get
			{
				return GetValue( WebDialogManagerClientEvents.clientNames[4],string.Empty);
			}
			set
			{
				SetValue(  WebDialogManagerClientEvents.clientNames[4], value);
			}
		}

		[ DefaultValue(""),
		NotifyParentProperty( true ),
		LocalizedDescription("LC_WebDialogManager_P_DialogClosed")]
		public string DialogClosed
		{
			get
			{
				return GetValue( WebDialogManagerClientEvents.clientNames[5],string.Empty);
			}
			set
			{
				SetValue(  WebDialogManagerClientEvents.clientNames[5], value);
			}
		}

		/// <summary>
		/// Returns the shared static array itself, so every instance reports the same six names in
		/// the same order the properties use.
		/// </summary>
		protected override string[] GetClientEventNameList (){
			return WebDialogManagerClientEvents.clientNames;
		}
		#endregion //Client Event List
	}
}
