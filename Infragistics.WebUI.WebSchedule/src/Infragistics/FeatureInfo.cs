/*
 * Holds compile-time string constants that name versions, features and sub-features. Because they
 * are const, each value is built into the code that uses it when compiled. The strings are the
 * exact text any consumer sees, so spacing and spelling are part of each value.
 */
namespace Infragistics
{
	internal static class FeatureInfo
	{
		/// <summary>
		/// Version labels kept as strings, not numbers, so they compare only as exact text.
		/// </summary>
		internal const string Version_9_2 = "9.2";
		internal const string Version_10_1 = "10.1";
		internal const string Version_10_2 = "10.2";
		internal const string Version_10_3 = "10.3";

		/// <summary>
		/// Feature names are kept separate from the sub-feature names below. Some contain spaces,
		/// and that spacing is part of the value.
		/// </summary>
		internal const string FeatureName_HierarchicalGrid = "HierarchicalGrid";
		internal const string FeatureName_WebDataGridGrid = "WebDataGrid";
		internal const string FeatureName_WebDataTree = "WebDataTree";
		internal const string FeatureName_WebSchedule = "WebSchedule";
		internal const string FeatureName_WebRating = "WebRating";
		internal const string FeatureName_WebCaptcha = "WebCaptcha";
		internal const string FeatureName_AjaxIndicator = "Ajax Indicator";
		internal const string FeatureName_ClientBindingAndTemplating = "Client Binding and Templating";

		/// <summary>
		/// Sub-feature names mix several feature areas in one flat list. Each string must stay
		/// exactly as written for lookups that match on it.
		/// </summary>
		internal const string SubFeatureName_VirtualScrolling = "Virtual Scrolling";
		internal const string SubFeatureName_ColumnFixing = "Column Fixing";
		internal const string SubFeatureName_ColumnHiding = "Column Hiding";
		internal const string SubFeatureName_MultiDayEventBanner = "Multy-Day Event Banner";
		internal const string SubFeatureName_MultiDayEventArrows = "Multy-Day Event Arrows";
		internal const string SubFeatureName_MultiResourceView = "Multi-Resource View";
		internal const string SubFeatureName_MultiResourceCaption = "Multi-Resource Caption";
		internal const string SubFeatureName_DragAndDrop = "Drag And Drop";
		internal const string SubFeatureName_DragDropClientSideAPI = "Client Side API for Drag And Drop";
		internal const string SubFeatureName_HierarchicalGridFiltering = "Web Hierarchical Grid Filtering";
		internal const string SubFeatureName_SummaryRow = "Summary Row";
		internal const string SubFeatureName_DropDownNullText = "WebDropDownNullText";
	}
}
