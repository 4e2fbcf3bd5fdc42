Imports Telerik.Web.UI

Public Class WorkorderSelector
    Inherits BaseThemePage
    Implements System.Web.SessionState.IRequiresSessionState


    Protected rsm As RadScriptManager
    Protected rfd As RadFormDecorator
    Protected lbl1 As System.Web.UI.WebControls.Label
    Protected cbWorkorder As RadComboBox
    Protected btnCancel As System.Web.UI.WebControls.ImageButton
    Protected btnRefresh As System.Web.UI.WebControls.ImageButton
    Protected btnOK As System.Web.UI.WebControls.ImageButton
    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    Private _ClientID As Guid = Guid.Empty
    ''' <summary>
    ''' Parsed from the query string on first read and then cached; a missing or malformed value
    ''' makes this throw.
    ''' </summary>
    Private ReadOnly Property ClientID() As Guid
        Get
            ' Guid.Empty doubles as the not-yet-read marker, so an empty Guid in the query string
            ' is parsed again on every access.
            If (_ClientID = Guid.Empty) Then
                _ClientID = New Guid(Request.QueryString(A.M.A(22856)).ToString)
            End If
            Return _ClientID
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Client and head office accounts skip the rights check; other users need a right level of
        ' at least 2.
        If (Not Util.CurrentUser.IsClientOrHeadOfficeAccount) Then
            If (GARRATO.GarroNex.BLL.AyaBizUtils.Right(A.M.A(22861)) < 2) Then
                Util.Denied(Context)
            End If
        End If

        'First time in...
        If (Not Page.IsPostBack) Then
            ' Filled only on first load; refilling on postback would add the whole list again.
            PopulateWorkorders()
        End If

        Util.Localize(Me.Page)

    End Sub

    Private Sub PopulateWorkorders()
        Dim lListing As GARRATO.GarroNex.BLL.WorkorderPickList = GARRATO.GarroNex.BLL.WorkorderPickList.GetListByClient(ClientID)
        For Each lInfo As GARRATO.GarroNex.BLL.WorkorderPickList.WorkorderPickListInfo In lListing
            cbWorkorder.Items.Add(New RadComboBoxItem(lInfo.ServiceNumber & A.M.A(22908) & lInfo.ServiceDate.ToString & A.M.A(22908) & lInfo.Summary, lInfo.ID.ToString))
        Next
    End Sub

    Protected Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        'Accepts the current service request into the selected workorder, then redirects to display it
        Dim lWorkorderID As Guid = Util.ComboValue(cbWorkorder)
        ' With no selection the page is left as it is.
        If (lWorkorderID = Guid.Empty) Then
            Exit Sub
        End If
        ' The request being accepted must already be in session; if the session has lost it, an
        ' error is raised rather than nothing happening.
        Dim lSR As GARRATO.GarroNex.BLL.ClientServiceRequest = CType(Session(A.M.A(22915)), GARRATO.GarroNex.BLL.ClientServiceRequest)
        If (lSR Is Nothing) Then
            Throw New ApplicationException(A.M.A(22956))
        End If
        Dim lWO As GARRATO.GarroNex.BLL.Workorder = lSR.AcceptToWorkorder(lWorkorderID)
        ' Passing True ends the response, so nothing after the redirect runs.
        Response.Redirect(A.M.A(23092) & lWO.ID.ToString, True)
    End Sub

End Class
