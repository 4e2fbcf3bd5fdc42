/*
 * Extends the WebControls style with three settings kept in its view state bag under private ids:
 * a background image, a cursor and free CSS rules. IsEmpty, CopyFrom, MergeWith and Reset handle
 * these alongside the base settings. FillStyleAttributes writes them after the base attributes, so
 * a custom rule can override any earlier property.
 */
using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// Mouse cursor a style asks for.
	/// </summary>
	public enum Cursors
	{
		/// <summary>
		/// NotSet means no cursor attribute is written, whereas Default is written as a real cursor
		/// value.
		/// </summary>
		NotSet = 0,
		Default,
		Auto,
		Hand,
		Pointer,
		Move,
		Text,
		Wait,
		Help,
		Crosshair,
	}

	/// <summary>
	/// The web controls' style: a WebControls.Style with a background image, a cursor and free
	/// CSS rules, all written into the style attribute.
	/// </summary>
	public class Style : System.Web.UI.WebControls.Style
	{
		private const string CustomRulesId		= "CustomRules";
		private const string BackgroundImageId	= "BackgroundImage";
		private const string CursorId			= "Cursor";

		public Style() : this( true ) { }

		/// <summary>
		/// Tracking from construction marks later property sets dirty so they are saved.
		/// </summary>
		public Style( bool trackViewState )
		{
			if ( trackViewState )
				((IStateManager)this).TrackViewState();
		}

		public Style( StateBag bag ) : base( bag ) { }

		public string CustomRules
		{
			get { object o = ViewState[CustomRulesId]; return o == null ? string.Empty : (string)o; }
			set { ViewState[CustomRulesId] = value; }
		}

		public string BackgroundImage
		{
			get { object o = ViewState[BackgroundImageId]; return o == null ? string.Empty : (string)o; }
			set { ViewState[BackgroundImageId] = value; }
		}

		public Cursors Cursor
		{
			get { object o = ViewState[CursorId]; return o == null ? Cursors.NotSet : (Cursors)o; }
			set { ViewState[CursorId] = value; }
		}

		/// <summary>
		/// Indicates whether the style holds any setting.
		/// </summary>
		public static bool HasData( Style style )
		{
			return style != null && !style.IsEmpty();
		}

		public new bool IsEmpty()
		{
			return base.IsEmpty && CustomRules.Length == 0 && BackgroundImage.Length == 0 && Cursor == Cursors.NotSet;
		}

		public override void CopyFrom( System.Web.UI.WebControls.Style s )
		{
			base.CopyFrom( s );
			Style ig = s as Style;
			if ( ig == null || ig == this )
				return;
			// CopyFrom overwrites with each non-empty incoming value, whereas MergeWith fills only
			// the settings still unset here.
			if ( ig.CustomRules.Length > 0 ) CustomRules = ig.CustomRules;
			if ( ig.BackgroundImage.Length > 0 ) BackgroundImage = ig.BackgroundImage;
			if ( ig.Cursor != Cursors.NotSet ) Cursor = ig.Cursor;
		}

		public override void MergeWith( System.Web.UI.WebControls.Style s )
		{
			base.MergeWith( s );
			Style ig = s as Style;
			if ( ig == null || ig == this )
				return;
			if ( CustomRules.Length == 0 ) CustomRules = ig.CustomRules;
			if ( BackgroundImage.Length == 0 ) BackgroundImage = ig.BackgroundImage;
			if ( Cursor == Cursors.NotSet ) Cursor = ig.Cursor;
		}

		public override void Reset()
		{
			base.Reset();
			ViewState.Remove( CustomRulesId );
			ViewState.Remove( BackgroundImageId );
			ViewState.Remove( CursorId );
		}

		protected override void FillStyleAttributes( CssStyleCollection attributes, IUrlResolutionService urlResolver )
		{
			base.FillStyleAttributes( attributes, urlResolver );
			if ( BackgroundImage.Length > 0 )
				attributes.Add( HtmlTextWriterStyle.BackgroundImage, BackgroundImage );
			if ( Cursor != Cursors.NotSet )
				attributes.Add( HtmlTextWriterStyle.Cursor, Cursor.ToString().ToLowerInvariant() );
			string rules = CustomRules;
			if ( rules.Length == 0 )
				return;
			// Each rule is split at its first colon. For example, "color: red; ;width:5px" gives
			// color=red and width=5px, while pieces with no name before a colon are skipped.
			// Indexing replaces any earlier attribute of the same name.
			foreach ( string rule in rules.Split( ';' ) )
			{
				int colon = rule.IndexOf( ':' );
				if ( colon <= 0 )
					continue;
				attributes[rule.Substring( 0, colon ).Trim()] = rule.Substring( colon + 1 ).Trim();
			}
		}
	}
}
