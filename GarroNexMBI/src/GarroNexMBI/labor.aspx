<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.labor" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server"><title>LT:O.WorkorderItemLabor</title><meta name="viewport" content="width=device-width, initial-scale=1" /></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="LabelStart" runat="server" Text="LT:WorkorderItemLabor.Label.ServiceStartDate" /><br />
<asp:TextBox ID="edstart" runat="server" /><br />
<asp:Label ID="LabelStop" runat="server" Text="LT:WorkorderItemLabor.Label.ServiceStopDate" /><br />
<asp:TextBox ID="edstop" runat="server" /><br />
<asp:Label ID="LabelQuantity" runat="server" Text="LT:WorkorderItemLabor.Label.ServiceRateQuantity" /><br />
<asp:TextBox ID="edquant" runat="server" /><br />
<asp:Label ID="LabelNoCharge" runat="server" Text="LT:WorkorderItemLabor.Label.NoChargeQuantity" /><br />
<asp:TextBox ID="ednc" runat="server" /><br />
<asp:Label ID="LabelRate" runat="server" Text="LT:WorkorderItemLabor.Label.ServiceRateID" /><br />
<asp:DropDownList ID="cbrate" runat="server" /><br />
<asp:Label ID="LabelTax" runat="server" Text="LT:WorkorderItemLabor.Label.TaxRateSaleID" /><br />
<asp:DropDownList ID="cbtax" runat="server" /><br />
<asp:Label ID="LabelDetails" runat="server" Text="LT:WorkorderItemLabor.Label.ServiceDetails" /><br />
<asp:TextBox ID="eddetails" runat="server" TextMode="MultiLine" Rows="4" /><br />
<asp:Button ID="bok" runat="server" OnClick="bok_Click" />
<asp:Button ID="bcancel" runat="server" Text="LT:UI.Command.Cancel" OnClick="bcancel_Click" />
</form>
</body>
</html>
