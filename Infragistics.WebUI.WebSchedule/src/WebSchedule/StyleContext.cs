/*
 * Keeps styles keyed first by element type, then by style id. AddStyle fills the table until
 * Close, after which adds are silently ignored until Clear empties the table and reopens it.
 * GetStyle reads it at any time.
 */
using System;
using System.Collections;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	internal class StyleContext
	{
		#region Constructor
		public StyleContext()
		{
			typesToPermittedStyles = new System.Collections.Hashtable();
			closed = false;
		}

		public void Clear()
		{
			typesToPermittedStyles.Clear();
			closed = false;
		}
		#endregion Constructor

		#region Public Methods
		/// <summary>
		/// Adding a second style under the same id for the same type makes Hashtable.Add throw.
		/// </summary>
		public void AddStyle( Type uieType, string styleId, Style style )
		{
			if ( !this.closed )
			{
				if ( !typesToPermittedStyles.Contains( uieType ) )
				{
					typesToPermittedStyles.Add( uieType, new System.Collections.Hashtable() );
				}

				((IDictionary)( typesToPermittedStyles[ uieType ] )).Add( styleId, style );
			}
		}

		public void Close()
		{
			this.closed = true;
		}

		#endregion Public Methods

		#region Private/Internal Methods
		/// <summary>
		/// Returns null when the type has no styles or the id is not stored for it.
		/// </summary>
		public Style GetStyle( Type uieType, string styleId )
		{
			if ( !typesToPermittedStyles.Contains( uieType ) )
				return null;

			IDictionary styleTable = typesToPermittedStyles[ uieType ] as IDictionary;
			
			Style foundStyle = styleTable[ styleId ] as Style;

			return foundStyle;
		}
		#endregion // Private/Internal Methods
	
		#region Private/Internal Variables

		private System.Collections.Hashtable typesToPermittedStyles;
		private bool closed;
		#endregion Private/Internal Variables
	}
}
