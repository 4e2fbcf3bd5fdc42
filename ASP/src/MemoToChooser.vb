Imports GARRATO.GarroNex.BLL

''' <summary>
''' Chooser window of the memo composer: lists the possible recipients (the composer's recipient
''' table kept in the session) with a check box each; saving stores the checks back and closes.
''' </summary>
Public Class MemoToChooser
    Inherits BaseThemePage

    Protected WithEvents rsm As Telerik.Web.UI.RadScriptManager
    Protected WithEvents rfd As Telerik.Web.UI.RadFormDecorator
    Protected WithEvents btnSave1 As ImageButton
    Protected WithEvents RadGrid1 As Telerik.Web.UI.RadGrid
    Protected WithEvents btnSave As ImageButton
    Protected WithEvents lblScript As Label
    Protected WithEvents form1 As HtmlForm

    Private Const COL_SELECTED As String = "selected"

    ''' <summary>The composer's recipient table (see MemoComposer.Recipients).</summary>
    Private ReadOnly Property Recipients() As DataTable
        Get
            Return TryCast(Session(CacheKeyRoot & "MemoRecipients" & Request.QueryString(QueryStr_CurrentItem)), DataTable)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Util.CurrentUser.IsClientOrHeadOfficeAccount Then Util.Denied(Context)
        Util.Localize(Me.Page)
        If Not IsPostBack Then BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim dt As DataTable = Recipients
        If dt Is Nothing Then Return
        RadGrid1.DataSource = dt
        RadGrid1.DataBind()
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim dt As DataTable = Recipients
        If dt Is Nothing Then Return
        For Each item As Telerik.Web.UI.GridDataItem In RadGrid1.MasterTableView.Items
            Dim check As CheckBox = TryCast(item.FindControl(Global.A.M.A(41354)), CheckBox)
            If check Is Nothing OrElse item.ItemIndex < 0 OrElse item.ItemIndex >= dt.Rows.Count Then Continue For
            dt.Rows(item.ItemIndex)(COL_SELECTED) = check.Checked
        Next
        CloseMe()
    End Sub

End Class
