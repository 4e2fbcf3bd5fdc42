/*
 * Lists dialog modality modes, each a distinct power of two.
 */
namespace Infragistics.WebUI.WebDialog
{
	public enum DialogModality
	{
		SingleInstanceModal = 1,
		SingleInstanceModeless = 2,
		MultiInstanceModeless = 4,
	}
}
