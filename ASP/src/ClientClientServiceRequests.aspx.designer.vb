'------------------------------------------------------------------------------
' Controls of the page, declared for its code-behind (the compiled page class in ASP/ builds them).
'------------------------------------------------------------------------------
Partial Public Class ClientClientServiceRequests

    Protected WithEvents mnuNew As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuRefresh As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem6 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnu As Telerik.Web.UI.RadMenu
    Protected WithEvents phErrors As PlaceHolder
    Protected WithEvents divError As HtmlGenericControl
    Protected WithEvents Grid As Telerik.Web.UI.RadGrid
    Protected WithEvents form1 As HtmlForm
    Protected WithEvents pnlclfoot As Panel
    Protected WithEvents Head1 As HtmlHead
    Protected WithEvents pnlclhead As Panel
    Protected WithEvents rsm As Telerik.Web.UI.RadScriptManager
    Protected WithEvents mnuWO As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuClient As Telerik.Web.UI.RadMenuItem

End Class
