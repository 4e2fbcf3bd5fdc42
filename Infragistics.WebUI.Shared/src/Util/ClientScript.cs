using System;
using System.Web.UI;

namespace Infragistics.WebUI.Shared.Util
{
	/// <summary>
	/// Page script and resource helpers of the web controls.
	/// </summary>
	public class ClientScript
	{
		/// <summary>
		/// Whether script resources go into the page's script manager to be combined.
		/// </summary>
		internal static bool _enableScriptCombining = false;

		/// <summary>
		/// Returns the URL of an embedded resource of type's assembly.
		/// </summary>
		public static string GetWebResourceUrl( Page page, Type type, string resourceName )
		{
			if ( page == null )
				return string.Empty;
			return page.ClientScript.GetWebResourceUrl( type, resourceName );
		}

		/// <summary>
		/// Resolves a style sheet directory against the control and ends it with a slash.
		/// </summary>
		public static string ResolveCSSDirectory( string directory, Control control )
		{
			if ( directory == null || directory.Length == 0 )
				return string.Empty;
			string resolved = control != null ? control.ResolveClientUrl( directory ) : directory;
			if ( !resolved.EndsWith( "/" ) )
				resolved += "/";
			return resolved;
		}
	}
}
