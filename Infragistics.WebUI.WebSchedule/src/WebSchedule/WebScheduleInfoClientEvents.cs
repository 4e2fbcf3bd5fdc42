/*
 * Exposes the names of client-side JavaScript handlers for a WebScheduleInfo control as ten string
 * properties, one per client event. Each property reads and writes its value through the base
 * SmartClientEvents GetValue and SetValue, keyed by the event name at a fixed position in a shared
 * static name array. The base class gets that array through GetClientEventNameList. It asks
 * IsAutoPostBack, by array index, whether an event should post back. Only the two active-day
 * events can answer yes, and then only when the owning WebScheduleInfo reports that its active-day
 * events are registered.
 */
using System;
using Infragistics.WebUI.WebControls;
using System.ComponentModel;
using System.Drawing.Design;

using Infragistics.WebUI.Design;

namespace Infragistics.WebUI.WebSchedule
{
    /// <summary>
    /// This instance contains client events for the WebScheduleInfo control <see cref="WebScheduleInfo"/>.
    /// </summary>
    public class WebScheduleInfoClientEvents : SmartClientEvents
    {
        /// <summary>
        /// Order matters here: each property below reads a fixed index into this array, and
        /// IsAutoPostBack tests indices 0 and 1. Inserting or reordering names shifts which name a
        /// property and the postback rule see. For example, a name inserted at the front would move
        /// "ActiveDayChanging" to index 1 while the ActiveDayChanging property still reads index 0.
        /// </summary>
        private static readonly string[] clientNames = new string[] {
			"ActiveDayChanging",
			"ActiveDayChanged",
			"ActivityAdding",
			"ActivityDialogEdit", 
			"ActivityUpdating",
			"ActivityDeleting",
			"ActivityDialogOpening",
			"ReminderDialogOpening",
            "ActiveResourceChanging",
			"ActiveResourceChanged"
		};

        /// <summary>
        /// Internal, so only code in this assembly creates the instance. The owner is handed to the
        /// base class and later cast to WebScheduleInfo in IsAutoPostBack, so it must be a
        /// WebScheduleInfo or that cast throws InvalidCastException.
        /// </summary>
        internal WebScheduleInfoClientEvents(Object owner, bool trackViewState)		
            : base( owner, trackViewState )
		{
		}	

        #region ActiveDayChanging

