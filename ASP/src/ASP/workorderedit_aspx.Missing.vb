' Names the pieces of the work order page class call that no piece holds: the control IDs and
' markup of the parts grid piece (workorderedit_aspx.PartsGrid.vb), written from their readers in the
' code-behind, and three literals between the expense and loan page views (the same hidden
' strings as their twins between the other page views).
Imports System.Web.UI

Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit

    ' IDs the code-behind finds the parts grid and its row controls by (WorkorderEdit.aspx.vb).
    Private Const GidControlParts As String = "gridParts"
    Private Const GidLiteralPartRequests As String = "lblPartRequests"
    Private Const GidLabelPartSerialNumber As String = "lblSerialNumber"
    Private Const gidEditControlPartSerialNumber As String = "cbSerialNumber"
    Private Const GidlabelPartNumberText As String = "lblPart"
    Private Const gidEditControlPartPartNumber As String = "cbParts"
    Private Const GidLabelPartQty As String = "lblQuantity"
    Private Const gidEditControlPartQty As String = "tbQuantity"
    Private Const GidLabelPartQtyError As String = "lblQoKDiplay"
    ' No reader in the code-behind.
    Private Const GidLabelPartStatus As String = "lblPartStatus"
    Private Const gidEditControlPartStatus As String = "cbPartStatus"

    ''' <summary>Markup, commands and formats of the parts grid piece.</summary>
    Private NotInheritable Class Strings
        ' The padding around each template cell: the hidden strings the other grids' templates use.
        Public Shared ReadOnly TemplateControlCellPadding As String = Global.A.M.A(44096)
        Public Shared ReadOnly TemplateControlCellPaddingEnd As String = Global.A.M.A(44157)
        ' The remove column: the grid's delete command; its cells are cleared by unique name in
        ' gridParts_ItemDataBound.
        Public Const DeleteCommand As String = "Delete"
        Public Const RemoveImageUrl As String = "~/images/trash.gif"
        Public Const RemoveColumn As String = "DeleteColumn"
        Public Const ContractItemPriceFormat As String = "{0:C}"
        Public Const PricePerQtyFormat As String = "{0:C}"
        Public Const CostFormat As String = "{0:C}"
        ' Missing markup around the part requests caption: blank.
        Public Const PartRequestsStart As String = ""
        Public Const PartRequestsEnd As String = ""
    End Class

    Private Function BuildPv7TrailingLiteral() As LiteralControl
        Return New LiteralControl(Global.A.M.A(45723))
    End Function

    Private Function BuildPv8Literal1() As LiteralControl
        Return New LiteralControl(Global.A.M.A(49282))
    End Function

    Private Function BuildPv8Literal2() As LiteralControl
        Return New LiteralControl(Global.A.M.A(49282))
    End Function

End Class
End Namespace
