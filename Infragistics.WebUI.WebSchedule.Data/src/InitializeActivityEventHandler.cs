namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// Handles the initialization of an activity.
	/// </summary>
	public delegate void InitializeActivityEventHandler( object sender, InitializeActivityEventArgs e );
}
