Namespace ASP

    ''' <summary>
    ''' Builds the page's control tree in code. Each Build function also assigns the matching
    ''' protected field so the code-behind handlers can reach the control.
    ''' </summary>
    Public Class followupselector_aspx
        Inherits Global.FollowUpSelector

        ''' <summary>
        ''' This runs before Init, so every control exists before Page_Load calls FillCombo.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.BuildPage(Me)
        End Sub

        Private Sub BuildPage(ByVal target As followupselector_aspx)
            target.EnableEventValidation = False
            InitializeCulture()
            Dim parser As System.Web.UI.IParserAccessor = target
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
        End Sub

        Private Function BuildHead() As System.Web.UI.HtmlControls.HtmlHead
            Dim head As New System.Web.UI.HtmlControls.HtmlHead()
            Dim parser As System.Web.UI.IParserAccessor = head
            parser.AddParsedSubObject(New System.Web.UI.HtmlControls.HtmlTitle())
            Return head
        End Function

        Private Function BuildScriptManager() As Telerik.Web.UI.RadScriptManager
            Dim ctl As New Telerik.Web.UI.RadScriptManager()
            rsm = ctl
            ctl.ID = "rsm"
            Return ctl
        End Function

        Private Function BuildCombo() As Telerik.Web.UI.RadComboBox
            Dim ctl As New Telerik.Web.UI.RadComboBox()
            cbScheduleMarkerID = ctl
            ' The skin is applied first, so the properties set after it override the skin's
            ' values.
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "cbScheduleMarkerID"
            ctl.EnableViewState = True
            ctl.Width = New System.Web.UI.WebControls.Unit(416.0R, System.Web.UI.WebControls.UnitType.Pixel)
            ' Choosing an item does not post back. The selection is read only when OK is clicked.
            ctl.AutoPostBack = False
            ctl.MarkFirstMatch = True
            Return ctl
        End Function

        Private Function BuildCancelButton() As System.Web.UI.WebControls.ImageButton
            Dim ctl As New System.Web.UI.WebControls.ImageButton()
            btnCancel = ctl
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "btnCancel"
            ctl.ImageUrl = ""
            ctl.AlternateText = ""
            ' None of the buttons run validators when clicked.
            ctl.CausesValidation = False
            ctl.OnClientClick = ""
            Return ctl
        End Function

        Private Function BuildNewButton() As System.Web.UI.WebControls.ImageButton
            Dim ctl As New System.Web.UI.WebControls.ImageButton()
            btnNew = ctl
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "btnNew"
            ctl.ImageUrl = ""
            ctl.AlternateText = ""
            ctl.CausesValidation = False
            ' Only New and OK get server Click handlers; btnCancel has none.
            AddHandler ctl.Click, AddressOf btnNew_Click
            Return ctl
        End Function

        Private Function BuildOKButton() As System.Web.UI.WebControls.ImageButton
            Dim ctl As New System.Web.UI.WebControls.ImageButton()
            btnOK = ctl
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "btnOK"
            ctl.ImageUrl = ""
            ctl.AlternateText = ""
            ctl.CausesValidation = False
            AddHandler ctl.Click, AddressOf btnOK_Click
            Return ctl
        End Function

        ''' <summary>
        ''' The order of the AddParsedSubObject calls sets the render order. The script manager
        ''' comes first because the Telerik controls after it depend on it.
        ''' </summary>
        Private Function BuildForm() As System.Web.UI.HtmlControls.HtmlForm
            Dim frm As New System.Web.UI.HtmlControls.HtmlForm()
            form1 = frm
            frm.ID = "form1"
            Dim parser As System.Web.UI.IParserAccessor = frm
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            parser.AddParsedSubObject(BuildScriptManager())
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            parser.AddParsedSubObject(BuildCombo())
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            parser.AddParsedSubObject(BuildCancelButton())
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            parser.AddParsedSubObject(BuildNewButton())
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            parser.AddParsedSubObject(BuildOKButton())
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            Return frm
        End Function

    End Class

End Namespace
