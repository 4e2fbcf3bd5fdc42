<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.sign" %>
<%@ Register TagPrefix="mbi" Namespace="GarroNexMBI" Assembly="GarroNexMBI" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server"><title></title><meta name="viewport" content="width=device-width, initial-scale=1" /></head>
<body>
<form id="form1" runat="server">
<div id="sigdiv" runat="server">
<asp:Label ID="lblSignTitle" runat="server" /><br />
<asp:Label ID="lblSignHeader" runat="server" /><br />
<mbi:SignatureCapture ID="sigcapture" runat="server" /><br />
<asp:Label ID="lblSignFooter" runat="server" /><br />
<asp:Button ID="btnOK" runat="server" Text="OK" OnClick="btnOK_Click" />
<asp:Button ID="btnCancel" runat="server" Text="X" OnClick="btnCancel_Click" />
</div>
</form>
</body>
</html>
