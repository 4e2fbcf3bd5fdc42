Imports System.ComponentModel
Imports System.Reflection
Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI

''' <summary>
''' Shared helpers of the web pages: localized text, current user and rights, combos, grids,
''' reports, popups, files and session values.
''' </summary>
Public Class Util

#Region "Constants"
    Public Const COL_ID As String = "ID"
    Public Const COL_NAME As String = "NAME"
    Public Const ID_PARAM As String = "id"
    Public Const MULTISELECTDELIMITER As String = ","
    ''' <summary>
    ''' ReportFillList stores each report item's value as this prefix, a comma and the report id,
    ''' for example "RPT,&lt;id&gt;". Pages split on the comma and take part 1 as the report id.
    ''' </summary>
    Public Const PREFIX_REPORTTYPE As String = "RPT"
    Public Const COLOR_PICKER_FALLBACK As Integer = -1
    Public Const SESSION_SCHEDULEMARKER As String = "ScheduleMarker"
    Public Const SCHEDULEMARKER_TOKEN As String = "Object.ScheduleMarker"
    Public Const AYAOBJECT_GZUSER As String = "GZUSER"
    Public Const AYAOBJECT_GZGROUP As String = "GZGROUP"
    Public Const AYAOBJECT_GZRESOURCE As String = "GZRESOURCE"
    Public Const AYAOBJECT_JOBPART As String = "JOBPART"
    Public Const BOZO_SCHEDULEMARKER_SOURCE_GLOBAL As String = "Global"
    Public Const BOZO_SCHEDULEMARKER_SOURCE_GZUSER As String = "User"
    Public Const BOZO_SCHEDULEMARKER_SOURCE_GZGROUP As String = "ScheduleableUserGroup"
    Public Const BOZO_SCHEDULEMARKER_SOURCE_GZRESOURCE As String = "DispatchZone"
    Public Const BOZO_SCHEDULEMARKER_SOURCE_JOBPART As String = "Regional"
    ''' <summary>
    ''' Values of toolbar items. SetDeletable searches the toolbar for DODELETE to hide the delete
    ''' item. DOSAVE and DOHISTORY carry the same text as AyConst.Save and AyConst.HistoryClick.
    ''' </summary>
    Public Const DOSAVE As String = "save"
    Public Const DOCLOSE As String = "close"
    Public Const DODELETE As String = "delete"
    Public Const DONEW As String = "new"
    Public Const DOREFRESH As String = "refresh"
    Public Const DOHISTORY As String = "recordhistory"

    ''' <summary>Values of the edit toolbar's items.</summary>
    Public Class AyConst
        Public Const Cancel As String = "cancel"
        Public Const Save As String = "save"
        Public Const SaveAndNew As String = "savenew"
        Public Const Delete As String = "delete"
        Public Const Duplicate As String = "duplicate"
        Public Const HistoryClick As String = "recordhistory"
    End Class

    Private Const SK_USER As String = "Util.CurrentUser"
    Private Const SK_GRIDLASTVIEWS As String = "Util.GridLastViews"
    Private Const CK_GLOBAL As String = "Util.GlobalSettings"
    ''' <summary>
    ''' Prefix only. LocaleTextTable appends the language, so each language gets its own cache
    ''' entry.
    ''' </summary>
    Private Const CK_LOCALETEXT As String = "Util.LocaleText."
    Private Const CK_INTEGRATION As String = "Util.IntegrationData"
    ''' <summary>The integration record under which the web app keeps its own settings.</summary>
    Private Shared ReadOnly WBIIntegrationID As New Guid("6f2a1c52-7d1e-4c1a-9b57-0c0a5e1b7a11")
#End Region

#Region "Version"
    ''' <summary>
    ''' The web assembly's version. SaveIntegrationData also writes it as AppVersion when it first
    ''' creates the integration record.
    ''' </summary>
    Public Shared ReadOnly Property Version() As String
        Get
            Return GetType(Util).Assembly.GetName().Version.ToString()
        End Get
    End Property

    Public Shared ReadOnly Property HotfixVersion() As Integer
        Get
            Return GetType(Util).Assembly.GetName().Version.Revision
        End Get
    End Property

    Public Shared ReadOnly Property FullSupportInfo() As String
        Get
            ' Html lines joined by <br/>: the web and business assembly versions, the runtime
            ' version and the OS version.
            Dim sb As New System.Text.StringBuilder
            sb.Append("Web: ").Append(Version).Append("<br/>")
            sb.Append("Business: ").Append(GetType(User).Assembly.GetName().Version.ToString()).Append("<br/>")
            sb.Append("Runtime: ").Append(Environment.Version.ToString()).Append("<br/>")
            sb.Append("OS: ").Append(Environment.OSVersion.ToString()).Append("<br/>")
            Return sb.ToString()
        End Get
    End Property

    Public Shared ReadOnly Property FullSettingsInfo() As String
        Get
            Dim sb As New System.Text.StringBuilder
            ' One html line for each appSettings entry, with key and value both html encoded.
            ' Every configured key is listed.
            For Each k As String In System.Configuration.ConfigurationManager.AppSettings.AllKeys
                sb.Append(HttpUtility.HtmlEncode(k)).Append(": ").Append(HttpUtility.HtmlEncode(System.Configuration.ConfigurationManager.AppSettings(k))).Append("<br/>")
            Next
            Return sb.ToString()
        End Get
    End Property
#End Region

