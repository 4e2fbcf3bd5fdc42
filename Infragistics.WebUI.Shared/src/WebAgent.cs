using System;
using System.Collections;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// Per-control helper that knows the requesting agent, the page and the styling mode, and
	/// gathers the styles a control renders.
	/// </summary>
	public class WebAgent
	{
		private Control		control;
		private bool		compatibilityMode;
		private bool		enableStreaming;
		private Hashtable	styles = new Hashtable();
		private Hashtable	styleRoles = new Hashtable();

		public WebAgent( Control control )
		{
			this.control = control;
		}

		public Control Control { get { return this.control; } }

		public bool IsDesignMode
		{
			get { return this.control != null && this.control.Site != null && this.control.Site.DesignMode; }
		}

		/// <summary>
		/// Application styling (style sets) is resolved only when a style set ships; none does.
		/// </summary>
		public bool EnableAppStylingResolved
		{
			get { return false; }
		}

		public bool CompatibilityMode
		{
			get { return this.compatibilityMode; }
			set { this.compatibilityMode = value; }
		}

		public bool EnableStreaming
		{
			get { return this.enableStreaming; }
			set { this.enableStreaming = value; }
		}

		/// <summary>
		/// The styles initialised for rendering, each with its priority.
		/// </summary>
		public IDictionary Styles { get { return this.styles; } }

		public void InitializeStyle( Style style, int priority )
		{
			if ( style != null )
				this.styles[style] = priority;
		}

		public void InitializeStyleRole( Style style, int role )
		{
			if ( style != null )
				this.styleRoles[style] = role;
		}

		/// <summary>
		/// Adds a link to the style sheet to the page head (once).
		/// </summary>
		public void AddCssLink( string path, bool once )
		{
			if ( path == null || path.Length == 0 || this.control == null || this.control.Page == null )
				return;
			Page page = this.control.Page;
			string key = "ig_css:" + path;
			if ( once && page.Items[key] != null )
				return;
			page.Items[key] = path;
			if ( page.Header == null )
				return;
			HtmlLink link = new HtmlLink();
			link.Href = path;
			link.Attributes["rel"] = "stylesheet";
			link.Attributes["type"] = "text/css";
			page.Header.Controls.Add( link );
		}

		public string ResolveImageUrl( string path )
		{
			if ( path == null || path.Length == 0 || this.control == null )
				return path;
			try
			{
				return this.control.ResolveClientUrl( path );
			}
			catch ( Exception )
			{
				return path;
			}
		}
	}
}
