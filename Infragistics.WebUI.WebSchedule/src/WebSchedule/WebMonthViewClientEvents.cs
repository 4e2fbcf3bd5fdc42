#region Using directives

using System;
using System.ComponentModel;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Design;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Defines the events of the month view that can be handled on the client (i.e. in javascript)
	/// </summary>
	public class WebMonthViewClientEvents : Infragistics.WebUI.WebControls.SmartClientEvents
	{
		private static readonly string []clientNames =	{ 
													"initialize", 
													"navigatenext", 
													"navigateprevious", 
													"click", 
													"dblclick", 
													"mousedown", 
													"mouseup"
												};

		private const string ClientSideEventEditorName = "Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb";

		internal WebMonthViewClientEvents(object owner, bool trackViewState) : base(owner, trackViewState)
		{
		}

		#region Initialize

		/// <summary>
		/// Occurs when the month view is initialized on the client
		/// </summary>
		[LocalizedDescription("LD_WebMonthViewClientEvents_P_Initialize")]
		[DefaultValue("")]
		[Editor(ClientSideEventEditorName, typeof(System.Drawing.Design.UITypeEditor))]
		[ClientSideEventArguments("oMonthView")]
		[NotifyParentProperty(true)]
		public string Initialize
		{
			get { return this.GetValue( WebMonthViewClientEvents.clientNames[0], String.Empty ); }
			set { this.SetValue( WebMonthViewClientEvents.clientNames[0], value ); }
		}

		#endregion // Initialize

		#region NavigateNext

		/// <summary>
		/// Occurs when the month view navigates forward
		/// </summary>
		[LocalizedDescription("LD_WebMonthViewClientEvents_P_NavigateNext")]
		[DefaultValue("")]
		[Editor(ClientSideEventEditorName, typeof(System.Drawing.Design.UITypeEditor))]
		[ClientSideEventArguments("oMonthView, oEvent, numberOfMonths")]
		[NotifyParentProperty(true)]
		public string NavigateNext
		{
			get { return this.GetValue( WebMonthViewClientEvents.clientNames[1], String.Empty ); }
			set { this.SetValue( WebMonthViewClientEvents.clientNames[1], value ); }
		}

		#endregion // NavigateNext

		#region NavigatePrevious

		/// <summary>
		/// Occurs when the month view navigates backward
		/// </summary>
		[LocalizedDescription("LD_WebMonthViewClientEvents_P_NavigatePrevious")]
		[DefaultValue("")]
		[Editor(ClientSideEventEditorName, typeof(System.Drawing.Design.UITypeEditor))]
		[ClientSideEventArguments("oMonthView, oEvent, numberOfMonths")]
		[NotifyParentProperty(true)]
		public string NavigatePrevious
		{
			get { return this.GetValue( WebMonthViewClientEvents.clientNames[2], String.Empty ); }
			set { this.SetValue( WebMonthViewClientEvents.clientNames[2], value ); }
		}

		#endregion // NavigatePrevious

		#region Click

		/// <summary>
		/// Occurs when an element of the month view is clicked
		/// </summary>
		[LocalizedDescription("LD_WebMonthViewClientEvents_P_Click")]
		[DefaultValue("")]
		[Editor(ClientSideEventEditorName, typeof(System.Drawing.Design.UITypeEditor))]
		[ClientSideEventArguments("oMonthView, oEvent, element")]
		[NotifyParentProperty(true)]
		public string Click
		{
			get { return this.GetValue( WebMonthViewClientEvents.clientNames[3], String.Empty ); }
			set { this.SetValue( WebMonthViewClientEvents.clientNames[3], value ); }
		}

		#endregion // Click

		#region DblClick

		/// <summary>
		/// Occurs when an element of the month view is double clicked
		/// </summary>
		[LocalizedDescription("LD_WebMonthViewClientEvents_P_DblClick")]
		[DefaultValue("")]
		[Editor(ClientSideEventEditorName, typeof(System.Drawing.Design.UITypeEditor))]
		[ClientSideEventArguments("oMonthView, oEvent, element")]
		[NotifyParentProperty(true)]
		public string DblClick
		{
			get { return this.GetValue( WebMonthViewClientEvents.clientNames[4], String.Empty ); }
			set { this.SetValue( WebMonthViewClientEvents.clientNames[4], value ); }
		}

		#endregion // DblClick

		#region MouseDown

		/// <summary>
		/// Occurs when a mouse button is pressed over an element of the month view
		/// </summary>
		[LocalizedDescription("LD_WebMonthViewClientEvents_P_MouseDown")]
		[DefaultValue("")]
		[Editor(ClientSideEventEditorName, typeof(System.Drawing.Design.UITypeEditor))]
		[ClientSideEventArguments("oMonthView, oEvent, element")]
		[NotifyParentProperty(true)]
		public string MouseDown
		{
			get { return this.GetValue( WebMonthViewClientEvents.clientNames[5], String.Empty ); }
			set { this.SetValue( WebMonthViewClientEvents.clientNames[5], value ); }
		}

		#endregion // MouseDown

		#region MouseUp

		/// <summary>
		/// Occurs when a mouse button is released over an element of the month view
		/// </summary>
		[LocalizedDescription("LD_WebMonthViewClientEvents_P_MouseUp")]
		[DefaultValue("")]
		[Editor(ClientSideEventEditorName, typeof(System.Drawing.Design.UITypeEditor))]
		[ClientSideEventArguments("oMonthView, oEvent, element")]
		[NotifyParentProperty(true)]
		public string MouseUp
		{
			get { return this.GetValue( WebMonthViewClientEvents.clientNames[6], String.Empty ); }
			set { this.SetValue( WebMonthViewClientEvents.clientNames[6], value ); }
		}

		#endregion // MouseUp

		/// <summary>
		/// Returns the client event names associated with the month view. (Protected)
		/// </summary>
		/// <returns>An array of the client event names</returns>
		protected override string[] GetClientEventNameList()
		{
			return WebMonthViewClientEvents.clientNames;
		}
	}
}
