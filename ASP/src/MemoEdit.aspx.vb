Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI
Imports System.Web

Partial Public Class MemoEdit
    Inherits BaseThemePage

End Class

Partial Class MemoEdit
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        Util.Localize(Me.Page)

        Dim strId As String = Request.QueryString(A.M.A(22856))
        ' A missing id closes the page.
        If strId Is Nothing Then CloseMe()

        ' New Guid raises FormatException if the id is not a well-formed Guid.
        Dim m As MemoFetcher = MemoFetcher.GetItem(New Guid(Request.QueryString(A.M.A(22856)).ToString), Util.CurrentUser.DefaultLanguage)
        Me.lblHeader.Text = Util.StringWebify(m.Header)
        Me.tbNotes.Text = m.Message
        ' The memo is flagged read only on the first view, so later loads do not write again.
        If Not m.Viewed Then Memo.FlagMessageRead(m.ID)

        Me.Page.Title = Util.LocaleText(A.M.A(25283)) & A.M.A(22908) & m.Subject

        ' Rights below 3 make the whole page read-only.
        If AyaBizUtils.Right(A.M.A(25296)) < 3 Then Util.SetReadOnly(Me)
    End Sub

    Protected Sub mnu_ItemClick(ByVal sender As Object, ByVal e As RadMenuEventArgs)
        Dim m As MemoFetcher
        ' The memo is fetched again from the query-string id on every click.
        m = MemoFetcher.GetItem(New Guid(Request.QueryString(A.M.A(22856)).ToString), Util.CurrentUser.DefaultLanguage)

        Select Case CType(e.Item, ControlItem).Value
            Case A.M.A(25319)
                Exit Sub
            Case A.M.A(2358)
                Dim m2 As Memo = m.ReplyForward(False)
                ' The unsaved memo goes into session under a key built from its ID, so the page
                ' redirected to can pick it up.
                Session(A.M.A(25330) & m2.ID.ToString) = m2
                Response.Redirect(A.M.A(25339) & m2.ID.ToString)
            Case A.M.A(2369)
                Dim m2 As Memo = m.ReplyForward(True)
                Session(A.M.A(25330) & m2.ID.ToString) = m2
                Response.Redirect(A.M.A(25339) & m2.ID.ToString)
        End Select
    End Sub

End Class
