using System;
using System.Web.UI;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// Names of the controls' entries in an application style set.
	/// </summary>
	public static class AppStyling
	{
		public static class StyleInfoNames
		{
			public const string WebCalendarView = "WebCalendarView";
			public const string WebMonthView = "WebMonthView";
			public const string WebWeekViewStyles = "WebWeekView";
			public const string WebDayView = "WebDayView";
		}
	}

	/// <summary>
	/// Style roles shared by the controls.
	/// </summary>
	public static class StyleUtils
	{
		public enum CalendarRole
		{
			Resource0 = 100,
			Resource1,
			Resource2,
			Resource3,
			Resource4,
			Resource5,
			Resource6,
			Resource7,
			Resource8,
			Resource9,
		}
	}

	/// <summary>
	/// Urls of the shared images.
	/// </summary>
	public static class ImageUrls
	{
		public const string ProgressIndicatorImage = "ig_progressIndicator.gif";

		/// <summary>
		/// Returns the url of the progress indicator image in the page's image directory.
		/// </summary>
		public static string getProgressIndicatorImage( Page page )
		{
			if ( page == null )
				return ProgressIndicatorImage;
			return page.ResolveClientUrl( "~/ig_common/images/" + ProgressIndicatorImage );
		}
	}

	/// <summary>
	/// Something that resolves image file names against its image directory.
	/// </summary>
	public interface IProvideImageDirectoryResolution
	{
		string ImageDirectoryResolved { get; }

		string ResolveImageUrl( string imageFilename );
	}
}
