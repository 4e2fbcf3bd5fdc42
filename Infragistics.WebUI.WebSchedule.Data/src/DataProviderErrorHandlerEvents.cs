namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// Handles errors raised by a data provider.
	/// </summary>
	public delegate void DataProviderErrorEventHandler( object sender, DataProviderErrorEventArgs e );


	/// <summary>
	/// The status codes returned when a data error condition occurs
	/// </summary>
	public enum ErrorCondition 
	{
		/// <summary>
		/// Indicates that no error has occured
		/// </summary>
		OK = 0x00000000, 
		/// <summary>
		/// Indicates a connection to the database could not be established.
		/// </summary>
		NoConnection = 0x00000100, 
		/// <summary>
		/// Indicates that the data has been changed by another user.  This error
		/// may be thrown if the UpdateCondition on the DataProvider is set to
		/// CheckConcurrency.
		/// </summary>
		ConcurrencyConflict = 0x00000200, 
		/// <summary>
		/// Indicates some error occured with the database.
		/// </summary>
		DataError = 0x000000FF
	}


	internal enum RecoveryStatus
	{
		Abort = 0, Skip, Retry
	}

}
