' Names (query string parameters, session and cache keys, link targets) that the pages below use.

Partial Public Class AyaImage
    Private Const QUERYSTRING_ID As String = Util.ID_PARAM
End Class

Partial Public Class ClientWorkorderView
    Private Const Const_qsWorkorderID As String = Util.ID_PARAM
    ''' <summary>Kind of query the print page builds: a work order.</summary>
    Private Const Const_qbtWorkorder As String = "Workorder"
End Class

Partial Public Class FollowUpSelector
    Private Const cStrScheduleMarkerCache As String = "FollowUpSelector.ScheduleMarker."
End Class

Partial Public Class ClientEdit
    Private Const SK_Client As String = "ClientEdit.Client"
    Private Const SK_ClientEdit As String = "ClientEdit.Edit"
    Private Const AppTarget As String = "_blank"
    ''' <summary>Column styles of the two-column layout (V2) and the three-column layout (V3).</summary>
    Private Const StyleV2 As String = "width:50%;float:left;"
    Private Const StyleV3 As String = "width:33%;float:left;"
End Class

Partial Public Class nav
    Private Const DefaultPageTarget As String = "main"
    Private Const NonIntranetRawNavLoadTarget As String = "_top"
    Private Const KnowledgeBasePage As String = "help.aspx?topic="
    Private Const GlobalJob As String = "schedule.aspx"
End Class
