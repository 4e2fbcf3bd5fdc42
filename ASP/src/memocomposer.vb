Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI

''' <summary>
''' Composes a memo held in session across postbacks, found by the ID in the query string, and on
''' send saves a separate Memo for each selected recipient.
''' </summary>
Public Class MemoComposer
    Inherits BaseThemePage

    Protected rsm As Telerik.Web.UI.RadScriptManager
    Protected rfd As Telerik.Web.UI.RadFormDecorator
    Protected RadMenuItem10 As Telerik.Web.UI.RadMenuItem
    Protected mnu As Telerik.Web.UI.RadMenu
    Protected lblRequired As System.Web.UI.WebControls.Label
    Protected lbTo As System.Web.UI.WebControls.LinkButton
    Protected lblRecipients As System.Web.UI.WebControls.Label
    Protected Label2 As System.Web.UI.WebControls.Label
    Protected edSubject As System.Web.UI.WebControls.TextBox
    Protected Label1 As System.Web.UI.WebControls.Label
    Protected edMessage As System.Web.UI.WebControls.TextBox
    Protected rwMemoTo As Telerik.Web.UI.RadWindow
    Protected rwm As Telerik.Web.UI.RadWindowManager
    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Per-request cache for CurrentMemo; each new page instance starts it as Nothing, so the
    ''' getter goes back to session on first use.
    ''' </summary>
    Public mMemo As Memo
    Protected ReadOnly Property CurrentMemo() As Memo
        Get
            If mMemo IsNot Nothing Then Return mMemo

            ' Lookup order: the field, then session under CacheKeyRoot plus the query-string ID,
            ' then a new memo.
            Dim cacheKey As String = Request.QueryString(QueryStr_CurrentItem)
            Dim id As Guid = Guid.Empty
            If Not String.IsNullOrEmpty(cacheKey) Then
                id = New Guid(cacheKey)
                mMemo = CType(Session(CacheKeyRoot & cacheKey), Memo)
            End If
            ' A session entry whose ID differs from the requested one is treated as absent.
            If mMemo Is Nothing OrElse (id <> Guid.Empty AndAlso mMemo.ID <> id) Then
                Try
                    ' Only a request without an ID gets a new memo; with an ID but no matching
                    ' session entry this throws instead. A new memo with ID X is stored under
                    ' CacheKeyRoot & X, and the memosend links built later carry X, so later
                    ' requests find the same object.
                    If id <> Guid.Empty Then Throw New ApplicationException("NoObject")
                    mMemo = Memo.NewItem
                    Session(CacheKeyRoot & mMemo.ID.ToString) = mMemo
                Catch ex As System.Security.SecurityException
                    CloseMe()
                End Try
            End If
            Return mMemo
        End Get
    End Property

    Private av As Data.DataTable
    ''' <summary>
    ''' The table is cached in av and in session under CacheKeyRoot, "MemoRecipients" and the memo
    ''' ID, so row selections persist across postbacks of one memo and separate memos keep separate
    ''' tables.
    ''' </summary>
    Protected ReadOnly Property Recipients() As Data.DataTable
        Get
            If av IsNot Nothing Then Return av
            If Not Session.Item(CacheKeyRoot & "MemoRecipients" & Me.CurrentMemo.ID.ToString) Is Nothing Then
                av = CType(Session.Item(CacheKeyRoot & "MemoRecipients" & Me.CurrentMemo.ID.ToString), Data.DataTable)
                Return av
            Else
                'Setup the datatable to get all valid possible recipients
                InititializeRecipientList()
                Session.Add(CacheKeyRoot & "MemoRecipients" & Me.CurrentMemo.ID.ToString, av)
                Return av
            End If
        End Get
    End Property

    Private Sub InititializeRecipientList()
        ' Fills av itself; Recipients then stores av in session, so this must run before that
        ' Session.Add.
        av = New Data.DataTable("PossibleRecipients")

        ' Maps each user type to its localized label; every type the pick list returns must be a
        ' key here, because the loop indexes the dictionary directly.
        Dim utd As New Dictionary(Of UserTypes, String)
        utd.Add(UserTypes.NonSchedulable, Util.LocaleText("Contact"))
        utd.Add(UserTypes.Administrator, Util.LocaleText("Customer"))
        utd.Add(UserTypes.Schedulable, Util.LocaleText("Staff"))
        utd.Add(UserTypes.Client, Util.LocaleText("CustomerClient"))
        utd.Add(UserTypes.HeadOffice, Util.LocaleText("CustomerOffice"))
        utd.Add(UserTypes.Utility, Util.LocaleText("Partner"))

        Dim c1 As Data.DataColumn = av.Columns.Add("Name", GetType(String))
        Dim c2 As Data.DataColumn = av.Columns.Add("Type", GetType(String))
        Dim c4 As Data.DataColumn = av.Columns.Add("SubContractor", GetType(Boolean))
        Dim c3 As Data.DataColumn = av.Columns.Add("id", GetType(Guid))
        ' selected decides which rows show in the recipient label and which rows become memos on
        ' send.
        Dim c5 As Data.DataColumn = av.Columns.Add("selected", GetType(Boolean))

        Dim a As UserPickList = _
            UserPickList.GetInternalStaffOnlyList(False)

        'Add UserPickList entries after this
        For Each i As UserPickList.UserPickListInfo In a
            Dim r As DataRow = av.NewRow()
            r("Name") = i.Name
            r("Type") = utd(i.Type)
            r("SubContractor") = i.SubContractor
            r("id") = i.ID
            ' Only the row whose ID equals the memo's ToID starts out selected.
            If Me.CurrentMemo.ToID = i.ID Then
                r("selected") = True
            Else
                r("selected") = False
            End If
            av.Rows.Add(r)
        Next

    End Sub


    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        'Only save normal, skip ajax
        If Me.IsPostBack Then
            If Not Me.IsAjaxCallback Then Save()
        End If

        If Me.IsAjaxCallback = False Then
            Util.Localize(Me.Page)
            LoadMemo()
            Me.Page.Title = "MemoTitle" & Util.LocaleText("Composer")
            Me.lbTo.Text = Util.LocaleText("Recipients")

            'Prepare memo to sending with security validated guid
            Dim rw As RadWindow = DirectCast(rwm.Windows(0), RadWindow)
            rw.NavigateUrl = "memosend.aspx?" & QueryStr_CurrentItem & "=" & Me.CurrentMemo.ID.ToString
            rw.Behaviors = WindowBehaviors.Resize Or WindowBehaviors.Close Or WindowBehaviors.Maximize
        End If

    End Sub

    Private Sub setRecipientLabel()
        Dim gotOne As Boolean = False
        lblRequired.Visible = False
        Me.lblRecipients.Text = ""
        Dim sb As New System.Text.StringBuilder
        For Each dr As Data.DataRow In Me.Recipients.Rows
            If CBool(dr.Item("selected")) Then
                gotOne = True
                ' Example: selected rows named A and B give "A", a carriage return, "B" and
                ' another carriage return; with none selected the text stays empty and lblRequired
                ' shows.
                sb.Append(CStr(dr.Item("Name")) & ControlChars.Cr)
            End If
        Next
        Me.lblRecipients.Text = sb.ToString
        If gotOne = False Then lblRequired.Visible = True
    End Sub

    Private Sub LoadMemo()
        Me.edSubject.Text = Me.CurrentMemo.Subject
        Me.edMessage.Text = Me.CurrentMemo.Message
        setRecipientLabel()

    End Sub

    Private Sub Save()
        Me.CurrentMemo.Subject = Me.edSubject.Text
        Me.CurrentMemo.Message = Me.edMessage.Text
        'To and from is set upon send ONLY in memo send window
    End Sub

    Protected Sub btnTo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Emits inline script that opens memosend.aspx for this memo in the rwSendMemo window.
        Response.Write("<script>")
        Response.Write("var sendrw =radopen('memosend.aspx?" & QueryStr_CurrentItem & "=" & Me.CurrentMemo.ID.ToString & "','rwSendMemo');")
        Response.Write("</script>")

    End Sub

    Protected Sub mnu_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)

        Select Case e.Item.Value
            Case "send"

                'Check that at least one recipient is selected
                Dim gotOne As Boolean = False
                For Each dr As Data.DataRow In Me.Recipients.Rows
                    If CBool(dr.Item("selected")) Then
                        gotOne = True
                        Exit For
                    End If
                Next
                ' With no selected recipient the click does nothing and the page stays open.
                If Not gotOne Then Exit Sub

                Dim subject As String = Me.edSubject.Text
                If String.IsNullOrEmpty(subject) Then
                    ' An empty subject is replaced with a fixed default.
                    subject = "EasyUI"
                End If

                'Create memos from selected recipients
                For Each dr As Data.DataRow In Me.av.Rows
                    If CBool(dr.Item("selected")) Then
                        Dim m As Memo = Memo.NewItem
                        m.ToID = DirectCast(dr.Item("id"), Guid)
                        m.Subject = subject
                        m.Message = Me.edMessage.Text
                        m.Save()
                    End If
                Next


                ' Both session entries keyed by this memo's ID are removed once the memos are
                ' saved, so a later request carrying this ID no longer finds them.
                Session.Remove(CacheKeyRoot & Me.CurrentMemo.ID.ToString)
                Session.Remove(CacheKeyRoot & "MemoRecipients" & Me.CurrentMemo.ID.ToString)

                CloseMe()
        End Select

    End Sub

End Class
