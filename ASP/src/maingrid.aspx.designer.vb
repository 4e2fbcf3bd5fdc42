'------------------------------------------------------------------------------
' Controls of the page, declared for its code-behind (the compiled page class in ASP/ builds them).
'------------------------------------------------------------------------------
Partial Public Class maingrid

    Protected WithEvents RadMenuItem3 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem4 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem5 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem7 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem8 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem9 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem10 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem11 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem12 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem6 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents tbMain As Telerik.Web.UI.RadMenu
    Protected WithEvents Grid As Telerik.Web.UI.RadGrid
    Protected WithEvents RadMenu1 As Telerik.Web.UI.RadContextMenu
    Protected WithEvents ctx As Telerik.Web.UI.RadContextMenu
    Protected WithEvents rfd As Telerik.Web.UI.RadFormDecorator
    Protected WithEvents RadWindow1 As Telerik.Web.UI.RadWindow
    Protected WithEvents rwm As Telerik.Web.UI.RadWindowManager
    Protected WithEvents form1 As HtmlForm
    Protected WithEvents RadCodeBlock1 As Telerik.Web.UI.RadCodeBlock
    Protected WithEvents ctxRowOpts As HtmlInputHidden
    Protected WithEvents rsm As Telerik.Web.UI.RadScriptManager
    Protected WithEvents RadAjaxManager1 As Telerik.Web.UI.RadAjaxManager
    Protected WithEvents ajload As Telerik.Web.UI.RadAjaxLoadingPanel
    Protected WithEvents mnuMRU As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuWiki As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuedsearch As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuSearch As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuNew As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuQuoteGenWO As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuPMGenWO As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuImport As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuLimit As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuFilter As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuRefresh As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem2 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents print As Telerik.Web.UI.RadMenuItem

End Class