        /// <summary>
        /// The javascript function to execute when the 'ActiveDayChanging' event is fired.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue( "")]
        [LocalizedDescription("LC_WebScheduleInfo_P_ActiveDayChanging")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent, oldDate, newDate")]
        public string ActiveDayChanging
        {
            get 
            {
                // Looks up the value under the name at index 0 and passes string.Empty as the
                // default argument, which matches the DefaultValue("") attribute above.
                return this.GetValue( WebScheduleInfoClientEvents.clientNames[0], string.Empty );
            }
            set 
            {
                // Stores under the same index-0 name the getter reads; changing the index in only
                // one accessor would make the property read a different entry than it writes.
                this.SetValue( WebScheduleInfoClientEvents.clientNames[0], value );
            }
        }
        #endregion //ActiveDayChanging

        #region ActiveDayChanged

        /// <summary>
        /// The javascript function to execute when the 'ActiveDayChanged' event is fired.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfo_P_ActiveDayChanged")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent, newDate")]
        public string ActiveDayChanged
        {
            get
            {
                // Index 1 is the second of the two positions that IsAutoPostBack checks, so this
                // handler shares its postback answer with ActiveDayChanging.
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[1], string.Empty);
            }
            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[1], value);
            }
        }
        #endregion //ActiveDayChanged

        #region ActivityAdding

        /// <summary>
        /// The javascript function to execute when the 'ActivityAdding' event is fired.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfo_P_ActivityAdding")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent, oActivity, id")]
        public string ActivityAdding
        {
            get
            {
                // Index 2; this and every later event name fall through to the false branch of
                // IsAutoPostBack.
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[2], string.Empty);
            }
            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[2], value);
            }
        }
        #endregion //ActivityAdding

        #region ActivityDialogEdit

        /// <summary>
        /// The javascript function to execute when the 'ActivityDialogEdit' event is fired.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfo_P_ActivityDialogEdit")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent, oActivityEditProps")]
        public string ActivityDialogEdit
        {
            get
            {
                // Index 3, matching the fourth entry of clientNames.
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[3], string.Empty);
            }
            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[3], value);
            }
        }

        #endregion //ActivityDialogEdit

        #region ActivityUpdating
        /// <summary>
        /// The javascript function to execute when the 'ActivityUpdating' event is fired.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfo_P_ActivityUpdating")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent, oActivityUpdateProps, oActivity, id")]
        public string ActivityUpdating
        {
            get
            {
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[4], string.Empty);
            }

            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[4], value);
            }
        }
        #endregion //ActivityUpdating
		
		#region ActivityDeleting

        /// <summary>
        /// The javascript function to execute when the 'ActivityDeleting' event is fired.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfo_P_ActivityDeleting")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent, oActivity, id")]
        public string ActivityDeleting
        {
            get
            {
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[5], string.Empty);
            }

            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[5], value );	
            }
        }
        #endregion //ActivityDeleting

        #region ActivityDialogOpening

        /// <summary>
        /// The javascript function to execute when the 'ActivityDialogOpening' event is fired.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfo_P_ActivityDialogOpening")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent, oDialog, oActivity")]
        public string ActivityDialogOpening
        {
            get
            {
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[6], string.Empty);
            }

            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[6], value );	
            }
        }
        #endregion //ActivityDialogOpening

        #region ReminderDialogOpening
        /// <summary>
        /// The javascript function to execute when the 'ReminderDialogOpening' event is fired.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfo_P_ReminderDialogOpening")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent")]
        public string ReminderDialogOpening
        {
            get
            {
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[7], string.Empty);
            }

            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[7], value );	
            }
        }
        #endregion //ReminderDialogOpening


        #region ActiveResourceChanging
        /// <summary>
        /// Fires before the active resource changes on the client.
        /// </summary>       
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfoClientEvents_P_ARChanging")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent, newResKey")]
        public string ActiveResourceChanging
        {
            get
            {
                // Indices 8 and 9, used by this pair of active-resource properties, are the last
                // two entries of the array.
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[8], string.Empty);
            }

            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[8], value);
            }
        }
        #endregion //ActiveResourceChanging

        #region ActiveResourceChanged
        /// <summary>
        /// Fires after the active resource has changed (using a postback).
        /// </summary>        
        [NotifyParentProperty(true)]
        [DefaultValue("")]
        [LocalizedDescription("LC_WebScheduleInfoClientEvents_P_ARChanged")]
        [Editor("Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(UITypeEditor))]
        [ClientSideEventArguments("oScheduleInfo, oEvent")]
        public string ActiveResourceChanged
        {
            get
            {
                return this.GetValue(WebScheduleInfoClientEvents.clientNames[9], string.Empty);
            }

            set
            {
                this.SetValue(WebScheduleInfoClientEvents.clientNames[9], value);
            }
        }
        #endregion //ActiveResourceChanged

        /// <summary>
        /// Called by the base class with a position in the array returned by
        /// GetClientEventNameList, and decides whether the event at that position causes a
        /// postback. For example, index 1 (ActiveDayChanged) defers to the owner, while index 8
        /// (ActiveResourceChanging) returns false.
        /// </summary>
        protected override bool IsAutoPostBack(int indexOfClientEventName)
        {
            if (indexOfClientEventName == 0 || indexOfClientEventName == 1)
            {
                // Both active-day events get one shared answer from the owner, so the changing and
                // the changed handler switch to postback together. The cast relies on the owner
                // passed to the constructor being a WebScheduleInfo.
                return ((WebScheduleInfo)this.Owner).ActiveDayEventsRegistered();				
			}

            // Indices 2 through 9, and any index outside the array, give false.
            return false;
        }

        protected override string[] GetClientEventNameList()
        {
            // Returns the static array itself rather than a copy, so the base class sees the same
            // ordering that the properties and IsAutoPostBack index into.
            return WebScheduleInfoClientEvents.clientNames;
        }
    }
}