#Region "User, settings and locale"
    Public Shared ReadOnly Property CurrentUserID() As Guid
        Get
            Return User.CurrentThreadUserID
        End Get
    End Property

    ''' <summary>The logged in user, read once per session.</summary>
    Public Shared ReadOnly Property CurrentUser() As User
        Get
            Dim ctx As HttpContext = HttpContext.Current
            Dim u As User = Nothing
            ' A cached user is taken from the session only when a session exists. With no context
            ' or session, the user is loaded from the store on every call.
            If ctx IsNot Nothing AndAlso ctx.Session IsNot Nothing Then u = TryCast(ctx.Session(SK_USER), User)
            ' The session copy is reused only while its ID matches the thread's user. If another
            ' login changes the thread user within the same session, the user is reloaded and the
            ' session entry replaced.
            If u Is Nothing OrElse u.ID <> CurrentUserID Then
                u = User.GetItem(CurrentUserID)
                If ctx IsNot Nothing AndAlso ctx.Session IsNot Nothing Then ctx.Session(SK_USER) = u
            End If
            Return u
        End Get
    End Property

    Public Shared ReadOnly Property GlobalSettings() As GARRATO.GarroNex.BLL.Global
        Get
            Dim c As System.Web.Caching.Cache = HttpRuntime.Cache
            Dim g As GARRATO.GarroNex.BLL.Global = TryCast(c(CK_GLOBAL), GARRATO.GarroNex.BLL.Global)
            If g Is Nothing Then
                g = GARRATO.GarroNex.BLL.Global.GetItem()
                ' Absolute five minute expiry, shared by all users. A change to the global
                ' settings shows here at most five minutes later.
                c.Insert(CK_GLOBAL, g, Nothing, DateTime.Now.AddMinutes(5), System.Web.Caching.Cache.NoSlidingExpiration)
            End If
            Return g
        End Get
    End Property

    ''' <summary>The localized text of the current user's language, loaded once per language.</summary>
    Public Shared ReadOnly Property LocaleTextTable() As LocalizedTextTable
        Get
            Dim lang As String = User.CurrentUserLanguage
            Dim key As String = CK_LOCALETEXT & lang
            Dim t As LocalizedTextTable = TryCast(HttpRuntime.Cache(key), LocalizedTextTable)
            If t Is Nothing Then
                t = LocalizedTextTable.Load(lang)
                ' Inserted with no expiry, so a language's text stays in the application cache
                ' until the runtime removes it.
                HttpRuntime.Cache.Insert(key, t)
            End If
            Return t
        End Get
    End Property

    Public Shared Function LocaleText(ByVal key As String) As String
        If String.IsNullOrEmpty(key) Then Return ""
        ' A leading "LT:" marker is stripped, so "LT:Client.Label.Name" and "Client.Label.Name"
        ' give the same text. Empty or Nothing keys give "".
        If key.StartsWith("LT:") Then key = key.Substring(3)
        Return LocaleTextTable.GetLocalizedText(key)
    End Function

    ''' <summary>Puts the user's culture (browser language) on the thread so numbers and currency format for the user.</summary>
    Public Shared Sub SetUserLocale()
        Dim ctx As HttpContext = HttpContext.Current
        If ctx Is Nothing OrElse ctx.Request.UserLanguages Is Nothing OrElse ctx.Request.UserLanguages.Length = 0 Then Return
        Try
            ' Takes the first Accept-Language entry and drops any quality part. For example,
            ' "de-DE;q=0.9" gives de-DE; a neutral "en" becomes a specific culture. A name the
            ' runtime cannot make a culture from raises ArgumentException, and the catch leaves
            ' the thread culture unchanged.
            Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture(ctx.Request.UserLanguages(0).Split(";"c)(0))
            Threading.Thread.CurrentThread.CurrentCulture = ci
            Threading.Thread.CurrentThread.CurrentUICulture = ci
        Catch ex As ArgumentException
        End Try
    End Sub

    ''' <summary>Replaces every "LT:key" text on the page's controls by its localized text.</summary>
    Public Shared Sub Localize(ByVal c As Control)
        ' ITextControl is tested first. A control matching several of these branches is localized
        ' by the first branch only, while the tooltip check below runs for every WebControl.
        If TypeOf c Is ITextControl Then
            Dim t As ITextControl = DirectCast(c, ITextControl)
            If t.Text IsNot Nothing AndAlso t.Text.StartsWith("LT:") Then t.Text = LocaleText(t.Text)
        ElseIf TypeOf c Is IButtonControl Then
            Dim b As IButtonControl = DirectCast(c, IButtonControl)
            If b.Text IsNot Nothing AndAlso b.Text.StartsWith("LT:") Then b.Text = LocaleText(b.Text)
        ElseIf TypeOf c Is HyperLink Then
            Dim h As HyperLink = DirectCast(c, HyperLink)
            If h.Text IsNot Nothing AndAlso h.Text.StartsWith("LT:") Then h.Text = LocaleText(h.Text)
        ElseIf TypeOf c Is RadMenu Then
            ' GetAllItems walks nested items too, so sub-menu texts and tooltips are localized as
            ' well.
            For Each i As RadMenuItem In DirectCast(c, RadMenu).GetAllItems()
                If i.Text IsNot Nothing AndAlso i.Text.StartsWith("LT:") Then i.Text = LocaleText(i.Text)
                If i.ToolTip IsNot Nothing AndAlso i.ToolTip.StartsWith("LT:") Then i.ToolTip = LocaleText(i.ToolTip)
            Next
        ElseIf TypeOf c Is RadGrid Then
            ' For a grid only the column headers change, through LocalizeGrid. The recursion below
            ' still visits the grid's child controls.
            LocalizeGrid(DirectCast(c, RadGrid))
        End If
        If TypeOf c Is WebControl Then
            Dim w As WebControl = DirectCast(c, WebControl)
            If w.ToolTip IsNot Nothing AndAlso w.ToolTip.StartsWith("LT:") Then w.ToolTip = LocaleText(w.ToolTip)
        End If
        If TypeOf c Is Page AndAlso DirectCast(c, Page).Title IsNot Nothing AndAlso DirectCast(c, Page).Title.StartsWith("LT:") Then
            DirectCast(c, Page).Title = LocaleText(DirectCast(c, Page).Title)
        End If
        ' Recursing through every child means a single Localize(Page) call covers the whole
        ' control tree, the master page's controls included.
        For Each child As Control In c.Controls
            Localize(child)
        Next
    End Sub

    Public Shared Sub LocalizeGrid(ByVal grid As RadGrid)
        ' Only columns of the master table view are localized. Detail tables keep their "LT:"
        ' headers.
        For Each col As GridColumn In grid.MasterTableView.Columns
            If col.HeaderText IsNot Nothing AndAlso col.HeaderText.StartsWith("LT:") Then col.HeaderText = LocaleText(col.HeaderText)
        Next
    End Sub

    ''' <summary>Refuses the request: the user lacks the right for the page.</summary>
    Public Shared Sub Denied(ByVal context As HttpContext)
        ' The response is cleared, so anything already buffered for the page is discarded before
        ' the 403 status and the localized, html encoded message.
        context.Response.Clear()
        context.Response.StatusCode = 403
        context.Response.Write(HttpUtility.HtmlEncode(LocaleText("Error.Security.NotAuthorizedToRetrieve")))
        ' Response.End stops the request by throwing ThreadAbortException. Code after Util.Denied
        ' in a Page_Load therefore does not run.
        context.Response.End()
    End Sub
#End Region

#Region "Page content, popups, windows"
    ''' <summary>Keeps the session alive while the page is open: the page pings itself before the session times out.</summary>
    Public Shared Sub SessionAddKeepAlive(ByVal page As Page)
        ' Pings one minute before the session timeout, with a one minute minimum. For example,
        ' Timeout 20 gives 19 × 60000 = 1,140,000 ms, and Timeout 1 gives max(1, 0) = 1 minute.
        Dim ms As Integer = Math.Max(1, page.Session.Timeout - 1) * 60000
        page.ClientScript.RegisterStartupScript(GetType(Util), "keepalive",
            "setInterval(function(){var x=new XMLHttpRequest();x.open('HEAD',location.href,true);x.send();}," & ms.ToString() & ");", True)
    End Sub

    ''' <summary>Adds the site's custom includes (web.config appSettings "CustomInclude", one url per line) to the page header.</summary>
    Public Shared Sub PageAddCustomContent(ByVal page As Page, Optional ByVal scriptsOnly As Boolean = False)
        Dim s As String = System.Configuration.ConfigurationManager.AppSettings("CustomInclude")
        If String.IsNullOrEmpty(s) OrElse page.Header Is Nothing Then Return
        ' Entries may be separated by CR, LF or ';', and empty entries are dropped.
        For Each url As String In s.Split(New Char() {ControlChars.Cr, ControlChars.Lf, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            url = url.Trim()
            ' Entries ending in .css (any case) become stylesheet links and are skipped when
            ' scriptsOnly is set. Every other entry is added as a script tag with an attribute
            ' encoded src.
            If url.EndsWith(".css", StringComparison.OrdinalIgnoreCase) Then
                If scriptsOnly Then Continue For
                Dim l As New HtmlLink()
                l.Href = url
                l.Attributes("rel") = "stylesheet"
                l.Attributes("type") = "text/css"
                page.Header.Controls.Add(l)
            Else
                page.Header.Controls.Add(New LiteralControl("<script type=""text/javascript"" src=""" & HttpUtility.HtmlAttributeEncode(url) & """></script>"))
            End If
        Next
    End Sub

    Private Shared Function JsString(ByVal s As String) As String
        ' Encodes the text as a quoted JavaScript string literal. Nothing becomes an empty string
        ' literal.
        Return HttpUtility.JavaScriptStringEncode(If(s, ""), True)
    End Function

    Public Shared Sub PopupAlert(ByVal page As Page, ByVal message As String, Optional ByVal title As String = "")
        Dim text As String = If(String.IsNullOrEmpty(title), message, title & vbLf & message)
        ' The title, when given, goes on a line above the message. The key ends in a new Guid, so
        ' every call registers its own script and repeated alerts all show.
        page.ClientScript.RegisterStartupScript(GetType(Util), "alert" & page.ClientScript.GetHashCode().ToString() & Guid.NewGuid().ToString("N"), "alert(" & JsString(text) & ");", True)
    End Sub

    Private Shared Sub OpenWindow(ByVal page As Page, ByVal url As String)
        ' ResolveUrl turns "~/" into the app's path before the window opens. The random key lets
        ' one page open several windows.
        page.ClientScript.RegisterStartupScript(GetType(Util), "open" & Guid.NewGuid().ToString("N"), "window.open(" & JsString(page.ResolveUrl(url)) & ");", True)
    End Sub

    ''' <summary>The edit page of an object type (e.g. ClientEdit.aspx?id=...).</summary>
    Public Shared Function EditUrl(ByVal objectType As Object, ByVal id As Guid) As String
        ' Built from the type's text. For example, RootObjectTypes.Client and an id give
        ' "~/ClientEdit.aspx?id=<id>".
        Return "~/" & objectType.ToString() & "Edit.aspx?" & ID_PARAM & "=" & id.ToString()
    End Function

    Public Shared Sub OpenEditWindow(ByVal page As Page, ByVal objectType As Object, ByVal id As Guid)
        OpenWindow(page, EditUrl(objectType, id))
    End Sub

    ''' <summary>Whether records of a type open in a page here; the type may be given as a list's
    ''' link column (LT_O_Client names a client).</summary>
    Public Shared Function ObjectCanOpenInWBI(ByVal objectType As Object) As Boolean
        If TypeOf objectType Is String Then
            Dim name As String = CStr(objectType)
            ' Keeps the text after the last "O_". For example, "LT_O_Client" gives "Client".
            ' Without "O_", LastIndexOf gives -1 and the first character is cut, so "Client"
            ' becomes "lient" and the method returns False.
            name = name.Substring(name.LastIndexOf("O_", StringComparison.Ordinal) + 2)
            ' IsDefined matches names exactly, including case. Unknown names return False instead
            ' of letting Parse throw.
            If Not [Enum].IsDefined(GetType(RootObjectTypes), name) Then Return False
            objectType = [Enum].Parse(GetType(RootObjectTypes), name)
        End If
        ' Numeric or enum types outside this list return False.
        Select Case CType(objectType, RootObjectTypes)
            Case RootObjectTypes.Client, RootObjectTypes.HeadOffice, RootObjectTypes.Unit, RootObjectTypes.UnitModel,
                 RootObjectTypes.Project, RootObjectTypes.LoanItem, RootObjectTypes.Workorder, RootObjectTypes.WorkorderService,
                 RootObjectTypes.WorkorderQuote, RootObjectTypes.WorkorderPreventiveMaintenance, RootObjectTypes.ScheduleMarker,
                 RootObjectTypes.ClientServiceRequest, RootObjectTypes.ServiceBank, RootObjectTypes.Memo
                Return True
        End Select
        Return False
    End Function

    Public Shared Sub OpenWikiPage(ByVal page As Page, ByVal tid As TypeAndID)
        OpenWindow(page, "~/wiki.aspx" & TypeAndID.ToAyaURLQueryParameter(tid.RootObjectType, tid.ID))
    End Sub

    ''' <summary>Adds the "wiki page" item of an object to a toolbar menu.</summary>
    Public Shared Sub WikiPageInsertMenuItem(ByVal menu As RadMenu, ByVal objectType As RootObjectTypes, ByVal id As Guid)
        Dim item As New RadMenuItem()
        item.Text = LocaleText("O.WikiPage")
        item.Value = "wiki"
        ' The link is relative without "~" and opens in a new window by itself, so the item works
        ' without a postback.
        item.NavigateUrl = "wiki.aspx" & TypeAndID.ToAyaURLQueryParameter(objectType, id)
        item.Target = "_blank"
        menu.Items.Add(item)
    End Sub

    ''' <summary>Opens a work order typed in by number; the type tells which kind of number it is.</summary>
    Public Shared Sub DirectOpenWO(ByVal page As Page, ByVal number As String, ByVal type As WorkorderTypes)
        Dim n As Integer
        ' Text that is not a whole number is ignored with no message. The parsed number is
        ' re-formatted, so " 0042 " is looked up as "42".
        If Not Integer.TryParse(If(number, "").Trim(), n) Then Return
        Dim id As Guid = Workorder.GetIDFromNumber(n.ToString(), type)
        ' Guid.Empty from the lookup means no such work order. The user gets the localized
        ' not-found alert instead of a window.
        If id = Guid.Empty Then
            PopupAlert(page, LocaleText("Error.Object.NotFound"))
        Else
            OpenEditWindow(page, RootObjectTypes.Workorder, id)
        End If
    End Sub

    Public Shared Sub SetReadOnly(ByVal c As Control)
        ' Text boxes become read only, so their text stays visible; the other input kinds below
        ' are disabled.
        If TypeOf c Is TextBox Then DirectCast(c, TextBox).ReadOnly = True
        ' IButtonControl covers buttons, link buttons and image buttons, so all of them are
        ' disabled. The date picker branch takes the same action.
        If TypeOf c Is CheckBox OrElse TypeOf c Is ListControl OrElse TypeOf c Is RadComboBox OrElse TypeOf c Is IButtonControl Then
            DirectCast(c, WebControl).Enabled = False
        ElseIf TypeOf c Is RadDatePicker OrElse TypeOf c Is RadDateTimePicker Then
            DirectCast(c, WebControl).Enabled = False
        End If
        ' Recursion makes a single call on a container cover every control inside it.
        For Each child As Control In c.Controls
            SetReadOnly(child)
        Next
    End Sub

    ''' <summary>Hides the delete item of the page's toolbar when the user may not delete the object type.</summary>
    Public Shared Sub SetDeletable(ByVal page As Page, ByVal objectType As RootObjectTypes)
        ' Only a right above 3 (Full) keeps the delete item visible.
        If AyaBizUtils.Right(objectType) > 3 Then Return
        ' Searches the master page when there is one, otherwise the page itself, for the control
        ' with ID "RadMenu1", the id of MasterEditPage's toolbar.
        Dim m As RadMenu = TryCast(FindControlRecursive(If(page.Master, CType(page, Control)), "RadMenu1"), RadMenu)
        If m Is Nothing Then Return
        Dim i As RadMenuItem = m.FindItemByValue(DODELETE)
        If i IsNot Nothing Then i.Visible = False
    End Sub

    Private Shared Function FindControlRecursive(ByVal root As Control, ByVal id As String) As Control
        ' Depth-first search that checks the root before its children. Returns the first control
        ' with a matching ID, or Nothing when none matches.
        If root.ID = id Then Return root
        For Each c As Control In root.Controls
            Dim f As Control = FindControlRecursive(c, id)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function
#End Region

#Region "Text"
    Public Shared Function RecordHistoryText(ByVal creator As Guid, ByVal modifier As Guid, ByVal created As Object, ByVal modified As Object) As String
        ' Four lines joined by LF. User names come from the "user" pick list, and DBNull dates
        ' become empty text through ObjectToString.
        Return LocaleText("Common.Label.Creator") & ": " & PickListFactory.GetItemName(creator, "user") & vbLf &
               LocaleText("Common.Label.Created") & ": " & ObjectToString(created) & vbLf &
               LocaleText("Common.Label.Modifier") & ": " & PickListFactory.GetItemName(modifier, "user") & vbLf &
               LocaleText("Common.Label.Modified") & ": " & ObjectToString(modified)
    End Function

    Public Shared Function ObjectToString(ByVal o As Object) As String
        ' Nothing and DBNull both give "", so database nulls can be shown directly.
        If o Is Nothing OrElse o Is DBNull.Value Then Return ""
        Return o.ToString()
    End Function

    ''' <summary>Text for html: encoded, line breaks kept.</summary>
    Public Shared Function StringWebify(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        ' Encodes first, so the added <br/> tags stay markup. CRLF is replaced before LF, so each
        ' CRLF gives one break, not two.
        Return HttpUtility.HtmlEncode(s).Replace(vbCrLf, "<br/>").Replace(vbLf, "<br/>")
    End Function

    ''' <summary>A web address as a link target (adds http:// when no scheme is given).</summary>
    Public Shared Function StringToHTTP(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        If s.Contains("://") Then Return s
        Return "http://" & s
    End Function

    ''' <summary>Text from a multi-line box with the browser's line ends made uniform.</summary>
    Public Shared Function ParseMultiLineText(ByVal s As String) As String
        If s Is Nothing Then Return ""
        ' First makes every CRLF a LF, then every LF a CRLF. For example, "a\r\nb\nc" becomes
        ' "a\r\nb\r\nc". A lone CR is left as it is.
        Return s.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
    End Function

    Public Shared Function ParseDecimal(ByVal s As Object) As Decimal
        Dim d As Decimal
        If s Is Nothing OrElse s Is DBNull.Value Then Return 0D
        If TypeOf s Is Decimal Then Return DirectCast(s, Decimal)
        ' NumberStyles.Any in the thread culture, which SetUserLocale sets. For example, "1.234,5"
        ' under de-DE gives 1234.5. Text that fails to parse leaves d at 0.
        Decimal.TryParse(s.ToString(), Globalization.NumberStyles.Any, Threading.Thread.CurrentThread.CurrentCulture, d)
        Return d
    End Function

    Public Shared Function ParseInt(ByVal s As Object) As Integer
        Dim i As Integer
        If s Is Nothing OrElse s Is DBNull.Value Then Return 0
        If TypeOf s Is Integer Then Return DirectCast(s, Integer)
        ' Any allows a decimal point, but a fraction that is not all zeros fails. "3.0" gives 3,
        ' while "3.5" or an overflowing value gives 0.
        Integer.TryParse(s.ToString(), Globalization.NumberStyles.Any, Threading.Thread.CurrentThread.CurrentCulture, i)
        Return i
    End Function

    Public Shared Function ParseLong(ByVal s As Object) As Long
        Dim l As Long
        If s Is Nothing OrElse s Is DBNull.Value Then Return 0
        ' Empty text, as from an empty meter box, gives 0. A Long passed in is not shortcut: it
        ' goes through ToString and back.
        Long.TryParse(s.ToString(), Globalization.NumberStyles.Any, Threading.Thread.CurrentThread.CurrentCulture, l)
        Return l
    End Function

    Public Shared Function ParseBool(ByVal s As Object) As Boolean
        If s Is Nothing OrElse s Is DBNull.Value Then Return False
        If TypeOf s Is Boolean Then Return DirectCast(s, Boolean)
        Dim t As String = s.ToString().Trim().ToLowerInvariant()
        ' The text is trimmed and lowercased, so " YES " is True. Any other text, such as "y", is
        ' False.
        Return t = "true" OrElse t = "on" OrElse t = "1" OrElse t = "yes"
    End Function

    Public Shared Function InvertColor(ByVal c As Drawing.Color) As Drawing.Color
        ' Alpha is kept. For example, ARGB (255,10,20,30) gives (255,245,235,225).
        Return Drawing.Color.FromArgb(c.A, 255 - c.R, 255 - c.G, 255 - c.B)
    End Function

    ''' <summary>The message of a database error for the page's error area.</summary>
    Public Shared Function ReportSQLError(ByVal ex As Exception) As String
        Dim e As Exception = ex
        Dim sb As New System.Text.StringBuilder
        ' Walks the whole InnerException chain, outermost first. Each message ends with CRLF, so
        ' the result has a trailing line break that SetErrors turns into <br />.
        While e IsNot Nothing
            sb.Append(e.Message).Append(vbCrLf)
            e = e.InnerException
        End While
        Return sb.ToString()
    End Function

    ''' <summary>Broken rules text with each "LT:key" part localized.</summary>
    Public Shared Function BrokenRuleCollectionLocalizer(ByVal errors As String) As String
        If String.IsNullOrEmpty(errors) Then Return ""
        ' Empty lines are dropped. A line is localized as a whole key only when it starts with
        ' "LT:". For example, "LT:Error.A\n\nplain" gives Error.A's text, then CRLF, then "plain".
        Dim lines As String() = errors.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = 0 To lines.Length - 1
            If lines(i).StartsWith("LT:") Then lines(i) = LocaleText(lines(i))
        Next
        Return String.Join(vbCrLf, lines)
    End Function

    ''' <summary>The broken rules of a work order and of its items (they are kept on the children).</summary>
    Public Shared Function WorkorderBrokenRuleFinder(ByVal wo As Workorder) As String
        ' Relies on the work order's BrokenRulesText to include the children's rules. Nothing here
        ' walks the items.
        Return BrokenRuleCollectionLocalizer(wo.BrokenRulesText)
    End Function
#End Region

#Region "Pick lists and combos"
    ''' <summary>Pick list key of a list name (BizType constants, list names given as text).</summary>
    Private Shared Function PickKey(ByVal listName As Object) As String
        Dim k As String = listName.ToString()
        ' Strips the "Qlst_" prefix and the "KindPlural" suffix before the name mapping. For
        ' example, "Qlst_ClientH" becomes "client" and "PartKindPlural" becomes "parts".
        If k.StartsWith("Qlst_") Then k = k.Substring(5)
        If k.EndsWith("KindPlural") Then k = k.Substring(0, k.Length - 10)
        If k = "ClientH" Then k = "client"
        If k = "Unit" Then k = "allunits"
        If k = "User" Then k = "user"
        If k = "Vendor" Then k = "vendor"
        If k = "ServiceRate" Then k = "woservicerates"
        If k = "TravelRate" Then k = "wotravelrates"
        If k = "Part" Then k = "parts"
        If k = "LoanItem" Then k = "availableloanitems"
        ' This match needs the exact lowercase text. Names matching no rule are only lowercased,
        ' as "Region" gives "region".
        If k = "schedulableusers" Then k = "techs"
        Return k.ToLowerInvariant()
    End Function

    ''' <summary>A pick list as a table (columns ID, NAME, ICON).</summary>
    Public Shared Function GetDataBiz(ByVal listName As Object, ByVal id As Guid, ByVal allowEmpty As Boolean, ByVal regionID As Guid, ByVal selected As Object, ByVal activeOnly As Boolean) As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add(DBName.ID, GetType(Guid))
        dt.Columns.Add(DBName.NAME, GetType(String))
        dt.Columns.Add(DBName.ICON, GetType(String))
        ' Only whether a region id was given is passed on, as the fourth flag; the region itself
        ' is not.
        Dim list As Dictionary(Of Guid, String) = PickListFactory.GetList("", PickKey(listName), allowEmpty, activeOnly, regionID <> Guid.Empty)
        For Each kv As KeyValuePair(Of Guid, String) In list
            ' The empty entry keeps its Guid.Empty key but gets blank name and icon, so a "none"
            ' row shows as blank.
            If kv.Key = Guid.Empty Then
                dt.Rows.Add(kv.Key, "", "")
            Else
                dt.Rows.Add(kv.Key, kv.Value, "")
            End If
        Next
        ' An id missing from the list, such as an inactive record already stored, is appended with
        ' its looked-up name so the current value still shows.
        If id <> Guid.Empty AndAlso Not list.ContainsKey(id) Then dt.Rows.Add(id, PickListFactory.GetItemName(id, PickKey(listName)), "")
        Return dt
    End Function

    Public Shared Function GetBizObjectName(ByVal listName As Object, ByVal id As Object) As String
        Return PickListFactory.GetItemName(ToGuid(id), PickKey(listName))
    End Function

    Private Shared Function ToGuid(ByVal o As Object) As Guid
        If o Is Nothing OrElse o Is DBNull.Value Then Return Guid.Empty
        If TypeOf o Is Guid Then Return DirectCast(o, Guid)
        Dim s As String = o.ToString()
        If s.Length = 0 Then Return Guid.Empty
        ' Other text goes to the Guid constructor, which throws FormatException when the text is
        ' not a Guid.
        Return New Guid(s)
    End Function

    ''' <summary>
    ''' Fills a combo with a pick list. Called as (list, combo, allowEmpty, itemsRequestedEventArgs,
    ''' regional) for combos filled on demand, or as (list, combo, allowEmpty, context id(s)...,
    ''' ids already in use, Nothing, activeOnly): the context ids narrow the list (client of the
    ''' units, contract of the rates, part and warehouse of the serial numbers) and the ids in use
    ''' stay in the list even when inactive.
    ''' </summary>
    Public Shared Sub ComboPopulateBizList(ByVal listName As Object, ByVal combo As RadComboBox, ByVal allowEmpty As Boolean, ByVal e As Object, ByVal ParamArray rest As Object())
        Dim searchText As String = ""
        Dim key As String = PickKey(listName)
        Dim flag As Boolean = False
        Dim inUse As IEnumerable(Of Guid) = Nothing
        ' Typed search text only applies to on-demand requests. Otherwise a non-empty context id
        ' is added to the key, for example "Unit" with a client id gives "clientunits:<clientId>".
        If TypeOf e Is RadComboBoxItemsRequestedEventArgs Then
            searchText = DirectCast(e, RadComboBoxItemsRequestedEventArgs).Text
        ElseIf e IsNot Nothing AndAlso Not (TypeOf e Is Guid AndAlso DirectCast(e, Guid) = Guid.Empty) Then
            If key = "allunits" Then key = "clientunits"
            key &= ":" & e.ToString()
        End If
        If rest IsNot Nothing Then
            For Each r As Object In rest
                ' In rest, a Boolean sets the flag, with the last one winning, and a Guid list
                ' gives the ids in use. Strings and Guids, Guid.Empty included, are added as
                ' further key parts in the order given.
                If TypeOf r Is Boolean Then
                    flag = DirectCast(r, Boolean)
                ElseIf TypeOf r Is IEnumerable(Of Guid) Then
                    inUse = DirectCast(r, IEnumerable(Of Guid))
                ElseIf r IsNot Nothing AndAlso (TypeOf r Is String OrElse TypeOf r Is Guid) Then
                    key &= ":" & r.ToString()
                End If
            Next
        End If
        combo.Items.Clear()
        ' The "EMPTY" list name leaves the combo cleared with no items.
        If listName.ToString() = "EMPTY" Then Return
        ' On-demand combos (items-requested args or e Nothing) always ask for active items only
        ' and use the flag as the regional switch. Otherwise the flag means active only and the
        ' regional switch is off. A Guid.Empty e counts as not on demand.
        Dim onDemand As Boolean = TypeOf e Is RadComboBoxItemsRequestedEventArgs OrElse e Is Nothing
        Dim list As Dictionary(Of Guid, String) = PickListFactory.GetList(searchText, key, allowEmpty, onDemand OrElse flag, onDemand AndAlso flag)
        For Each kv As KeyValuePair(Of Guid, String) In list
            ' Item values are the id text, so the blank empty entry reads back as Guid.Empty
            ' through ComboValue.
            combo.Items.Add(New RadComboBoxItem(If(kv.Key = Guid.Empty, "", kv.Value), kv.Key.ToString()))
        Next
        If inUse IsNot Nothing Then
            For Each id As Guid In inUse
                ' Ids in use but missing from the list are added with their names, so stored
                ' inactive values still show and stay selectable.
                If id <> Guid.Empty AndAlso Not list.ContainsKey(id) Then combo.Items.Add(New RadComboBoxItem(PickListFactory.GetItemName(id, key), id.ToString()))
            Next
        End If
    End Sub

    ''' <summary>Shows the current value of a combo filled on demand.</summary>
    Public Shared Sub ComboInitialize(ByVal combo As RadComboBox, ByVal listName As Object, ByVal id As Object)
        combo.Items.Clear()
        Dim g As Guid = ToGuid(id)
        ' Only the current item is added, so the combo shows its value without loading the whole
        ' list; the rest comes on demand.
        combo.Items.Add(New RadComboBoxItem(If(g = Guid.Empty, "", GetBizObjectName(listName, g)), g.ToString()))
        combo.SelectedIndex = 0
    End Sub

    Public Shared Sub ComboPopulateAndInitializeBizList(ByVal combo As RadComboBox, ByVal listName As Object, ByVal id As Guid, ByVal allowEmpty As Boolean)
        ' Nothing as e takes the on-demand path with empty search text, active only and not
        ' regional. The id is added afterwards if the list lacks it, so selecting it below cannot
        ' fail.
        ComboPopulateBizList(listName, combo, allowEmpty, Nothing, False)
        Dim item As RadComboBoxItem = combo.Items.FindItemByValue(id.ToString())
        If item Is Nothing Then
            item = New RadComboBoxItem(GetBizObjectName(listName, id), id.ToString())
            combo.Items.Add(item)
        End If
        combo.SelectedValue = id.ToString()
    End Sub

    ''' <summary>The selected id of a combo or drop down list (Guid.Empty when none).</summary>
    Public Shared Function ComboValue(ByVal combo As Control) As Guid
        Dim v As String
        ' Any control other than a RadComboBox or ListControl makes DirectCast throw
        ' InvalidCastException.
        If TypeOf combo Is RadComboBox Then v = DirectCast(combo, RadComboBox).SelectedValue Else v = DirectCast(combo, ListControl).SelectedValue
        If String.IsNullOrEmpty(v) Then Return Guid.Empty
        Try
            ' Text that is not a Guid gives Guid.Empty instead of an error.
            Return New Guid(v)
        Catch ex As FormatException
            Return Guid.Empty
        End Try
    End Function

    ''' <summary>The enumeration behind a non-business list name (NonBizType).</summary>
    Private Shared Function NonBizEnum(ByVal listName As String) As Type
        Select Case listName
            Case NonBizType.DayOfWeek : Return GetType(AyaDayOfWeek)
            Case NonBizType.UnitsOfTime : Return GetType(AyaUnitsOfTime)
            Case NonBizType.TaskCompletion : Return GetType(WorkorderItemTaskCompletionTypes)
            Case NonBizType.LoanItemRates : Return GetType(LoanItemRates)
            Case NonBizType.WorkorderQuoteStatus : Return GetType(WorkorderQuoteStatusTypes)
        End Select
        ' A list name outside these cases throws, with the name as the message.
        Throw New ArgumentException(listName)
    End Function

    Private Shared Function EnumText(ByVal t As Type, ByVal name As String) As String
        Dim f As FieldInfo = t.GetField(name)
        If f IsNot Nothing Then
            ' The Description attribute holds a locale key, and the first one found is localized.
            ' A member with no attribute shows its own name.
            For Each d As DescriptionAttribute In f.GetCustomAttributes(GetType(DescriptionAttribute), False)
                Return LocaleText(d.Description)
            Next
        End If
        Return name
    End Function

    Public Shared Function GetNonBizName(ByVal listName As String, ByVal value As Integer) As String
        Dim t As Type = NonBizEnum(listName)
        ' A value with no member makes Enum.GetName return Nothing, and GetField then throws.
        Return EnumText(t, [Enum].GetName(t, value))
    End Function

    Public Shared Sub ComboInitializeNonBiz(ByVal combo As Control, ByVal listName As String, ByVal value As Integer)
        Dim t As Type = NonBizEnum(listName)
        If TypeOf combo Is RadComboBox Then
            Dim rc As RadComboBox = DirectCast(combo, RadComboBox)
            rc.Items.Clear()
            For Each v As Object In [Enum].GetValues(t)
                ' Item text is the localized member text and item value the member's integer, so
                ' SelectedValue matches the stored number.
                rc.Items.Add(New RadComboBoxItem(EnumText(t, [Enum].GetName(t, v)), Convert.ToInt32(v).ToString()))
            Next
            rc.SelectedValue = value.ToString()
        Else
            Dim lc As ListControl = DirectCast(combo, ListControl)
            lc.Items.Clear()
            For Each v As Object In [Enum].GetValues(t)
                lc.Items.Add(New ListItem(EnumText(t, [Enum].GetName(t, v)), Convert.ToInt32(v).ToString()))
            Next
            lc.SelectedValue = value.ToString()
        End If
    End Sub
#End Region

#Region "Custom fields"
    Private Shared Function CustomFieldList(ByVal objectName As Object) As ObjectCustomFields
        Return ObjectCustomFields.GetItems(objectName.ToString())
    End Function

    ''' <summary>
    ''' With only the object name: whether it has a visible custom field. Otherwise adds a label
    ''' and an edit box for each visible custom field of the object to the place holder.
    ''' </summary>
    Public Shared Function ShowCustomFields(ByVal objectName As Object, Optional ByVal obj As Object = Nothing, Optional ByVal fields As Object = Nothing,
                                            Optional ByVal holder As PlaceHolder = Nothing, Optional ByVal isReadOnly As Boolean = False,
                                            Optional ByVal rowCssID As String = "", Optional ByVal textCssID As String = "") As Boolean
        Dim list As ObjectCustomFields = TryCast(fields, ObjectCustomFields)
        ' A list already loaded by the caller is reused, which avoids a second fetch when the same
        ' page asks twice.
        If list Is Nothing Then list = CustomFieldList(objectName)
        Dim any As Boolean = False
        For i As Integer = 0 To list.Count - 1
            Dim f As ObjectCustomField = list(i)
            If Not f.Visible Then Continue For
            any = True
            ' With no place holder the loop only notes that a visible field exists, so the call is
            ' just a test.
            If holder Is Nothing Then Continue For
            Dim lbl As New Label()
            ' The label key is the object name, ".Label." and the field name, for example
            ' "Client.Label.<field>".
            lbl.Text = LocaleText(objectName.ToString() & ".Label." & f.FieldName)
            lbl.CssClass = rowCssID
            Dim tb As New TextBox()
            ' The "cf" prefix is what GetCustomFields searches for to read the boxes back.
            ' Changing it breaks the round trip.
            tb.ID = "cf" & f.FieldName
            tb.CssClass = textCssID
            tb.ReadOnly = isReadOnly
            If obj IsNot Nothing Then
                ' The value is read from the object's property named like the field. A missing
                ' property leaves the box empty.
                Dim p As PropertyInfo = obj.GetType().GetProperty(f.FieldName)
                If p IsNot Nothing Then tb.Text = ObjectToString(p.GetValue(obj, Nothing))
            End If
            holder.Controls.Add(lbl)
            holder.Controls.Add(New LiteralControl("<br/>"))
            holder.Controls.Add(tb)
            holder.Controls.Add(New LiteralControl("<br/>"))
        Next
        Return any
    End Function

    ''' <summary>Copies the custom field edit boxes of the place holder back into the object.</summary>
    Public Shared Sub GetCustomFields(ByVal objectName As Object, ByVal obj As Object, ByVal holder As PlaceHolder)
        ' Only direct children of the holder are searched, matching how ShowCustomFields adds the
        ' boxes. The boxes must have been added again on this request for their posted text to be
        ' read.
        For Each c As Control In holder.Controls
            Dim tb As TextBox = TryCast(c, TextBox)
            If tb Is Nothing OrElse tb.ID Is Nothing OrElse Not tb.ID.StartsWith("cf") Then Continue For
            Dim p As PropertyInfo = obj.GetType().GetProperty(tb.ID.Substring(2))
            ' The text is written as a String. A property of another type makes SetValue throw
            ' ArgumentException.
            If p IsNot Nothing AndAlso p.CanWrite Then p.SetValue(obj, tb.Text, Nothing)
        Next
    End Sub
