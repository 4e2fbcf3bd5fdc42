<%@ Page Language="VB" AutoEventWireup="true" CodeBehind="sign.aspx.vb" Inherits="sign" %>
<%@ Register Src="scheduleapptctrl.ascx" TagName="scheduleapptctrl" TagPrefix="uc1" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Untitled Page</title>
</head>
<body>
    <form id="form1" runat="server">
    <div style="text-align: center" >
        <asp:Label ID="lblSignTitle" runat="server"
            Text="I hereby acknowledge completion of the following service items."></asp:Label><br />
        <br />
        <asp:Label ID="lblSignSummaryOfWork" runat="server" Font-Size="Larger"
            Text="Dummy summary of work text here"></asp:Label><br />
        <br />
        <asp:Label ID="lblSignHeader" runat="server" Font-Size="Smaller" Text="This section must be completed as it constitutes a written approval and contract for the work completed. The Company will not proceed with the above work."></asp:Label><br />
        <table style="width: 100%; text-align: left">
            <tr>
                <td >
                    <table width="100%">
                        <tr>
                            <td style="width: 5%">
                                <b>Client:</b></td>
                            <td align="left">
                                <asp:Label runat="server" ID="lblClientName" Text="dummy label client name"></asp:Label></td>
                            <td align="left">
                               <asp:Label ID="dt" runat="server" Text=""></asp:Label></td>
                        </tr>
                    </table>
                </td>
            </tr>
        </table>
        <asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel"
            CausesValidation="false" ImageUrl="~/images/cancel.gif" OnClientClick="window.close()" />
        &nbsp;
        <asp:ImageButton ID="btnOK" runat="server" AlternateText="Sign off completion of work"
            CausesValidation="false" ImageUrl="~/images/ok.gif" /><br />
        <hr />
        <asp:Label ID="lblSignFooter" runat="server" Font-Size="Smaller" Text="By clicking OK below, I accept the responsibility for the above work."></asp:Label></div>
    </form>
</body>
</html>
