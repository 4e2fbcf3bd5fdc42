<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.memoto" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server"><title></title><meta name="viewport" content="width=device-width, initial-scale=1" /></head>
<body>
<form id="form1" runat="server">
<asp:Literal ID="lit" runat="server" />
<asp:Button ID="btnOK" runat="server" Text="OK" OnClick="btnOK_Click" />
<asp:Button ID="btnCancel" runat="server" Text="X" OnClick="btnCancel_Click" />
</form>
</body>
</html>
