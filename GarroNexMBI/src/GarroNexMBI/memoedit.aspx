<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.memoedit" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server"><title></title><meta name="viewport" content="width=device-width, initial-scale=1" /></head>
<body>
<form id="form1" runat="server">
<asp:Button ID="btnto" runat="server" OnClick="btnto_Click" />
<asp:Label ID="lblRecipients" runat="server" />
<asp:Label ID="lblRequired" runat="server" Text="*" ForeColor="Red" /><br />
<asp:Label ID="lblsubject" runat="server" Text="LT:Memo.Label.Subject" /><br />
<asp:TextBox ID="edSubject" runat="server" /><br />
<asp:Label ID="Label1" runat="server" Text="LT:Memo.Label.Message" /><br />
<asp:TextBox ID="edMessage" runat="server" TextMode="MultiLine" Rows="6" /><br />
<asp:Button ID="btnOK" runat="server" Text="LT:UI.Command.OK" OnClick="btnOK_Click" />
<asp:Button ID="btnCancel" runat="server" Text="LT:UI.Command.Cancel" OnClick="btnCancel_Click" />
</form>
</body>
</html>
