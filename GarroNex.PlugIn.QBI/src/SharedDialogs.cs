// The dialogs this plug-in shares with the QuickBooks Online plug-in (GarroNex.PlugIn.QBOI), where they are one thing.
global using Waiting = GarroNex.PlugIn.QBOI.Waiting;
global using LinkAyaObjectToQBConfirm = GarroNex.PlugIn.QBOI.LinkAyaObjectToQBConfirm;
global using AyaMapDetails = GarroNex.PlugIn.QBOI.AyaMapDetails;
global using QBMapDetails = GarroNex.PlugIn.QBOI.QBMapDetails;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>The settings dialogs' base (SetWOStatus names it in this namespace) is GarroNex.PlugIn.QBOI's.</summary>
	public class SetBase : GarroNex.PlugIn.QBOI.SetBase
	{
	}
}
