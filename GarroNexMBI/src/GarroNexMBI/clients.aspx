<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.clients" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server"><title></title><meta name="viewport" content="width=device-width, initial-scale=1" /></head>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
