<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.schedule" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server"><title></title><meta name="viewport" content="width=device-width, initial-scale=1" /></head>
<body>
<form id="form1" runat="server">
<asp:Literal ID="lithead" runat="server" />
<asp:Button ID="btnPrev" runat="server" Text="&lt;" OnClick="btnPrev_Click" />
<asp:Label ID="lblActiveDay" runat="server" />
<asp:Button ID="btnNext" runat="server" Text="&gt;" OnClick="btnNext_Click" />
<asp:Button ID="btnToday" runat="server" OnClick="btnToday_Click" />
<hr />
<asp:Literal ID="litsched" runat="server" />
<asp:Literal ID="litfoot" runat="server" />
</form>
</body>
</html>
