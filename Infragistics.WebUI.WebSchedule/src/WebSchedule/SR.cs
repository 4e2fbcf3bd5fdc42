/*
 * Looks up localized text in the assembly's string table through one ResourceManager, created
 * lazily and shared by every caller. The GetString overloads all end in the culture-and-arguments
 * overload, which falls back to the key itself when the table has no entry and formats only when
 * arguments are given. The two attribute classes route designer category and description text
 * through that same lookup.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Resources;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Reads the schedule's string table (Infragistics.WebUI.WebSchedule.Strings).
	/// </summary>
	internal sealed class SR
	{
		private static SR loader;
		private ResourceManager resources;

		private SR()
		{
			this.resources = new ResourceManager( "Infragistics.WebUI.WebSchedule.Strings", this.GetType().Assembly );
		}

		/// <summary>
		/// The null test runs twice: the outer test skips the lock once the loader exists, and the
		/// inner test stops a thread that waited on the lock from creating a second loader.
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
			// A null culture, as the shorter overloads pass, makes ResourceManager use the current
			// UI culture.
			string value = GetLoader().resources.GetString( name, culture );
			// A missing entry yields the key text, so looking up an absent key "X" returns "X".
			if ( value == null )
				value = name;
			if ( args != null && args.Length > 0 )
				value = string.Format( value, args );
			return value;
		}
	}

	[AttributeUsage( AttributeTargets.All, AllowMultiple = false, Inherited = true )]
	internal sealed class LocalizedCategoryAttribute : CategoryAttribute
	{
		public LocalizedCategoryAttribute( string category ) : base( category ) { }

		protected override string GetLocalizedString( string value )
		{
			return SR.GetString( value );
		}
	}

	[AttributeUsage( AttributeTargets.All, AllowMultiple = false, Inherited = true )]
	internal sealed class LocalizedDescriptionAttribute : DescriptionAttribute
	{
		private bool loaded;

		public LocalizedDescriptionAttribute( string description ) : base( description ) { }

		public override string Description
		{
			get
			{
				if ( !this.loaded )
				{
					// The flag is set before the lookup so the table is read at most once per
					// attribute instance. The localized text replaces DescriptionValue, which
					// base.Description then returns.
					this.loaded = true;
					this.DescriptionValue = SR.GetString( base.Description );
				}
				return base.Description;
			}
		}
	}
}
