using System;
using System.ComponentModel;

using System.Drawing.Design;

namespace Infragistics.WebUI.WebSchedule
{
		#region WebCalendarViewClientEvents Event Handlers

	/// <summary>
	/// Represents a wrapper class that holds all of the client side events (event handler names) for the WebCalendarView.
	/// </summary>
	public class WebCalendarViewClientEvents : Infragistics.WebUI.WebControls.SmartClientEvents
	{
		#region Private Variables
		private static readonly string[] clientNames = (string[])new string[]{
																			  "initialize",
																			  "navigate",
																			  "renderday",
																			  "click",
																			  "dblclick", 
																			  "mousedown",
																			  "mouseup"};
		#endregion

		// Constructor
		internal WebCalendarViewClientEvents(object owner, bool trackViewState) : base(owner, trackViewState) {}

		#region Initialize

		/// <summary>
		/// Client event fired by the WebCalendarView when the WebCalendarView is initialized in the Client.
		/// </summary>
        [Infragistics.WebUI.Design.ClientSideEventArguments("oCalendarView")]
		[LocalizedDescription("LC_WebCalendarViewClientEvents_P_Initialize")]
		[DefaultValue("")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		public string Initialize
		{
			get{return GetValue(clientNames[0], string.Empty);}
			set{SetValue(clientNames[0], value);}
		}

		#endregion
		#region Navigate

		/// <summary>
		/// Client event fired by the WebCalendarView after the event has been navigated.
		/// </summary>
        [LocalizedDescription("LC_WebCalendarViewClientEvents_P_Navigate")]
        [Infragistics.WebUI.Design.ClientSideEventArgumentsAttribute("oCalendarView, oEvent, date")]
		[DefaultValue("")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		public string Navigate
		{
			get{return GetValue(clientNames[1], string.Empty);}
			set{SetValue(clientNames[1], value);}
		}

		#endregion
		#region RenderDay

		/// <summary>
		/// Client event fired by the WebCalendarView when the day is rendered, allowing you to dynamically change the day cell label, add styling, or add controls.
		/// </summary>
        [LocalizedDescription("LC_WebCalendarViewClientEvents_P_RenderDay")]
        [Infragistics.WebUI.Design.ClientSideEventArgumentsAttribute("oCalendarView, oEvent, day")]
		[DefaultValue("")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        
		public string RenderDay
		{
            
			get{return GetValue(clientNames[2], string.Empty);}
			set{SetValue(clientNames[2], value);}
		}

		#endregion
		#region Click

		/// <summary>
		/// Client event fired by the WebCalendarView when the event has been clicked.
		/// </summary>
        [LocalizedDescription("LC_WebCalendarViewClientEvents_P_Click")]
        [Infragistics.WebUI.Design.ClientSideEventArgumentsAttribute("oCalendarView, oEvent, element")]
		[DefaultValue("")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		public string Click
		{
			get{return GetValue(clientNames[3], string.Empty);}
			set{SetValue(clientNames[3], value);}
		}

		#endregion
		#region DblClick

		/// <summary>
		/// Client event fired by the WebCalendarView when a user double-clicks the mouse.
		/// </summary>
        [LocalizedDescription("LC_WebCalendarViewClientEvents_P_DblClick")]
        [Infragistics.WebUI.Design.ClientSideEventArgumentsAttribute("oCalendarView, oEvent, element")]
		[DefaultValue("")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		public string DblClick
		{
			get{return GetValue(clientNames[4], string.Empty);}
			set{SetValue(clientNames[4], value);}
		}

		#endregion
		#region MouseDown

		/// <summary>
		/// Client event fired by the WebCalendarView when a user clicks the mouse down button.
		/// </summary>
        [LocalizedDescription("LC_WebCalendarViewClientEvents_P_MouseDown")]
        [Infragistics.WebUI.Design.ClientSideEventArgumentsAttribute("oCalendarView, oEvent, element")]
		[DefaultValue("")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		public string MouseDown
		{
			get{return GetValue(clientNames[5], string.Empty);}
			set{SetValue(clientNames[5], value);}
		}
		#endregion

		#region MouseUp

		/// <summary>
		/// Client event fired by the WebCalendarView when a user releases the mouse over this element.
		/// </summary>
        [LocalizedDescription("LC_WebCalendarViewClientEvents_P_MouseUp")]
        [Infragistics.WebUI.Design.ClientSideEventArgumentsAttribute("oCalendarView, oEvent, element")]
		[DefaultValue("")]
		[NotifyParentProperty(true)]
		[Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
		public string MouseUp
		{
			get{return GetValue(clientNames[6], string.Empty);}
			set{SetValue(clientNames[6], value);}
		}
		#endregion

		/// <summary>
		/// Overridden. Returns the client side event handler names for the WebCalendarView.
		/// </summary>	
		protected override string[] GetClientEventNameList()
		{
			return clientNames;
		}
	}
		#endregion
}
