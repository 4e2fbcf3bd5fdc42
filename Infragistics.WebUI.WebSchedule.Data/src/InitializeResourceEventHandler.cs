namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// Handles the initialization of a resource.
	/// </summary>
	public delegate void InitializeResourceEventHandler( object sender, InitializeResourceEventArgs e );
}
