<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.status" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server"><title></title><meta name="viewport" content="width=device-width, initial-scale=1" /></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="lblid" runat="server" Visible="false" />
<asp:DropDownList ID="stat" runat="server" />
<asp:Button ID="btn" runat="server" />
</form>
</body>
</html>
