// The dialogs this plug-in shares with the QuickBooks Online (GarroNex.PlugIn.QBOI) and QuickBooks desktop (GarroNex.PlugIn.QBI)
// plug-ins, where they are one thing.
global using Waiting = GarroNex.PlugIn.QBOI.Waiting;
global using LinkAyaObjectToQBConfirm = GarroNex.PlugIn.QBOI.LinkAyaObjectToQBConfirm;
global using AyaMapDetails = GarroNex.PlugIn.QBOI.AyaMapDetails;
global using QBMapDetails = GarroNex.PlugIn.QBOI.QBMapDetails;
global using SetBase = GarroNex.PlugIn.QBOI.SetBase;
global using SetMemoField = GarroNex.PlugIn.QBI.SetMemoField;
global using SetAutoClose = GarroNex.PlugIn.QBI.SetAutoClose;
