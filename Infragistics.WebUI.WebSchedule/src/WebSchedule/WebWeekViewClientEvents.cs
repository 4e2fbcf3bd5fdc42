/*
 * Stores the client-side script handler for each week-view event as a string value keyed by event
 * name, and gives the list of names to the base through GetClientEventNameList. Each property
 * reads and writes one slot named in clientNames and returns an empty string when nothing is set.
 * The attributes tell the designer which argument names each script handler receives.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using Infragistics.WebUI.Design;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Client-side events of the WebWeekView control.
	/// </summary>
	public class WebWeekViewClientEvents : SmartClientEvents
	{
		/// <summary>
		/// Each property reads a fixed index into this array, and GetClientEventNameList returns
		/// the same array. Reordering entries would therefore swap which stored value a property
		/// reads. A new event needs both a name here and a property using its index.
		/// </summary>
		private static readonly string[] clientNames = new string[] { "initialize", 
																"navigatenext",
																"navigateprevious", "click", "dblclick", "mousedown", "mouseup"};
 
		/// <summary>
		/// Can only be constructed inside the assembly. The owner and tracking flag go straight to
		/// the base, which WebWeekView.ClientEvents does on first access.
		/// </summary>
		internal WebWeekViewClientEvents(object owner, bool trackViewState) : base(owner, trackViewState)
		{ 
		}

		#region Public Properties

		/// <summary>
		/// Defaults to the empty string, matching the getter's fallback, so an unset handler counts
		/// as the default value.
		/// </summary>
		[DefaultValue("")]
		[LocalizedDescription("LC_WebWeekViewClientEvents_P_Initialize")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		[ClientSideEventArguments("oWeekView")]
		public string Initialize
		{
			get
			{
				return base.GetValue(clientNames[0], string.Empty);
			}
			set
			{				
				base.SetValue(clientNames[0], value);
			}
		}



		[DefaultValue("")]
		[LocalizedDescription("LC_WebWeekViewClientEvents_P_NavigateNext")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		[ClientSideEventArguments("oWeekView, oEvent, numberOfDays")]
		public string NavigateNext
		{
			get
			{
				return base.GetValue(clientNames[1], string.Empty);
			}
			set
			{				
				base.SetValue(clientNames[1], value);
			}
		}



		[DefaultValue("")]
		[LocalizedDescription("LC_WebWeekViewClientEvents_P_NavigatePrevious")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		[ClientSideEventArguments("oWeekView, oEvent, numberOfDays")]
		public string NavigatePrevious
		{
			get
			{
				return base.GetValue(clientNames[2], string.Empty);
			}
			set
			{				
				base.SetValue(clientNames[2], value);
			}
		}

		[DefaultValue("")]
		[LocalizedDescription("LC_WebWeekViewClientEvents_P_Click")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		[ClientSideEventArguments("oWeekView, oEvent, element")]
		public string Click
		{
			get
			{
				return base.GetValue(clientNames[3], string.Empty);
			}
			set
			{				
				base.SetValue(clientNames[3], value);
			}
		}

		[DefaultValue("")]
		[LocalizedDescription("LC_WebWeekViewClientEvents_P_DblClick")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		[ClientSideEventArguments("oWeekView, oEvent, element")]
		public string DblClick
		{
			get
			{
				return base.GetValue(clientNames[4], string.Empty);
			}
			set
			{				
				base.SetValue(clientNames[4], value);
			}
		}

		[DefaultValue("")]
		[LocalizedDescription("LC_WebWeekViewClientEvents_P_MouseDown")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		[ClientSideEventArguments("oWeekView, oEvent, element")]
		public string MouseDown
		{
			get
			{
				return base.GetValue(clientNames[5], string.Empty);
			}
			set
			{				
				base.SetValue(clientNames[5], value);
			}
		}

		[DefaultValue("")]
		[LocalizedDescription("LC_WebWeekViewClientEvents_P_MouseUp")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		[ClientSideEventArguments("oWeekView, oEvent, element")]
		public string MouseUp
		{
			get
			{
				return base.GetValue(clientNames[6], string.Empty);
			}
			set
			{				
				base.SetValue(clientNames[6], value);
			}
		}

		#endregion //Public Properties

		#region Overrides

		/// <summary>
		/// Returns the same array the properties index into, which keeps names and property slots
		/// aligned.
		/// </summary>
		protected override string[] GetClientEventNameList()
		{
			return clientNames;
		}  
  
		#endregion //Overrides
	}
}
