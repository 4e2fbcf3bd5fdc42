''' <summary>
''' Command values and urls of the work order page: toolbar item values (Click), grid commands
''' (GridAction), images (IMG) and the links the page builds (URL).
''' </summary>
Public Class CT
    Public Const OnSaveAll As String = "onsaveall"
    Public Const OnProviderListChanged As String = "onproviderlistchanged"

    Public Class Click
        ''' <summary>
        ''' Compared with the clicked toolbar item's value; KILL carries "delete" and LOG
        ''' "recordhistory", so some constant names differ from their values.
        ''' </summary>
        Public Const SAVE As String = "save"
        Public Const SAVEEXIT As String = "saveexit"
        Public Const KILL As String = "delete"
        Public Const REPORT As String = "report"
        Public Const DETAILREPORT As String = "detailreport"
        Public Const LOG As String = "recordhistory"
        Public Const CLOSEME As String = "close"
    End Class

    Public Class GridAction
        Public Const INSERT As String = "PerformInsert"
        Public Const UPDATE As String = "Update"
        Public Const DELETE As String = "Delete"
        Public Const CANCEL As String = "Cancel"
        Public Const REMOVE As String = "Remove"
        Public Const REBIND As String = "RebindGrid"
        Public Const SERVICECREDIT As String = "ServiceCredit"
    End Class

    Public Class IMG
        Public Const INFO As String = "Images/Info.png"
    End Class

    Public Class URL
        ''' <summary>
        ''' This class holds both image paths and link fragments; TASKPRIORITY has no file
        ''' extension, so it is only the start of an image path.
        ''' </summary>
        Public Const ITEM_GO_TO As String = "Images/GoTo.png"
        Public Const CLIENT_GO_TO As String = "Images/Client.png"
        Public Const GRAPH As String = "Images/Graph.png"
        Public Const WORKORDER_CONTRACT_GO_TO As String = "Images/Contract.png"
        Public Const SCHEDULED_WORK As String = "Images/Schedule.png"
        Public Const TASKPRIORITY As String = "Images/Priority"
        ''' <summary>
        ''' Fragments are joined in order, e.g. WORKORDER_VIEW &amp; id &amp; RT &amp; value gives
        ''' "WorkorderEdit.aspx?id=&lt;id&gt;&amp;rt=&lt;value&gt;". RT and WIP start with &amp;, so
        ''' they only follow a url that already has its ?.
        ''' </summary>
        Public Const WORKORDER_VIEW As String = "WorkorderEdit.aspx?id="
        Public Const RT As String = "&rt="
        Public Const CLIENT_READONLY As String = "ClientEdit.aspx?ro=1&id="
        Public Const WORKORDER_CONTRACT_VIEW As String = "BusinessList.aspx?mode=Contract&id="
        Public Const CLIENT_UNIT_READONLY As String = "UnitMeterReadings.aspx?id="
        Public Const WIP As String = "&other="
    End Class
End Class
