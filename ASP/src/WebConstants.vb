''' <summary>Query string parameter names and other fixed values shared by the pages.</summary>
Public Class WebConstants
    Public Const cStrTarget_Blank As String = "_blank"
    Public Const cReportCodeBase As String = Util.PREFIX_REPORTTYPE
    Public Const GridWorkorderItemLabelColName As String = "LINK_COLUMN"

    Public Class QSParam
        Public Const ID As String = Util.ID_PARAM
        Public Const Other As String = "other"
        Public Const Type As String = "type"
        Public Const Action As String = "action"
    End Class

    Public Class QSAction
        Public Const Edit As String = "edit"
    End Class
End Class

''' <summary>Query string names of the work order page.</summary>
Public Class QS
    Public Const ID As String = Util.ID_PARAM
End Class

''' <summary>Session/cache key roots of the work order page.</summary>
Public Class CSK
    Public Const CurrentWorkorder As String = "CurrentWorkorder"
End Class

''' <summary>Query string names assumed by the client pages.</summary>
Public Class ApplicationAssumptions
    Public Const QueryStringClientID As String = Util.ID_PARAM
End Class

''' <summary>Column names of the tables Util.GetDataBiz returns.</summary>
Public Class DBName
    Public Const ID As String = Util.COL_ID
    Public Const NAME As String = Util.COL_NAME
    Public Const ICON As String = "ICON"
End Class

''' <summary>Keys under which the work order page's grids keep their view.</summary>
Public Class GridStateKey
    Public Const gridWorkorderItems_View As String = "gridWorkorderItems_View"
    Public Const gridScheduledUsers_View As String = "gridScheduledUsers_View"
    Public Const gridTasks_View As String = "gridTasks_View"
    Public Const gridParts_View As String = "gridParts_View"
    Public Const gridPartRequests_View As String = "gridPartRequests_View"
    Public Const gridExpense_View As String = "gridExpense_View"
End Class

''' <summary>Column (data field) names of the work order parts grid.</summary>
Public Class GridPartsResource
    Public Const ID As String = "ID"
    Public Const PartNumber As String = "PartID"
    Public Const SerialNumber As String = "PartSerialID"
    Public Const Warehouse As String = "PartWarehouseID"
    Public Const Qty As String = "Quantity"
    Public Const Status As String = "PartStatus"
    Public Const Category As String = "PartCategory"
    Public Const Cost As String = "Cost"
    Public Const PricePerQty As String = "Price"
    Public Const ContractItemPrice As String = "ContractItemPrice"
    Public Const Note As String = "Description"
    Public Const GridCaptionRequests As String = "LT:O.WorkorderItemPartRequest"
End Class
