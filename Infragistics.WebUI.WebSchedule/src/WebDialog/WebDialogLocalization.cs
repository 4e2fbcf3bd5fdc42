/*
 * Looks up display text in the WebSchedule Strings resource of this assembly through a single,
 * lazily built ResourceManager. It also plugs that lookup into the designer's Category and
 * Description attributes. Every GetString overload ends in the version that takes a culture and
 * arguments, which returns the key itself when no resource matches.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Resources;

namespace Infragistics.WebUI.WebDialog
{
	/// <summary>
	/// Provides access to the localized strings of the dialog controls.
	/// </summary>
	internal sealed class SR
	{
		private static SR loader;
		private ResourceManager resources;

		private SR()
		{
			string baseName = "Infragistics.WebUI.WebSchedule.Strings";
			this.resources = new ResourceManager( baseName, this.GetType().Assembly );
		}

		/// <summary>
		/// Double-checked locking on the type object creates the single loader once, even when
		/// threads race to build it.
		/// </summary>
		private static SR GetLoader()
		{
			if ( loader == null )
			{
				lock ( typeof( SR ) )
				{
					if ( loader == null )
						loader = new SR();
				}
			}
			return loader;
		}

		public static string GetString( string name )
		{
			return GetString( (CultureInfo)null, name );
		}

		public static string GetString( string name, params object[] args )
		{
			return GetString( (CultureInfo)null, name, args );
		}

		public static string GetString( CultureInfo culture, string name )
		{
			return GetString( culture, name, (object[])null );
		}

		public static string GetString( CultureInfo culture, string name, params object[] args )
		{
			SR sr = GetLoader();
			if ( sr == null )
				return null;

			// A null culture makes the ResourceManager use the current UI culture.
			string value = sr.resources.GetString( name, culture );
			if ( args != null && args.Length > 0 )
				value = string.Format( value, args );

			// A missing key falls back to the key itself: LocalizedCategory("Behavior") shows
			// "Behavior" if the table has no such entry.
			if ( value == null )
				value = name;

			return value;
		}
	}

	/// <summary>
	/// Category attribute whose text is looked up in the string resources.
	/// </summary>
	[AttributeUsage( AttributeTargets.All, AllowMultiple = false, Inherited = true )]
	internal sealed class LocalizedCategoryAttribute : CategoryAttribute
	{
		public LocalizedCategoryAttribute( string category ) : base( category )
		{
		}

		protected override string GetLocalizedString( string value )
		{
			return SR.GetString( value );
		}
	}

	/// <summary>
	/// Description attribute whose text is looked up in the string resources.
	/// </summary>
	[AttributeUsage( AttributeTargets.All, AllowMultiple = false, Inherited = true )]
	internal sealed class LocalizedDescriptionAttribute : DescriptionAttribute
	{
		private bool loaded;

		public LocalizedDescriptionAttribute( string description ) : base( description )
		{
		}

		public override string Description
		{
			get
			{
				// The lookup runs once, and later reads return the cached text. A key like
				// LC_WebDialogActivator_P_Name is replaced by its resource text, while a literal
				// such as "The mode of the Dialog" maps to itself.
				if ( !this.loaded )
				{
					this.loaded = true;
					this.DescriptionValue = SR.GetString( base.Description );
				}
				return base.Description;
			}
		}
	}
}
