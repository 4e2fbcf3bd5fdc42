Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports GARRATO.GarroNex.BLL
Imports A

Partial Class ClientNotesEdit
    Inherits BaseEditPage

    Public mClientNotes As ClientNotes
    Public mClientID As Guid

    Protected ReadOnly Property CurrentClientID() As Guid
        Get
            ' Guid.Empty doubles as "not read yet", so a missing id is read again from the query
            ' string on each call.
            If mClientID <> Guid.Empty Then Return mClientID
            Dim idText As String = Request.QueryString(M.A(22856))
            mClientID = Guid.Empty
            ' New Guid throws a FormatException on malformed text.
            If Not String.IsNullOrEmpty(idText) Then mClientID = New Guid(idText)
            Return mClientID
        End Get
    End Property

    Protected ReadOnly Property CurrentClientNotes() As ClientNotes
        Get
            If Not (mClientNotes Is Nothing) Then Return mClientNotes
            ' The collection is kept in Session across postbacks, so edits accumulate on one
            ' instance until it is saved.
            mClientNotes = Session(M.A(73651))

            If mClientNotes Is Nothing Then
                Try
                    If CurrentClientID <> Guid.Empty Then
                        mClientNotes = ClientNotes.GetItems(CurrentClientID)
                    Else
                        Throw New ApplicationException(M.A(73674))
                    End If
                    Session(M.A(73651)) = mClientNotes
                Catch ex As System.Security.SecurityException
                    ' After CloseMe the collection stays Nothing and Nothing is returned. Only a
                    ' SecurityException is handled here, so the exception thrown when there is no
                    ' client id still propagates.
                    CloseMe()
                End Try
            End If

            Return mClientNotes
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Under 2 on this right the user is denied. Level 2 only views, because level 3 or more is
        ' needed to avoid read-only mode.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse AyaBizUtils.Right(M.A(29957)) < 2 Then
            Util.Denied(Context)
        End If
        If Not IsPostBack AndAlso Not IsAjaxCallback Then
            ' The session key is the same for every client, so dropping it on a fresh visit stops
            ' notes cached for an earlier client from being shown here.
            Session.Remove(M.A(73651))
            Util.GridInitEditable(M.A(73757), Grid, M.A(73780))
        End If
        Title = Util.LocaleText(M.A(73801)) & M.A(22908) & Util.GetBizObjectName(M.A(30109), New Guid(Request.QueryString(M.A(22856)).ToString()))
        If AyaBizUtils.Right(M.A(29957)) < 3 Then Util.SetReadOnly(Me)
        DisplayMenu()
    End Sub

    Private Sub UpdateItem(ByVal e As GridCommandEventArgs)
        Dim item As Hashtable = Util.GridExtractValues(e.Item)
        ' Without a key the note cannot be found in the collection, so nothing is saved.
        If (item(M.A(45145)) Is Nothing) Then Exit Sub
        Dim note As ClientNote = CurrentClientNotes(item(M.A(45145)).ToString())
        Dim clientnotetype As RadComboBox = TryCast(e.Item.FindControl(M.A(73844)), RadComboBox)
        note.ClientNoteTypeID = Util.ComboValue(clientnotetype)
        Dim notes As TextBox = TryCast(e.Item.FindControl(M.A(73857)), TextBox)
        note.Notes = notes.Text
        Dim wodate As RadDateTimePicker = e.Item.FindControl(M.A(73872))
        note.NoteDate = wodate.DbSelectedDate
        mClientNotes = CType(CurrentClientNotes.Save(), ClientNotes)
        Session(M.A(73651)) = mClientNotes
    End Sub

    Protected Sub Grid_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs)
        Select Case e.CommandName
            Case M.A(48501)
                UpdateItem(e)
            Case M.A(38779)
                ' The grid's own insert is cancelled so that the insert form binds to a real
                ' ClientNote from the collection; ItemDataBound casts DataItem to ClientNote.
                e.Canceled = True
                Dim newclientnote As ClientNote = CurrentClientNotes.Add()
                newclientnote.ClientID = New Guid(Request.QueryString(M.A(22856)).ToString())
                e.Item.OwnerTableView.InsertItem(newclientnote)
            Case M.A(48514)
                UpdateItem(e)
            Case M.A(1583)
                Dim item As Hashtable = Util.GridExtractValues(e.Item)
                If item(M.A(45145)) Is Nothing Then Exit Sub
                CurrentClientNotes.Remove(item(M.A(45145)).ToString())
                mClientNotes = CType(CurrentClientNotes.Save(), ClientNotes)
                Session(M.A(73651)) = mClientNotes
            Case M.A(24395)
                Dim insertedItem As GridDataInsertItem = TryCast(e.Item, GridDataInsertItem)
                If (insertedItem Is Nothing) Then Exit Sub
                Dim item As Hashtable = Util.GridExtractValues(e.Item)
                ' This applies only to the insert row. It takes back the note that was added to
                ' the collection for that row, so an abandoned new note does not stay in the
                ' session copy.
                If Not item(M.A(45145)) Is Nothing Then CurrentClientNotes.Remove(item(M.A(45145)).ToString())
        End Select
    End Sub

    Protected Sub Grid_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs)
        Dim clientnoteID As Guid
        Dim clientnoteIDstr As String
        Dim clientnotenote As String

        If TypeOf e.Item Is GridEditFormItem Then
            clientnoteID = CType(e.Item.DataItem, ClientNote).ClientNoteTypeID
            clientnoteIDstr = clientnoteID.ToString()
            clientnotenote = CType(e.Item.DataItem, ClientNote).Notes
            If e.Item.IsInEditMode Then

                Dim clientnotetype As RadComboBox = TryCast(e.Item.FindControl(M.A(73844)), RadComboBox)
                Util.ComboPopulateBizList(M.A(73893), clientnotetype, False, Nothing, False)
                clientnotetype.SelectedValue = clientnoteIDstr

                Dim notes As TextBox = TryCast(e.Item.FindControl(M.A(73857)), TextBox)
                notes.Text = clientnotenote

                Dim notedate As RadDateTimePicker = TryCast(e.Item.FindControl(M.A(73872)), RadDateTimePicker)
                notedate.DbSelectedDate = CType(e.Item.DataItem, ClientNote).NoteDate

                Dim ed As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
                ed(M.A(45145)).Style.Add(M.A(2618), M.A(73922))

            End If
        ElseIf TypeOf e.Item Is GridDataItem Then
            clientnoteID = CType(e.Item.DataItem, ClientNote).ClientNoteTypeID
            clientnoteIDstr = clientnoteID.ToString()
            clientnotenote = CType(e.Item.DataItem, ClientNote).Notes

            Dim clienttypelabel As Label = TryCast(e.Item.FindControl(M.A(73931)), Label)
            clienttypelabel.Text = Util.GetBizObjectName(M.A(73893), clientnoteIDstr)
            Dim notesLabel As Label = TryCast(e.Item.FindControl(M.A(73946)), Label)
            notesLabel.Text = Util.StringWebify(clientnotenote)
            Dim clientnotedate As Label = TryCast(e.Item.FindControl(M.A(73963)), Label)
            clientnotedate.Text = CType(e.Item.DataItem, ClientNote).NoteDate.ToString()
            Dim createdlabel As Label = TryCast(e.Item.FindControl(M.A(73978)), Label)
            createdlabel.Text = CType(e.Item.DataItem, ClientNote).Created.ToString()
            Dim creatorlabel As Label = TryCast(e.Item.FindControl(M.A(73999)), Label)
            creatorlabel.Text = Util.GetBizObjectName(M.A(7014), CType(e.Item.DataItem, ClientNote).Creator)
        End If

    End Sub

    Protected Sub Grid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs)
        Grid.DataSource = CurrentClientNotes
    End Sub

    Private Sub DisplayMenu()
        If AyaBizUtils.Right(M.A(31920)) < 2 Then mnu.Visible = False : Exit Sub
        mnu.Visible = True
        Util.ReportFillList(mnu.Items(0), ClientNotesReportList.ReportKey, "")
        DirectCast(mnu.Items(0), WebControl).ToolTip = Util.LocaleText(M.A(74020))
    End Sub
    Protected Sub mnu_ItemClick(ByVal sender As Object, ByVal e As RadMenuEventArgs)
        If DirectCast(e.Item, ControlItem).Value.StartsWith(M.A(25319)) Then
            GenerateReports(DirectCast(e.Item, ControlItem).Value)
        End If
    End Sub
    Private Sub GenerateReports(ByVal val As String)
        Dim vList() As String = val.Split(","c)
        ' The value must hold at least two comma-separated parts, since part two names the report.
        If vList(0) = M.A(48548) Then Return
        Util.Report(Page, vList(1), ClientNotesReportList.ReportKey, ClientNotesReportList.GetList(CurrentClientID))
    End Sub
End Class