#End Region

#Region "Grids"
    ''' <summary>The edited values of a grid item (column name to value).</summary>
    Public Shared Function GridExtractValues(ByVal item As GridItem) As Hashtable
        Dim h As New Hashtable()
        ' Items that are not editable give an empty table.
        If TypeOf item Is GridEditableItem Then DirectCast(item, GridEditableItem).ExtractValues(h)
        Return h
    End Function

    ''' <summary>Stops the grid's insert or update when the edited object has broken rules and shows them.</summary>
    Public Shared Sub GridCheckForBrokenRule(ByVal obj As Object, ByVal e As GridCommandEventArgs)
        Dim p As PropertyInfo = obj.GetType().GetProperty("IsValid")
        ' An object without an IsValid property, or a valid one, lets the command go on.
        If p Is Nothing OrElse CBool(p.GetValue(obj, Nothing)) Then Return
        ' Cancelling stops the grid's insert or update, so the edit form stays open with the
        ' user's input.
        e.Canceled = True
        Dim t As PropertyInfo = obj.GetType().GetProperty("BrokenRulesText")
        If t IsNot Nothing Then PopupAlert(e.Item.OwnerTableView.Page, BrokenRuleCollectionLocalizer(CStr(t.GetValue(obj, Nothing))))
    End Sub

    ''' <summary>Editable grid defaults; the grid's key names the view state it keeps.</summary>
    Public Shared Sub GridInitEditable(ByVal key As Object, ByVal grid As RadGrid, ByVal objectName As Object)
        ' Sets the columns to fixed, turns on sorting and in-place editing, and localizes the
        ' headers. UnitMeterReadings calls it only on the first full request.
        grid.AutoGenerateColumns = False
        grid.AllowSorting = True
        grid.MasterTableView.EditMode = GridEditMode.InPlace
        LocalizeGrid(grid)
    End Sub

    Public Shared Sub GridSetNoDelete(ByVal grid As RadGrid)
        For Each col As GridColumn In grid.MasterTableView.Columns
            ' Only button columns whose command is delete are hidden. A delete offered through any
            ' other column type stays.
            If TypeOf col Is GridButtonColumn AndAlso DirectCast(col, GridButtonColumn).CommandName = RadGrid.DeleteCommandName Then col.Visible = False
        Next
    End Sub

    ''' <summary>Page size from the "rows" combo.</summary>
    Public Shared Sub GridSetLayout(ByVal cmbLimit As Object, ByVal grid As RadGrid)
        ' Takes the combo's selected value or the object's text. For example, "25" turns paging on
        ' at 25 rows; 0 or text that is not a number leaves paging unchanged.
        Dim n As Integer = ParseInt(If(TypeOf cmbLimit Is RadComboBox, DirectCast(cmbLimit, RadComboBox).SelectedValue, ObjectToString(cmbLimit)))
        If n > 0 Then
            grid.AllowPaging = True
            grid.PageSize = n
        End If
    End Sub

    ''' <summary>The grid layouts the user last viewed, read once per session.</summary>
    Public Shared ReadOnly Property gGridLastViews() As UIUserGridLastViews
        Get
            ' Needs a session. HttpContext.Current.Session is used without a check for Nothing.
            Dim s As SessionState.HttpSessionState = HttpContext.Current.Session
            Dim v As UIUserGridLastViews = TryCast(s(SK_GRIDLASTVIEWS), UIUserGridLastViews)
            If v Is Nothing Then
                v = UIUserGridLastViews.GetItems(CurrentUserID)
                s(SK_GRIDLASTVIEWS) = v
            End If
            Return v
        End Get
    End Property

    ''' <summary>
    ''' A list without a LocaleKey property makes GetProperty return Nothing, and the call then
    ''' throws NullReferenceException.
    ''' </summary>
    Public Shared Function GetBizObjectLocaleKey(ByVal list As Object) As String
        ' the editable collections hold their locale key (e.g. "Priority.Label.List") as an instance property
        Return ObjectToString(list.GetType().GetProperty("LocaleKey").GetValue(list, Nothing))
    End Function
#End Region

#Region "Reports and MRU"
    ''' <summary>Adds the reports of a list (summary and detailed keys) under a toolbar item; values are "report,id".</summary>
    Public Shared Sub ReportFillList(ByVal parent As RadMenuItem, ByVal summaryKey As String, ByVal detailedKey As String)
        ' Users who may not view reports get the whole report item hidden instead of an empty
        ' sub-menu.
        If Not GARRATO.GarroNex.BLL.Report.UserCanViewReports Then
            parent.Visible = False
            Return
        End If
        Dim pl As ReportPickList = ReportPickList.GetList(summaryKey, detailedKey, True)
        For k As Integer = 0 To pl.Count - 1
            Dim r As ReportPickList.ReportPickListInfo = pl(k)
            Dim item As New RadMenuItem(r.Name)
            ' The comma in the value also makes MasterEditPage treat a click on this item as a
            ' print message.
            item.Value = PREFIX_REPORTTYPE & "," & r.ID.ToString()
            parent.Items.Add(item)
        Next
    End Sub

    ''' <summary>Shows a report over the given data in the report viewer.</summary>
    Public Shared Sub Report(ByVal page As Page, ByVal reportID As String, ByVal reportKey As String, ByVal data As Object, Optional ByVal signWorkorderID As String = "")
        ' The data goes into the application cache under a random key with an absolute ten minute
        ' expiry. The viewer finds it through the key in the URL, so a report opened after that
        ' time finds no data.
        Dim key As String = "RDS" & Guid.NewGuid().ToString("N")
        HttpRuntime.Cache.Insert(key, data, Nothing, DateTime.Now.AddMinutes(10), System.Web.Caching.Cache.NoSlidingExpiration)
        OpenWindow(page, "~/ReportView.aspx?ReportId=" & HttpUtility.UrlEncode(reportID) & "&ReportDataSetKey=" & key & "&ReportKey=" & HttpUtility.UrlEncode(reportKey) &
                   If(String.IsNullOrEmpty(signWorkorderID), "", "&wonumber=" & signWorkorderID))
    End Sub

    ''' <summary>
    ''' The user's most recently used records under a toolbar item; each value is "MRU:" and the
    ''' record's TypeAndID text (the list page opens the record from it).
    ''' </summary>
    Public Shared Sub MRUFillList(ByVal parent As RadMenuItem)
        If parent Is Nothing Then Return
        ' Cleared first, so calling it again on a postback does not duplicate items.
        parent.Items.Clear()
        Dim rows As DataView = AyaBizUtils.MRU.MRU
        For Each r As DataRowView In rows
            Dim tid As New TypeAndID(CType(r("ObjectType"), RootObjectTypes), CType(r("ObjectID"), Guid))
            Dim i As New RadMenuItem(ObjectToString(r("Description")))
            ' The "MRU:" prefix tells the list page the item names a record, not a toolbar action.
            i.Value = "MRU:" & tid.ToString()
            parent.Items.Add(i)
        Next
    End Sub
#End Region

#Region "Integration data and files"
    ''' <summary>The web app's own settings, kept in its integration record.</summary>
    Public Shared ReadOnly Property IntegrationData() As WBIIntegrationData
        Get
            Dim d As WBIIntegrationData = TryCast(HttpRuntime.Cache(CK_INTEGRATION), WBIIntegrationData)
            If d Is Nothing Then
                d = New WBIIntegrationData()
                ' The record is looked up and later created under the fixed WBIIntegrationID.
                ' Without a record, or with no AIObject, the settings start empty.
                If Integration.IntegrationExists(WBIIntegrationID) Then
                    Dim i As Integration = Integration.GetItem(WBIIntegrationID)
                    If i.AIObject IsNot Nothing Then d.XMLData = i.AIObject.ToString()
                End If
                ' Cleared after loading, so the loaded XML does not count as a change to save.
                d.IsDirty = False
                ' Cached app-wide with no expiry. Every request shares this one object, and
                ' changes are seen by all users before they are saved.
                HttpRuntime.Cache.Insert(CK_INTEGRATION, d)
            End If
            Return d
        End Get
    End Property

    Public Shared Sub SaveIntegrationData()
        Dim d As WBIIntegrationData = IntegrationData
        ' Nothing is written unless a setting has changed since the last load or save.
        If Not d.IsDirty Then Return
        Dim i As Integration
        If Integration.IntegrationExists(WBIIntegrationID) Then
            i = Integration.GetItem(WBIIntegrationID)
        Else
            ' The first save creates the record with the fixed id, the name "WBI", the web version
            ' and Active set.
            i = Integration.NewItem(WBIIntegrationID)
            i.Name = "WBI"
            i.AppVersion = Version
            i.Active = True
        End If
        i.AIObject = d.XMLData
        ' The saved object returned by Save replaces the local one, and only then is the dirty
        ' flag cleared.
        i = CType(i.Save(), Integration)
        d.IsDirty = False
    End Sub

    Public Shared Sub WriteAyaFileToResponse(ByVal response As HttpResponse, ByVal id As Object)
        Dim f As AyaFile = AyaFile.GetItem(New Guid(id.ToString()))
        response.Clear()
        response.ContentType = "application/octet-stream"
        ' Sent as a download under the stored file name, quoted in the header.
        response.AddHeader("Content-Disposition", "attachment; filename=""" & f.Name & """")
        Dim data As Byte() = f.GetContent().ToArray()
        response.OutputStream.Write(data, 0, data.Length)
        ' Response.End stops the request, so no page markup follows the file bytes.
        response.End()
    End Sub

    Public Shared Sub WriteAyaImageToResponse(ByVal response As HttpResponse, ByVal id As Guid)
        Dim f As AyaFile = AyaFile.GetItem(id)
        response.Clear()
        ' The type comes from the file extension. For example, "logo.PNG" gives "image/png" and
        ' "photo.jpg" gives "image/jpg"; a name with no extension gives "image/".
        response.ContentType = "image/" & IO.Path.GetExtension(f.Name).TrimStart("."c).ToLowerInvariant()
        Dim data As Byte() = f.GetContent().ToArray()
        response.OutputStream.Write(data, 0, data.Length)
        response.End()
    End Sub

    Public Shared Sub DeleteAyaFile(ByVal response As HttpResponse, ByVal id As Object, ByVal returnUrl As String)
        AyaFile.DeleteItem(New Guid(id.ToString()))
        ' The file is deleted before the redirect, so the page at returnUrl no longer lists it.
        response.Redirect(returnUrl)
    End Sub
#End Region

End Class
