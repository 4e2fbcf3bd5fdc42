/*
 * Looks up localized strings in the assembly's string table through one lazily created
 * ResourceManager. It falls back to the name itself when no entry exists and can format the result
 * with arguments.
 */
using System;
using System.Globalization;
using System.Resources;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// Reads the string table of this assembly (Infragistics.WebUI.Shared.Strings).
	/// </summary>
	internal sealed class SR
	{
		private static SR loader;
		private ResourceManager resources;

		private SR()
		{
			this.resources = new ResourceManager( "Infragistics.WebUI.Shared.Strings", this.GetType().Assembly );
		}

		private static SR GetLoader()
		{
			if ( loader == null )
			{
				// The second null check inside the lock stops two threads that both saw null from
				// each creating a loader.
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
			string value = GetLoader().resources.GetString( name, null );
			return value == null ? name : value;
		}

		public static string GetString( string name, params object[] args )
		{
			string value = GetString( name );
			return args != null && args.Length > 0 ? string.Format( value, args ) : value;
		}
	}
}
