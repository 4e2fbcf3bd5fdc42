namespace Infragistics.WebUI.Data
{
    using System;

    /// <summary>
	/// A class used to report errors that occur accessing data
    /// </summary>
	public class DataProviderException: Exception 
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public DataProviderException() : base()
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message"></param>
		public DataProviderException(string message): base(message)
		{
		}

	}
}
