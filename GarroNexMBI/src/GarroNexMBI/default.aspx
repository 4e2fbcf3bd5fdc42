<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI._default" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server"><title>GarroNex</title><meta name="viewport" content="width=device-width, initial-scale=1" /></head>
<body>
<form id="form1" runat="server">
<asp:Literal ID="litnfo" runat="server" />
<asp:TextBox ID="edUserName" runat="server" /><br />
<asp:TextBox ID="edPassword" runat="server" TextMode="Password" /><br />
<asp:Button ID="btnlogin" runat="server" Text="OK" OnClick="btnlogin_Click" /><br />
<asp:Literal ID="lit" runat="server" />
</form>
</body>
</html>
