using System;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// <see cref="Style"/> defaulting event args.
	/// </summary>
	public sealed class StyleDefaultEventArgs
	{
		private Style			baseStyleRef;
		private string			baseStyleID;

		/// <summary>
		/// <see cref="StyleDefaultEventArgs"/> events for <see cref="StyleDefaultEventHandler"/> delegate.
		/// </summary>
		/// <param name="stylePropertyID">The unique string identifier of the Style property</param>
		/// <param name="styleRef">Reference to the Style</param>
		/// <param name="getPrototype"><see cref="Style"/> property perspective anotator callback</param>
		internal StyleDefaultEventArgs( string stylePropertyID, Style styleRef, PrototypeAccessor getPrototype )
		{
			this.baseStyleID = stylePropertyID;
			// Check to see if the Style property needs anyone's perspective first...
			this.baseStyleRef		= ( getPrototype != null ) ? getPrototype( styleRef ) : styleRef;
		}

		/// <summary>
		/// Reference to the Style object.
		/// </summary>
		public Style Style
		{
			get { return this.baseStyleRef; }
		}

		/// <summary>
		/// String ID of the Style object.
		/// </summary>
		public string StyleID
		{
			get { return this.baseStyleID; }
		}

		/// <summary>
		/// Signature for the StyleDefaultEventArgs.Style property getter callback.
		/// </summary>
		internal delegate Style PrototypeAccessor( Style defaultReference );
	}
}
