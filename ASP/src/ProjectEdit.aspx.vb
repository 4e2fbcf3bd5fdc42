Imports GARRATO.GarroNex.BLL
Imports A


Partial Public Class ProjectEdit
    Inherits BaseEditPage


    Public mProject As Project
    Protected ReadOnly Property CurrentProject() As Project

        Get
            If mProject Is Nothing Then
                ' An empty or absent id reuses the project held in session, or starts a new one if
                ' none is held.
                Dim ProjectID As String = Request.QueryString.Item(M.A(22856))
                Dim id As Guid = Guid.Empty
                If Not String.IsNullOrEmpty(ProjectID) Then Guid.TryParse(ProjectID, id)
                mProject = CType(Session.Item(M.A(125338)), Project)
                ' A session project for a different id than the one requested is replaced, so a
                ' stale record from an earlier page is not edited.
                If mProject Is Nothing OrElse (id <> Guid.Empty AndAlso mProject.ID <> id) Then
                    Try
                        If id <> Guid.Empty Then
                            mProject = Project.GetItem(id)
                        Else
                            mProject = Project.NewItem()
                        End If
                        Session.Item(M.A(125338)) = mProject

                    Catch ex As Security.SecurityException
                        CloseMe()
                    End Try
                End If
            End If
            Return mProject
        End Get

    End Property

    Protected Sub Page_Init()
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse GARRATO.GarroNex.BLL.AyaBizUtils.Right(M.A(29984)) < 2 Then
            Util.Denied(Context)
        End If
        If Not IsCallback AndAlso IsPostBack Then
            ' Custom field controls are rebuilt on every postback before load, so ASP.NET can
            ' restore their posted values into them.
            Util.ShowCustomFields(M.A(83395), Nothing, CustomFields, phCustom, False, rc1.ID, rt1.ID)
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If IsCallback Then Exit Sub

        If Not IsPostBack Then
            If CurrentProject.CanWiki Then Util.WikiPageInsertMenuItem(Master.Menu, GARRATO.GarroNex.BLL.RootObjectTypes.Project, CurrentProject.ID)
            UpdateControlsFromBusinessObject()
            ' Users with a right level below 3 can view but not edit.
            If GARRATO.GarroNex.BLL.AyaBizUtils.Right(M.A(29984)) < 3 Then
                Util.SetReadOnly(Me)
            End If
        End If


    End Sub

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Posted values are copied into the project before ShowMessage runs, so a save stores what
        ' the user entered. Only right levels above 2 write back.
        If IsPostBack AndAlso Not IsAjaxCallback AndAlso GARRATO.GarroNex.BLL.AyaBizUtils.Right(M.A(29984)) > 2 Then
            UpdateBusinessObjectFromControls()
        End If
        If Not IsAjaxCallback Then Util.Localize(Me.Page)
        ' Controls are refreshed after the copy so they reflect the project after any save or rule
        ' changes.
        If Not IsAjaxCallback Then UpdateControlsFromBusinessObject()
        If Master.AyMessage IsNot Nothing Then
            ShowMessage()
        End If


    End Sub


    Private Sub UpdateControlsFromBusinessObject()
        Dim c As Project = CurrentProject

        ckActive.Checked = c.Active
        edName.Text = c.Name
        If String.IsNullOrEmpty(c.Name) Then
            Title = Util.LocaleText(M.A(125353))
        Else
            Title = Util.LocaleText(M.A(125353)) & M.A(22908) & c.Name
        End If
        edAccountNumber.Text = c.AccountNumber
        Util.ComboInitialize(cbOverseer, M.A(7014), c.ProjectOverseerID)
        Util.ComboPopulateAndInitializeBizList(cbRegion, M.A(47638), c.RegionID, True)
        dtDateStarted.DbSelectedDate = c.DateStarted
        dtDateCompleted.DbSelectedDate = c.DateCompleted
        edNotes.Text = c.Notes
        Util.ShowCustomFields(M.A(83395), c, CustomFields, phCustom, False, rc1.ID, rt1.ID)

    End Sub


    Private Sub UpdateBusinessObjectFromControls()
        Dim c As Project = CurrentProject


        c.Active = ckActive.Checked()
        c.Name = edName.Text
        c.AccountNumber = edAccountNumber.Text
        c.DateStarted = dtDateStarted.DbSelectedDate
        c.DateCompleted = dtDateCompleted.DbSelectedDate
        c.ProjectOverseerID = New Guid(cbOverseer.SelectedValue)
        c.RegionID = Util.ComboValue(cbRegion)
        c.Notes = edNotes.Text
        Util.GetCustomFields(M.A(83395), c, phCustom)

    End Sub


    Private Sub ShowMessage()

        ' Only UI request messages are acted on; all others are ignored.
        Select Case Master.AyMessage.MessageType
            Case AYMessageType.UIRequest
            Case Else
                Exit Sub
        End Select
        Dim msg As String = Master.AyMessage.Message
        If msg Is Nothing Then Exit Sub
        Select Case msg
            Case M.A(51654)
                SaveChangesAndClose()
            Case M.A(2177)
                SaveChanges()
            Case M.A(2214)
                ' Closing happens only if the save succeeded, so broken rules stay visible on the
                ' page.
                If SaveChanges() Then
                    SaveChangesAndClose()
                End If
            Case M.A(2136)
                Try
                    Project.DeleteItem(CurrentProject.ID)
                Catch ex As Exception
                    Master.SetErrors(Util.ReportSQLError(ex))
                    Exit Sub
                End Try
                SaveChangesAndClose()
            Case M.A(97370)
                If SaveChanges() Then

                    ' Both caches are cleared so the next request builds a new project.
                    Session.Remove(M.A(125338))
                    mProject = Nothing
                    Response.Redirect(M.A(125372))
                End If
            Case M.A(51508)
                Util.PopupAlert(Me.Page, Util.RecordHistoryText(CurrentProject.Creator, CurrentProject.Modifier, CurrentProject.Created, CurrentProject.Modified))
        End Select
    End Sub

    Private Function SaveChanges() As Boolean

        ' An unchanged project counts as saved without calling Save.
        If Not CurrentProject.IsDirty Then Return True

        If CurrentProject.IsSavable Then
            ' Save returns a new object, so the field and the session copy must both be replaced
            ' with it.
            mProject = CType(mProject.Save, Project)
            Session.Item(M.A(125338)) = mProject
            Master.SetErrors("")

            Return True
        Else
            Master.SetErrors(mProject.BrokenRulesText)
            Return False
        End If

    End Function


    Private Sub SaveChangesAndClose()
        ' Removing the session copy makes the next open load a fresh project.
        Session.Remove(M.A(125338))
        CloseMe()
    End Sub


    Protected Sub cbOverseer_ItemsRequested(ByVal o As Object, ByVal e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(M.A(6989), cbOverseer, True, e, True)
    End Sub

End Class
