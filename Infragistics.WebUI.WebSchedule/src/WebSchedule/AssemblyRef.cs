/*
 * Holds compile-time names of this assembly's embedded resources: client scripts, images and
 * default style sheets. Each name is built by joining a directory prefix to a file name. The class
 * also holds the base name of the string table and the assembly-qualified names of the design-time
 * types.
 */
namespace Infragistics.WebUI.WebSchedule {
	using System;
	using System.Web.Compilation;


    internal class AssemblyRef 
    {        
		#region JavaScript Resource Names

		/// <summary>
		/// Embedded resource names use dots in place of folder separators, so moving or renaming a
		/// script means changing this prefix or the file name to match.
		/// </summary>
		private const string ResJavaScriptDirectory = "Infragistics.WebUI.WebSchedule.js.";
		
		internal const string ResCalendarViewJavaScript         = ResJavaScriptDirectory + "ig_webcalendarview.js";
		internal const string ResDayViewJavaScript              = ResJavaScriptDirectory + "ig_webdayview.js";
		internal const string ResDialogJavaScript               = ResJavaScriptDirectory + "ig_webdialog.js";        
        internal const string ResMonthViewJavaScript            = ResJavaScriptDirectory + "ig_webmonthview.js";
        internal const string ResScheduleInfoJavaScript         = ResJavaScriptDirectory + "ig_webscheduleinfo.js";        
        internal const string ResWeekViewJavaScript             = ResJavaScriptDirectory + "ig_webweekview.js";

		#endregion JavaScript Resource Names

        #region Image Resource Names

        /// <summary>
        /// Both the image constants and the two style-sheet background images below use this
        /// prefix, so those images sit with the other images rather than in the style directory.
        /// </summary>
        internal const string ResImageDirectory				    = "Infragistics.WebUI.WebSchedule.Images.";
		internal const string ResNextImage						= ResImageDirectory + "ig_sched_next.gif";
        internal const string ResPrevImage                      = ResImageDirectory + "ig_sched_prev.gif";
		internal const string ResReminderImage                  = ResImageDirectory + "ig_sched_reminder.gif";
        internal const string ResRecurrenceImage                = ResImageDirectory + "ig_sched_recurrence.gif";
        internal const string ResVarianceImage                  = ResImageDirectory + "ig_sched_variance.gif";
       

		#endregion Image Resource Names	

		#region CSS Resource Names

		// Default Styles
		internal const string ResCssDefaultDirectory			= "Infragistics.WebUI.WebSchedule.ResCss.Default.";
		/// <summary>
		/// The four view style sheets share their file names with the view scripts and differ only
		/// in directory and extension.
		/// </summary>
		internal const string ResCalendarViewCssDefault			= ResCssDefaultDirectory + "ig_webcalendarview.css";
		internal const string ResDayViewCssDefault				= ResCssDefaultDirectory + "ig_webdayview.css";
		internal const string ResMonthViewCssDefault			= ResCssDefaultDirectory + "ig_webmonthview.css";
        internal const string ResWeekViewCssDefault = ResCssDefaultDirectory + "ig_webweekview.css";
		internal const string ResWebScheduleCssDefault			= ResCssDefaultDirectory + "ig_webschedule.css";

		// Images For Classes That Reference Images without Style Sheet Classes
		internal const string ResMonthHeaderCssImage			= ResImageDirectory + "MonthHeaderCaption_bg.png";
		internal const string ResTodayCssImage					= ResImageDirectory + "TodayHeader_bg.png";		
		#endregion CSS Resource Names

        #region BaseResourceName
        /// <summary>
        /// A ResourceManager takes the base name without the culture suffix or the .resources
        /// extension.
        /// </summary>
        public const string BaseResourceName = "Infragistics.WebUI.WebSchedule.Strings";
        #endregion BaseResourceName

        #region WebScheduleDesigner
        /// <summary>
        /// Designer types are named by string, so the runtime assembly needs no reference to the
        /// design assembly, but the name, version and key must match the deployed design assembly
        /// for the type to resolve.
        /// </summary>
        public const string WebScheduleDesigner = "Infragistics.WebUI.WebSchedule.v10.3.Design, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb";
        #endregion WebScheduleDesigner

        #region Design
        public const string Design = "Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb";
        #endregion Design

        #region ClientSideEventEditor
        public const string ClientSideEventEditor = "Infragistics.WebUI.Design.ClientSideEventEditor, Infragistics.WebUI.Design.v10.3, Version=10.3.20103.1013, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb";
        #endregion ClientSideEventEditor
    }
}
