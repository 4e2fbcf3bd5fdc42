namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// An event for implementing custom recurrences that are outside the scope 
	/// of the other recurrences supported
	/// </summary>
	public delegate void InitializeRecurrenceEventHandler( object sender, InitializeRecurrenceEventArgs e );
}
