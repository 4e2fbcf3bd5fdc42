// Stand-in for the outside Infragistics.WebUI.WebControls base layer (WebControlBase,
// SmartWebControl, SmartRenderer, SmartClientEvents, Image, BrowserTarget, ClientMachine) that the
// web schedule controls of Infragistics.WebUI.WebSchedule build on; written from its callers in Infragistics.WebUI.WebSchedule and .Data. It keeps property
// values and sub-objects in view state, drives the renderer the control creates, and writes the
// control's client-side properties as a script array.
using System;
using System.Collections;
using System.Globalization;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebControls
{
	/// <summary>
	/// Browser level the control renders for.
	/// </summary>
	public enum BrowserTarget { Auto = 0, UpLevel = 1, DownLevel = 2 }

	/// <summary>
	/// What the requesting browser is, read from the request's user agent.
	/// </summary>
	public class ClientMachine
	{
		private string userAgent;

		public ClientMachine( string userAgent )
		{
			this.userAgent = userAgent == null ? string.Empty : userAgent;
		}

		public bool IsFirefox { get { return this.userAgent.IndexOf( "Firefox", StringComparison.OrdinalIgnoreCase ) >= 0; } }
		public bool IsSafari { get { return this.userAgent.IndexOf( "Safari", StringComparison.OrdinalIgnoreCase ) >= 0 && this.userAgent.IndexOf( "Chrome", StringComparison.OrdinalIgnoreCase ) < 0; } }
		public bool IsNetscape { get { return this.userAgent.IndexOf( "Netscape", StringComparison.OrdinalIgnoreCase ) >= 0; } }
		public bool IsIE { get { return this.userAgent.IndexOf( "MSIE", StringComparison.OrdinalIgnoreCase ) >= 0 || this.userAgent.IndexOf( "Trident", StringComparison.OrdinalIgnoreCase ) >= 0; } }
	}

	/// <summary>
	/// Base web control: design-mode flag, requesting client, web agent and style sheet settings.
	/// </summary>
	public abstract class WebControlBase : WebControl, IProvideImageDirectoryResolution
	{
		private WebAgent webAgent;

		protected string clientScriptRegisterKey;
		protected string defaultJavaScriptFileName;
		protected string defaultStyleSheetFileName;
		protected string styleInfoName;
		protected string javaScriptFile;
		protected string resourceJavaScript;

		/// <summary>
		/// The control's style (the control style the control creates).
		/// </summary>
		public new Infragistics.WebUI.Shared.Style Style
		{
			get { return this.ControlStyle as Infragistics.WebUI.Shared.Style; }
		}

		public string ImageDirectoryResolved
		{
			get
			{
				string dir = this.ImageDirectory;
				if ( dir.Length == 0 )
					dir = "~/ig_common/images/";
				dir = this.ResolveClientUrl( dir );
				return dir.EndsWith( "/" ) ? dir : dir + "/";
			}
		}

		public string ResolveImageUrl( string imageFilename )
		{
			if ( imageFilename == null || imageFilename.Length == 0 )
				return imageFilename;
			if ( imageFilename.StartsWith( "~" ) || imageFilename.StartsWith( "/" ) || imageFilename.IndexOf( "://" ) > 0 )
				return this.ResolveClientUrl( imageFilename );
			return this.ImageDirectoryResolved + imageFilename;
		}

		protected WebControlBase() : base( HtmlTextWriterTag.Div ) { }

		protected WebControlBase( HtmlTextWriterTag tag ) : base( tag ) { }

		public bool IsDesignMode
		{
			get { return this.Site != null && this.Site.DesignMode; }
		}

		public ClientMachine Client
		{
			get
			{
				HttpContext ctx = HttpContext.Current;
				string agent = null;
				if ( ctx != null )
				{
					try { agent = ctx.Request.UserAgent; }
					catch ( HttpException ) { }
				}
				return new ClientMachine( agent );
			}
		}

		public WebAgent WebAgent
		{
			get
			{
				if ( this.webAgent == null )
					this.webAgent = new WebAgent( this );
				return this.webAgent;
			}
		}

		public virtual BrowserTarget BrowserTarget
		{
			get { object o = ViewState["BrowserTarget"]; return o == null ? BrowserTarget.Auto : (BrowserTarget)o; }
			set { ViewState["BrowserTarget"] = value; }
		}

		public string StyleSheetDirectory
		{
			get { object o = ViewState["StyleSheetDirectory"]; return o == null ? string.Empty : (string)o; }
			set { ViewState["StyleSheetDirectory"] = value; }
		}

		public virtual string StyleSheetFileName
		{
			get { object o = ViewState["StyleSheetFileName"]; return o == null ? string.Empty : (string)o; }
			set { ViewState["StyleSheetFileName"] = value; }
		}

		public virtual string StyleSetPath
		{
			get { object o = ViewState["StyleSetPath"]; return o == null ? string.Empty : (string)o; }
			set { ViewState["StyleSetPath"] = value; }
		}

		public virtual string StyleSetName
		{
			get { object o = ViewState["StyleSetName"]; return o == null ? string.Empty : (string)o; }
			set { ViewState["StyleSetName"] = value; }
		}

		public virtual string JavaScriptFileName
		{
			get { object o = ViewState["JavaScriptFileName"]; return o == null ? string.Empty : (string)o; }
			set { ViewState["JavaScriptFileName"] = value; }
		}

		public virtual string JavaScriptDirectory
		{
			get { object o = ViewState["JavaScriptDirectory"]; return o == null ? string.Empty : (string)o; }
			set { ViewState["JavaScriptDirectory"] = value; }
		}

		public virtual string ImageDirectory
		{
			get { object o = ViewState["ImageDirectory"]; return o == null ? string.Empty : (string)o; }
			set { ViewState["ImageDirectory"] = value; }
		}

		/// <summary>
		/// Type whose assembly holds the control's embedded resources.
		/// </summary>
		public virtual Type GetControlType()
		{
			return this.GetType();
		}

		/// <summary>
		/// Finds a control by id: first among the naming containers up from this control, then
		/// anywhere in the page.
		/// </summary>
		public Control FindControlInPage( string id )
		{
			if ( id == null || id.Length == 0 )
				return null;
			for ( Control c = this.NamingContainer; c != null; c = c.NamingContainer )
			{
				Control found = c.FindControl( id );
				if ( found != null )
					return found;
				if ( c == c.NamingContainer )
					break;
			}
			Control root = this.Page;
			if ( root == null )
			{
				root = this;
				while ( root.Parent != null )
					root = root.Parent;
			}
			return FindRecursive( root, id );
		}

		private static Control FindRecursive( Control parent, string id )
		{
			if ( parent.ID == id || parent.UniqueID == id )
				return parent;
			if ( !parent.HasControls() )
				return null;
			foreach ( Control child in parent.Controls )
			{
				Control found = FindRecursive( child, id );
				if ( found != null )
					return found;
			}
			return null;
		}
	}

	/// <summary>
	/// Web control whose markup is written by a <see cref="SmartRenderer"/> and whose settings
	/// (values and sub-objects such as styles and images) live in view state.
	/// </summary>
	public abstract class SmartWebControl : WebControlBase, IPostBackEventHandler
	{
		private Hashtable subObjects;
		protected SmartRenderer renderer;

		protected SmartWebControl() { }

		protected SmartWebControl( HtmlTextWriterTag tag ) : base( tag ) { }

		#region Values and sub-objects

		protected internal T GetValue<T>( string id, T defaultValue )
		{
			object value = ViewState[id];
			if ( value == null )
				return defaultValue;
			if ( value is T )
				return (T)value;
			if ( typeof(T).IsEnum )
				return (T)Enum.ToObject( typeof(T), value );
			return (T)Convert.ChangeType( value, typeof(T), CultureInfo.InvariantCulture );
		}

		protected internal object GetValue( string id, object defaultValue )
		{
			object value = ViewState[id];
			return value == null ? defaultValue : value;
		}

		/// <summary>
		/// Culture the control formats dates with (the request's culture unless the control resolves another).
		/// </summary>
		public virtual CultureInfo CultureInfoResolved
		{
			get { return System.Threading.Thread.CurrentThread.CurrentCulture; }
		}

		protected internal void SetValue( string id, object value )
		{
			if ( value == null )
				ViewState.Remove( id );
			else
				ViewState[id] = value;
		}

		protected internal object GetSubObject( string id )
		{
			return this.subObjects == null ? null : this.subObjects[id];
		}

		protected internal void SetSubObject( string id, IStateManager value )
		{
			if ( this.subObjects == null )
				this.subObjects = new Hashtable();
			if ( value == null )
			{
				this.subObjects.Remove( id );
				return;
			}
			this.subObjects[id] = value;
			if ( this.IsTrackingViewState && !value.IsTrackingViewState )
				value.TrackViewState();
		}

		/// <summary>
		/// Creates the sub-object with the given id when its saved state is loaded.
		/// </summary>
		protected virtual IStateManager CreateSubObject( string id )
		{
			return null;
		}

		/// <summary>
		/// Prepares a style sub-object when it is created; the style keeps its view state with the control's.
		/// </summary>
		protected void InitializeStyle( string id, System.Web.UI.WebControls.Style style )
		{
			if ( style != null && this.IsTrackingViewState )
				((IStateManager)style).TrackViewState();
		}

		/// <summary>
		/// Tells a designer that a sub-object changed; nothing to tell outside a designer.
		/// </summary>
		protected void UpdateDesigner( string id )
		{
		}

		protected override System.Web.UI.WebControls.Style CreateControlStyle()
		{
			return new Infragistics.WebUI.Shared.Style( this.ViewState );
		}

		protected override object SaveViewState()
		{
			object own = base.SaveViewState();
			Hashtable subs = null;
			if ( this.subObjects != null )
				foreach ( DictionaryEntry e in this.subObjects )
				{
					object state = ((IStateManager)e.Value).SaveViewState();
					if ( state == null )
						continue;
					if ( subs == null )
						subs = new Hashtable();
					subs[e.Key] = state;
				}
			if ( own == null && subs == null )
				return null;
			return new Pair( own, subs );
		}

		protected override void LoadViewState( object savedState )
		{
			Pair pair = savedState as Pair;
			if ( pair == null )
			{
				base.LoadViewState( savedState );
				return;
			}
			base.LoadViewState( pair.First );
			Hashtable subs = pair.Second as Hashtable;
			if ( subs == null )
				return;
			foreach ( DictionaryEntry e in subs )
			{
				string id = (string)e.Key;
				IStateManager sub = this.GetSubObject( id ) as IStateManager;
				if ( sub == null )
				{
					sub = this.CreateSubObject( id );
					if ( sub != null && this.GetSubObject( id ) == null )
						this.SetSubObject( id, sub );
				}
				if ( sub != null )
					sub.LoadViewState( e.Value );
			}
		}

		protected override void TrackViewState()
		{
			base.TrackViewState();
			if ( this.subObjects != null )
				foreach ( IStateManager sub in this.subObjects.Values )
					sub.TrackViewState();
		}

		#endregion Values and sub-objects

		#region Resources

		protected virtual string ControlPrefix
		{
			get { return "ig"; }
		}

		protected virtual string PresetMaskResourcePath
		{
			get { return string.Empty; }
		}

		/// <summary>
		/// Returns the name of the embedded style sheet for the given file name, or null.
		/// </summary>
		protected virtual string GetResourceCss( string cssStyleSheetName )
		{
			return null;
		}

		#endregion Resources

		#region Rendering

		/// <summary>
		/// Creates the renderer that writes the control's markup.
		/// </summary>
		protected abstract SmartRenderer CreateRenderer();

		protected void EnsureRenderer()
		{
			if ( this.renderer == null )
				this.renderer = this.CreateRenderer();
		}

		/// <summary>
		/// Resolves the control's styles before rendering.
		/// </summary>
		protected virtual void InitializeStyles()
		{
		}

		protected override void OnPreRender( EventArgs e )
		{
			base.OnPreRender( e );
			this.InitializeStyles();
			this.EnsureRenderer();
			if ( this.renderer != null )
				this.renderer.PreRender();
		}

		protected override void RenderContents( HtmlTextWriter writer )
		{
			this.EnsureRenderer();
			if ( this.renderer != null )
				this.renderer.RenderContents( writer );
		}

		/// <summary>
		/// Writes the control's own attributes (id, style) onto the writer for the next tag.
		/// </summary>
		internal void AddControlAttributes( HtmlTextWriter writer )
		{
			this.AddAttributesToRender( writer );
		}

		internal HtmlTextWriterTag ControlTagKey
		{
			get { return this.TagKey; }
		}

		#endregion Rendering

		#region Post back

		void IPostBackEventHandler.RaisePostBackEvent( string eventArgument )
		{
			this.OnRaisePostBackEvent( eventArgument );
		}

		protected virtual void OnRaisePostBackEvent( string eventArgument )
		{
		}

		/// <summary>
		/// Applies a client-side state node posted back for targetObject.
		/// </summary>
		protected virtual void OnLoadPostControlState( System.Xml.XmlNode xmlNode, object targetObject, ArrayList eventList )
		{
		}

		#endregion Post back
	}

	/// <summary>
	/// Writes the markup of a <see cref="SmartWebControl"/> and its client-side property arrays.
	/// </summary>
	public abstract class SmartRenderer : IProvideImageDirectoryResolution
	{
		protected SmartWebControl smartWebControl;
		protected WebAgent webAgent;
		private Hashtable structures = new Hashtable();

		protected SmartRenderer( SmartWebControl smartWebControl, WebAgent webAgent )
		{
			this.smartWebControl = smartWebControl;
			this.webAgent = webAgent;
		}

		public string ClientID { get { return this.smartWebControl.ClientID; } }
		public string UniqueID { get { return this.smartWebControl.UniqueID; } }
		public Page Page { get { return this.smartWebControl.Page; } }

		/// <summary>
		/// Structural styles by key (styles of inner elements that are no property of the control).
		/// </summary>
		public IDictionary Structures { get { return this.structures; } }

		public Infragistics.WebUI.Shared.Style GetStructuralStyle( string key )
		{
			return this.structures[key] as Infragistics.WebUI.Shared.Style;
		}

		/// <summary>
		/// Returns a new style holding style1 with style2's settings over it.
		/// </summary>
		public Infragistics.WebUI.Shared.Style AppendStyle( Infragistics.WebUI.Shared.Style style1, Infragistics.WebUI.Shared.Style style2 )
		{
			if ( style2 == null || style2.IsEmpty() )
				return style1;
			if ( style1 == null || style1.IsEmpty() )
				return style2;
			Infragistics.WebUI.Shared.Style result = new Infragistics.WebUI.Shared.Style( false );
			result.CopyFrom( style1 );
			result.CopyFrom( style2 );
			return result;
		}

		/// <summary>
		/// Adds the style's css class and inline attributes to the next tag.
		/// </summary>
		public void RenderStyle( HtmlTextWriter sink, Infragistics.WebUI.Shared.Style style )
		{
			if ( style == null || style.IsEmpty() )
				return;
			style.AddAttributesToRender( sink, this.smartWebControl );
		}

		public virtual void PreRender()
		{
		}

		protected virtual void InitializeStyles( WebAgent webAgent )
		{
		}

		public string ImageDirectoryResolved
		{
			get { return this.smartWebControl.ImageDirectoryResolved; }
		}

		public string ResolveImageUrl( string imageFilename )
		{
			return this.smartWebControl.ResolveImageUrl( imageFilename );
		}

		/// <summary>
		/// Writes the control's contents (styles resolved first).
		/// </summary>
		public virtual void Render( HtmlTextWriter writer )
		{
			this.InitializeStyles( this.webAgent );
			this.RenderContents( writer );
		}

		/// <summary>
		/// Builds the script that creates the client-side object of the control from its
		/// property arrays.
		/// </summary>
		public StringBuilder RenderControlScript( string controlName )
		{
			this.InitializeStyles( this.webAgent );
			StringBuilder buffer = new StringBuilder();
			ArrayList properties = new ArrayList();
			properties.Add( this.UniqueID );
			properties.Add( this.ClientID );
			this.RenderControlProperties( properties, buffer );
			this.RenderObjectProperties( new ArrayList(), buffer );
			this.RenderCollectionProperties( new ArrayList(), buffer );
			string data = buffer.ToString().TrimEnd( ',' );
			StringBuilder script = new StringBuilder();
			script.Append( "var " ).Append( this.ClientID ).Append( "_" ).Append( controlName ).Append( "Props = [" ).Append( data ).Append( "];" );
			return script;
		}

		/// <summary>
		/// Writes the script block that creates the client-side object.
		/// </summary>
		public void RenderControlCreate( HtmlTextWriter writer, string controlName )
		{
			writer.Write( "<script type=\"text/javascript\">" );
			writer.Write( this.RenderControlScript( controlName ).ToString() );
			writer.Write( "</script>" );
		}

		/// <summary>
		/// Writes the hidden field the client posts its state back in.
		/// </summary>
		public void RenderPostDataField( HtmlTextWriter writer )
		{
			writer.AddAttribute( HtmlTextWriterAttribute.Type, "hidden" );
			writer.AddAttribute( HtmlTextWriterAttribute.Name, this.UniqueID );
			writer.AddAttribute( HtmlTextWriterAttribute.Id, this.ClientID + "_data" );
			writer.AddAttribute( HtmlTextWriterAttribute.Value, string.Empty );
			writer.RenderBeginTag( HtmlTextWriterTag.Input );
			writer.RenderEndTag();
		}

		public virtual void RenderContents( HtmlTextWriter writer )
		{
		}

		protected virtual void RenderControlProperties( ArrayList propertyList, StringBuilder buffer )
		{
			buffer.Append( ToScript( propertyList ) ).Append( "," );
		}

		protected virtual void RenderObjectProperties( ArrayList propertyObjectList, StringBuilder buffer )
		{
			if ( propertyObjectList.Count > 0 )
				buffer.Append( ToScript( propertyObjectList ) ).Append( "," );
		}

		protected virtual void RenderCollectionProperties( ArrayList collectionList, StringBuilder buffer )
		{
			if ( collectionList.Count > 0 )
				buffer.Append( ToScript( collectionList ) ).Append( "," );
		}

		/// <summary>
		/// Writes a value as a script literal (arrays for lists, css text for styles).
		/// </summary>
		protected string ToScript( object value )
		{
			if ( value == null )
				return "null";
			if ( value is string )
				return "\"" + ((string)value).Replace( "\\", "\\\\" ).Replace( "\"", "\\\"" ).Replace( "\r", "\\r" ).Replace( "\n", "\\n" ).Replace( "</", "<\\/" ) + "\"";
			if ( value is bool )
				return (bool)value ? "true" : "false";
			if ( value is Enum )
				return Convert.ToInt64( value, CultureInfo.InvariantCulture ).ToString( CultureInfo.InvariantCulture );
			if ( value is DateTime )
				return ToScript( ((DateTime)value).ToString( "yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture ) );
			if ( value is SmartDate )
				return ToScript( ((SmartDate)value).Value );
			if ( value is TimeSpan )
				return ((TimeSpan)value).Ticks.ToString( CultureInfo.InvariantCulture );
			if ( value is System.Web.UI.WebControls.Style )
				return ToScript( ((System.Web.UI.WebControls.Style)value).GetStyleAttributes( this.smartWebControl ).Value ?? string.Empty );
			if ( value is Unit )
				return ToScript( value.ToString() );
			if ( value is IConvertible )
				return Convert.ToString( value, CultureInfo.InvariantCulture );
			if ( value is IEnumerable )
			{
				StringBuilder sb = new StringBuilder( "[" );
				bool first = true;
				foreach ( object item in (IEnumerable)value )
				{
					if ( !first )
						sb.Append( "," );
					first = false;
					sb.Append( ToScript( item ) );
				}
				return sb.Append( "]" ).ToString();
			}
			return ToScript( value.ToString() );
		}
	}

	/// <summary>
	/// Client-side event handler names of a control, kept in view state by event name.
	/// </summary>
	public abstract class SmartClientEvents : WebObjectBase
	{
		protected SmartClientEvents( object owner, bool trackViewState ) : base( trackViewState )
		{
			this.Owner = owner;
		}

		protected abstract string[] GetClientEventNameList();

		/// <summary>
		/// Whether the event at the given index also posts back.
		/// </summary>
		protected virtual bool IsAutoPostBack( int indexOfClientEventName )
		{
			return false;
		}

		/// <summary>
		/// The handler names in the order of the event name list.
		/// </summary>
		public string[] GetClientEventHandlers()
		{
			string[] names = this.GetClientEventNameList();
			string[] handlers = new string[names.Length];
			for ( int i = 0; i < names.Length; i++ )
				handlers[i] = this.GetValue( names[i], string.Empty );
			return handlers;
		}

		public bool GetAutoPostBack( int index )
		{
			return this.IsAutoPostBack( index );
		}
	}

	/// <summary>
	/// An image setting (url, alternate text, size) of a control, rendered as an img tag.
	/// </summary>
	public class Image : IStateManager
	{
		private StateBag viewState = new StateBag( true );
		private bool tracking;

		public Image() { }

		public Image( string url, bool trackViewState )
		{
			if ( url != null )
				this.Url = url;
			if ( trackViewState )
				((IStateManager)this).TrackViewState();
		}

		public string Url
		{
			get { object o = viewState["Url"]; return o == null ? string.Empty : (string)o; }
			set { viewState["Url"] = value; }
		}

		public string AlternateText
		{
			get { object o = viewState["AlternateText"]; return o == null ? this.DefaultAlternateText : (string)o; }
			set { viewState["AlternateText"] = value; }
		}

		public string DefaultAlternateText
		{
			get { object o = viewState["DefaultAlternateText"]; return o == null ? string.Empty : (string)o; }
			set { viewState["DefaultAlternateText"] = value; }
		}

		public Unit Width
		{
			get { object o = viewState["Width"]; return o == null ? Unit.Empty : (Unit)o; }
			set { viewState["Width"] = value; }
		}

		public Unit Height
		{
			get { object o = viewState["Height"]; return o == null ? Unit.Empty : (Unit)o; }
			set { viewState["Height"] = value; }
		}

		public bool ShouldSerialize()
		{
			return viewState["Url"] != null || viewState["AlternateText"] != null || viewState["Width"] != null || viewState["Height"] != null;
		}

		public void Reset()
		{
			viewState.Remove( "Url" );
			viewState.Remove( "AlternateText" );
			viewState.Remove( "Width" );
			viewState.Remove( "Height" );
		}

		public void Render( HtmlTextWriter writer )
		{
			writer.AddAttribute( HtmlTextWriterAttribute.Src, this.Url );
			writer.AddAttribute( HtmlTextWriterAttribute.Alt, this.AlternateText );
			if ( !this.Width.IsEmpty )
				writer.AddAttribute( HtmlTextWriterAttribute.Width, this.Width.ToString() );
			if ( !this.Height.IsEmpty )
				writer.AddAttribute( HtmlTextWriterAttribute.Height, this.Height.ToString() );
			writer.RenderBeginTag( HtmlTextWriterTag.Img );
			writer.RenderEndTag();
		}

		bool IStateManager.IsTrackingViewState { get { return this.tracking; } }
		void IStateManager.LoadViewState( object state ) { if ( state != null ) ((IStateManager)viewState).LoadViewState( state ); }
		object IStateManager.SaveViewState() { return ((IStateManager)viewState).SaveViewState(); }
		void IStateManager.TrackViewState() { this.tracking = true; ((IStateManager)viewState).TrackViewState(); }
	}
}
