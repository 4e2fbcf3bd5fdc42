using System;
using System.Collections;
using System.IO;
using System.Web.UI;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// Helpers for the controls' smart callbacks.
	/// </summary>
	public class SmartCallback
	{
		/// <summary>
		/// Writes the styles the web agent initialised for the control as a script array of
		/// css-text strings.
		/// </summary>
		public static StringWriter GetStylesArray( Control control, WebAgent webAgent )
		{
			StringWriter sw = new StringWriter();
			sw.Write( "[" );
			bool first = true;
			foreach ( DictionaryEntry e in webAgent.Styles )
			{
				System.Web.UI.WebControls.Style style = (System.Web.UI.WebControls.Style)e.Key;
				string css = style.GetStyleAttributes( control ).Value;
				if ( !first )
					sw.Write( "," );
				first = false;
				sw.Write( "\"" + ( css == null ? string.Empty : css.Replace( "\\", "\\\\" ).Replace( "\"", "\\\"" ) ) + "\"" );
			}
			sw.Write( "]" );
			return sw;
		}
	}
}
