using System;
using System.ComponentModel;


namespace Infragistics.WebUI.WebSchedule
{
    /// <summary>
    /// Defines the client events of the WebDayView
    /// </summary>
	public class WebDayViewClientEvents : Infragistics.WebUI.WebControls.SmartClientEvents
	{
        #region constants

        private static readonly string[] clientNames = new string[] { "initialize", "navigatenext", "navigateprevious", "click", "dblclick", "mousedown", "mouseup" };
        #endregion
        
        #region Constructor
		internal WebDayViewClientEvents( object owner, bool trackViewState )
			: base( owner, trackViewState )
		{
		}
        #endregion

        #region Properties

		#region Behavior

		#region Initialize

		/// <summary>
		/// Name of the javascript function that will be executed when the client side DayView has been initialized.
		/// </summary>
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
        [LocalizedDescription("LC_WebDayViewClientEvents_P_Initialize")]
		[DefaultValue( "" )]
		[NotifyParentProperty( true )]
        [Infragistics.WebUI.Design.ClientSideEventArguments("oDayView")]
		public string Initialize
		{
			get
			{
				return base.GetValue( clientNames[0], string.Empty );
			}
			set
			{
				base.SetValue( clientNames[0], value );
			}
		}

		#endregion //Initialize

        #region NavigateNext

        /// <summary>
		/// Name of the javascript function that will be executed when the DayView navigates to the next days.
		/// </summary>
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
        [LocalizedDescription("LC_WebDayViewClientEvents_P_NavigateNext")]
        [DefaultValue( "" )]
		[NotifyParentProperty( true )]
        [Infragistics.WebUI.Design.ClientSideEventArguments("oDayView, oEvent, numberOfDays")]
		public string NavigateNext
		{
			get
			{
				return base.GetValue( clientNames[1], string.Empty );
			}
			set
			{
				base.SetValue( clientNames[1], value );
			}
		}       
        
        #endregion NavigateNext

        #region NavigatePrevious

		/// <summary>
		/// Name of the javascript function that will be executed when the DayView navigates to the previous days.
		/// </summary>
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
        [LocalizedDescription("LC_WebDayViewClientEvents_P_NavigatePrevious")]
        [DefaultValue( "" )]
		[NotifyParentProperty( true )]
        [Infragistics.WebUI.Design.ClientSideEventArguments("oDayView, oEvent, numberOfDays")]
		public string NavigatePrevious
		{
			get
			{
				return base.GetValue( clientNames[2], string.Empty );
			}
			set
			{
				base.SetValue( clientNames[2], value );
			}
		}  
        
        #endregion NavigatePrevious

        #region Click

		/// <summary>
		/// Name of the javascript function that will be executed when the cell has been clicked.
		/// </summary>
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
        [LocalizedDescription("LC_WebDayViewClientEvents_P_Click")]
        [DefaultValue( "" )]
		[NotifyParentProperty( true )]
        [Infragistics.WebUI.Design.ClientSideEventArguments("oDayView, oEvent, element")]
		public string Click
		{
			get
			{
				return base.GetValue( clientNames[3], string.Empty );
			}
			set
			{
				base.SetValue( clientNames[3], value );
			}
		}

        #endregion Click

        #region DblClick

        /// <summary>
		/// Name of the javascript function that will be executed when the cell has been double clicked.
		/// </summary>
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
        [LocalizedDescription("LC_WebDayViewClientEvents_P_DblClick")]
        [DefaultValue( "" )]
		[NotifyParentProperty( true )]
        [Infragistics.WebUI.Design.ClientSideEventArguments("oDayView, oEvent, element")]
		public string DblClick
		{
			get
			{
				return base.GetValue( clientNames[4], string.Empty );
			}
			set
			{
				base.SetValue( clientNames[4], value );
			}
		}

		#endregion DblClick

        #region MouseDown

        /// <summary>
		/// Name of the javascript function that will be executed when a mouse button has been pressed on the cell.
		/// </summary>
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
        [LocalizedDescription("LC_WebDayViewClientEvents_P_MouseDown")]
        [DefaultValue( "" )]
		[NotifyParentProperty( true )]
        [Infragistics.WebUI.Design.ClientSideEventArguments("oDayView, oEvent, element")]
		public string MouseDown
		{
			get
			{
				return base.GetValue( clientNames[5], string.Empty );
			}
			set
			{
				base.SetValue( clientNames[5], value );
			}
		}

        #endregion MouseDown

        #region MouseUp

        /// <summary>
		/// Name of the javascript function that will be executed when a mouse button has been released on the cell.
		/// </summary>
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
        [LocalizedDescription("LC_WebDayViewClientEvents_P_MouseUp")]
        [DefaultValue( "" )]
		[NotifyParentProperty( true )]
        [Infragistics.WebUI.Design.ClientSideEventArguments("oDayView, oEvent, element")]
		public string MouseUp
		{
			get
			{
				return base.GetValue( clientNames[6], string.Empty );
			}
			set
			{
				base.SetValue( clientNames[6], value );
			}
		}
		#endregion MouseUp

		#endregion //Behavior

		#endregion Properties

		#region Base Class Overrides

		#region GetClientEventNameList
		protected override string[] GetClientEventNameList()
		{
			return clientNames;
		}
		#endregion GetClientEventNameList

		#endregion Base Class Overrides
	}
}
