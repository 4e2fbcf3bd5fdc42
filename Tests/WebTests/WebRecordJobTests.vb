Imports System.Net
Imports System.Text.RegularExpressions
Imports GARRATO.GarroNex.BLL

' The jobs of the main web app that work on seeded records, each from a fresh browser.
<Collection("Web")>
Public Class WebRecordJobTests
    Private ReadOnly app As WebApp

    Public Sub New(app As WebApp)
        Me.app = app
    End Sub

    Private Function NewClient(name As String) As Client
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = name
        Return CType(c.Save(), Client)
    End Function

    Private Function NewAttachedFile(w As WikiPage, name As String, text As String) As AyaFile
        Dim f As AyaFile = AyaFile.NewItem()
        f.RootObjectID = w.ID
        f.RootObjectType = RootObjectTypes.WikiPage
        f.Name = name
        f.SetContent(System.Text.Encoding.UTF8.GetBytes(text))
        Return CType(f.Save(), AyaFile)
    End Function

    <Fact>
    Public Sub WorkorderNew_FindsTheClient_AndOpensTheNewServiceWorkorder()
        Dim c = NewClient("Wonew Heating 3141")
        Dim b = Browser.Admin()
        Dim r = b.Get("workordernew.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        r = b.Send("workordernew.aspx", Browser.PostBack(r.Body, "edSearch", "Wonew Heating 3141", "btnSearch.x", "2", "btnSearch.y", "2"))
        Dim item As String = Regex.Match(r.Body, "<option value=""([^""]*)""[^>]*>\s*Wonew Heating 3141").Groups(1).Value
        Assert.NotEqual("", item)
        r = b.Send("workordernew.aspx", Browser.PostBack(r.Body, "edSearch", "Wonew Heating 3141", "cbClient", item, "btnOK.x", "2", "btnOK.y", "2"))
        Assert.Equal(HttpStatusCode.Found, r.Status)
        Assert.Matches("/workorder\.aspx\?id=[0-9a-f-]{36}$", r.Location)
        ' the work order page it opens names its master page by a hidden string, like workorderedit.aspx
        r = b.Get(r.Location.Substring(r.Location.IndexOf("workorder.aspx")))
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("The file &#39;/[52694]&#39; does not exist.", r.Body)
    End Sub

    <Fact>
    Public Sub PartInventory_ShowsAPartWithoutStock_ByItsName()
        app.UseAdmin()
        Dim p As Part = Part.NewItem()
        p.PartNumber = "PN-8086"
        p.Name = "Gasket 8086"
        p = CType(p.Save(), Part)
        Dim r = Browser.Admin().Get("partinventoryview.aspx?id=" & p.ID.ToString())
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("<h1>PartStockView</h1><table border = ""0"">Gasket 8086<tr>", r.Body)
    End Sub

    <Fact>
    Public Sub Rates_ShowsEachRate()
        app.UseAdmin()
        Dim rates As Rates = Rates.GetItems(False)
        Dim rt As Rate = rates.Add()
        rt.Name = "Shop labour 1618"
        rt.Charge = 85.5D
        rates = CType(rates.Save(), Rates)
        Dim r = Browser.Admin().Get("rates.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Shop labour 1618", r.Body)
        Assert.Contains("85.50", r.Body)
    End Sub

    ' a rate of the other type than service (an item rate) is shown with the item type's label (the
    ' test database holds no locale texts, so the page shows the label's key)
    <Fact>
    Public Sub Rates_ItemRate_ShowsTheItemTypeLabel()
        app.UseAdmin()
        Dim rates As Rates = Rates.GetItems(False)
        Dim rt As Rate = rates.Add()
        rt.Name = "Mileage 1619"
        rt.RateType = RateTypes.Travel
        rates.Save()
        Dim r = Browser.Admin().Get("rates.aspx")
        Dim section As String = Regex.Match(r.Body, "Mileage 1619<.*?</table>", RegexOptions.Singleline).Value
        Assert.Contains("<td>Rate.RateType.Item<tr>", section)
    End Sub

    ' a rate's name and account number are shown as text, not taken as markup
    <Fact>
    Public Sub Rates_NameAndAccountNumberWithMarkup_ShownAsText()
        app.UseAdmin()
        Dim rates As Rates = Rates.GetItems(False)
        Dim rt As Rate = rates.Add()
        rt.Name = "Labour <b>1620</b>"
        rt.AccountNumber = "Acct <i>1620</i>"
        rates.Save()
        Dim r = Browser.Admin().Get("rates.aspx")
        Assert.Contains("Labour &lt;b&gt;1620&lt;/b&gt;", r.Body)
        Assert.Contains("Acct &lt;i&gt;1620&lt;/i&gt;", r.Body)
        Assert.DoesNotContain("<b>1620</b>", r.Body)
        Assert.DoesNotContain("<i>1620</i>", r.Body)
    End Sub

    <Fact>
    Public Sub Help_ShowsVersionAndSupportInfo()
        Dim r = Browser.Admin().Get("help.aspx?topic=Client")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("&nbsp;Version ", r.Body)
        Assert.Contains("Runtime: ", r.Body)
    End Sub

    <Fact>
    Public Sub Signature_IsDrawnFromItsCode()
        Dim r = Browser.Admin().Get("sign.aspx?id=" & Uri.EscapeDataString("{width=300height=100captured=2026:1:2:3:4:5}X10,10 20,20 30,25"))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Equal("image/png", r.ContentType)
        Assert.Equal("PNG", r.Body.Substring(1, 3))
    End Sub

    ' the client's wiki page, its embedded image and its attached file, through the links the page shows
    <Fact>
    Public Sub Wiki_ShowsThePage_ItsImageAndAttachedFile()
        Dim c = NewClient("Wiki Owner 2718")
        Dim w As WikiPage = WikiPage.GetItem(New TypeAndID(RootObjectTypes.Client, c.ID))
        Dim img As AyaFile = AyaFile.NewItem()
        img.RootObjectID = w.ID
        img.RootObjectType = RootObjectTypes.WikiPage
        img.FileType = AyaFileType.EmbeddedWikiImage
        img.Name = "dot.png"
        Using bmp As New System.Drawing.Bitmap(2, 2), ms As New MemoryStream()
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            img.SetContent(ms.ToArray())
        End Using
        img = CType(img.Save(), AyaFile)
        NewAttachedFile(w, "notes2718.txt", "attached 2718")
        w.SetContent("Wiki text 2718 [AyaImage:" & img.ID.ToString() & "]")
        w.Save()

        Dim b = Browser.Admin()
        Dim r = b.Get("wiki.aspx" & TypeAndID.ToAyaURLQueryParameter(RootObjectTypes.Client, c.ID))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Wiki text 2718", r.Body)
        Dim image = b.Get(Regex.Match(r.Body, "<img src=""(AyaImage\.ashx\?id=[^""]+)""").Groups(1).Value)
        Assert.Equal("image/png", image.ContentType)
        Dim file = b.Get(System.Net.WebUtility.HtmlDecode(Regex.Match(r.Body, "<a href=""(AyaFileHandler\.ashx\?id=[^""]+)"">notes2718\.txt").Groups(1).Value))
        Assert.Equal(HttpStatusCode.OK, file.Status)
        Assert.Equal("attached 2718", file.Body)
    End Sub

    ' a file or image link whose id is no Guid finds no file
    <Fact>
    Public Sub FileAndImageLinks_MalformedId_AreNotFound()
        Dim b = Browser.Admin()
        Assert.Equal(HttpStatusCode.NotFound, b.Get("AyaFileHandler.ashx?id=notes2718").Status)
        Assert.Equal(HttpStatusCode.NotFound, b.Get("AyaImage.ashx?id=dot2718").Status)
    End Sub

    ' the wiki page's delete link of an attached file, followed with no referring page, deletes the file and sends the browser on
    <Fact>
    Public Sub AttachedFile_WikiDeleteLinkWithoutReferrer_DeletesTheFile()
        Dim c = NewClient("Delete Owner 6021")
        Dim w As WikiPage = WikiPage.GetItem(New TypeAndID(RootObjectTypes.Client, c.ID))
        Dim f As AyaFile = NewAttachedFile(w, "old6021.txt", "old 6021")
        Dim b = Browser.Admin()
        Dim page = b.Get("wiki.aspx" & TypeAndID.ToAyaURLQueryParameter(RootObjectTypes.Client, c.ID))
        Dim r = b.Get(System.Net.WebUtility.HtmlDecode(Regex.Match(page.Body, "<a href=""(AyaFileHandler\.ashx\?id=" & f.ID.ToString() & "&[^""]+)"" onClick").Groups(1).Value))
        Assert.Equal(HttpStatusCode.Found, r.Status)
        app.UseAdmin()
        Assert.Empty(AyaFileList.GetList(w.ID))
    End Sub

    ' the meter readings page's report menu opens the report viewer over the unit's readings
    <Fact>
    Public Sub ReportView_FromTheReportMenu_ShowsTheReadings()
        app.UseAdmin()
        Dim c = NewClient("Owner of RV-1729")
        Dim u As Unit = Unit.NewItem()
        u.Serial = "RV-1729"
        u.ClientID = c.ID
        u = CType(u.Save(), Unit)
        Dim m As UnitMeterReading = UnitMeterReading.NewItem()
        m.UnitID = u.ID
        m.Meter = 8642
        m.Description = "Oil check 1729"
        m.MeterDate = DateTime.Now
        m.Save()
        NewReport("Readings report 1729", UnitMeterReadingList.ReportKey, "LT_UnitMeterReading_Label_Description")
        Dim r = ReportFromMenu(Browser.Admin(), "UnitMeterReadings.aspx?id=" & u.ID.ToString(), "Readings report 1729")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Oil check 1729", r.Body)
    End Sub

    ' a report of the given key whose layout shows one field of its data
    Friend Shared Function NewReport(name As String, key As String, field As String, Optional member As String = Nothing) As Report
        Dim layout As New DevExpress.XtraReports.UI.XtraReport()
        Dim band As New DevExpress.XtraReports.UI.DetailBand()
        If member Is Nothing Then
            layout.Bands.Add(band)
        Else
            ' the data set of a detailed report has several tables: a detail report band shows the member's rows
            Dim detail As New DevExpress.XtraReports.UI.DetailReportBand() With {.DataMember = member}
            layout.Bands.Add(detail)
            detail.Bands.Add(band)
        End If
        band.Controls.Add(New DevExpress.XtraReports.UI.XRLabel() With {.DataField = field})
        Dim rpt As Report = Report.NewItem()
        rpt.Name = name
        rpt.ReportKey = key
        Using ms As New MemoryStream()
            layout.SaveLayout(ms)
            ms.Position = 0
            rpt.SetReportContent(ms)
        End Using
        Return CType(rpt.Save(), Report)
    End Function

    ' picks the named report in the page's report menu and opens the report viewer the page sends the browser to
    Private Shared Function ReportFromMenu(b As Browser, page As String, report As String) As Browser.Reply
        Dim r = b.Get(page)
        Dim item As Match = Regex.Match(r.Body, "__doPostBack\(&#39;([^&]+)&#39;,&#39;([0-9:]+)&#39;\)"">" & report)
        Assert.True(item.Success, report)
        r = b.Send(page, Browser.PostBack(r.Body, "__EVENTTARGET", item.Groups(1).Value, "__EVENTARGUMENT", item.Groups(2).Value))
        Dim viewer As String = Regex.Match(r.Body, "window\.open\(""/([^""]*ReportView\.aspx[^""]*)""").Groups(1).Value
        Assert.Contains("ReportDataSetKey=", viewer)
        Return b.Get(viewer)
    End Function

    ' a main list's report menu (filled with the report code values) opens the viewer over the list
    <Fact>
    Public Sub MainGrid_ReportMenu_ShowsTheListInTheReport()
        NewClient("Listed Client 4242")
        NewReport("Client list report 4242", ClientList.ReportKey, "LT_O_Client")
        Dim r = ReportFromMenu(Browser.Admin(), "maingrid.aspx?l=ClientList", "Client list report 4242")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Listed Client 4242", r.Body)
    End Sub

    ' the service bank page's report menu (under the report right, with the report code values) opens
    ' the viewer over the bank's entries (none here: the compiled page's grid columns are blank, so an
    ' entry's row would stop the page's binding)
    <Fact>
    Public Sub ServiceBank_ReportMenu_OpensTheReport()
        Dim c = NewClient("Banked Client 5757")
        NewReport("Bank report 5757", ServiceBankList.ReportKey, "LT_ServiceBank_Label_Description")
        Dim r = ReportFromMenu(Browser.Admin(), "servicebankedit.aspx?FKtype=" & CInt(RootObjectTypes.Client).ToString() & "&FKID=" & c.ID.ToString(), "Bank report 5757")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Bank report 5757", r.Body)
        Assert.Contains("<h2>ServiceBankList</h2>", r.Body)
    End Sub

    ' the dashboard links each record to the page the app serves for it: a scheduled work order item
    ' to its work order (whose page stops at its hidden master page name), a service request to its page
    <Fact>
    Public Sub Dashboard_RecordLinks_ReachTheRecordsPages()
        Dim c = NewClient("Dashboard Client 6565")
        Dim wo As Workorder = Workorder.NewItem(WorkorderTypes.Service)
        wo.ClientID = c.ID
        Dim su As WorkorderItemScheduledUser = wo.WorkorderItems(0).ScheduledUsers.Add(wo.WorkorderItems(0))
        su.StartDate = DateTime.Now.AddDays(-1)
        su.StopDate = DateTime.Now.AddDays(-1).AddHours(1)
        wo = CType(wo.Save(), Workorder)
        Dim csr As ClientServiceRequest = ClientServiceRequest.NewItem(c.ID)
        csr.Title = "Dashboard request 6565"
        csr = CType(csr.Save(), ClientServiceRequest)
        Dim b = Browser.Admin()
        Dim body = b.Get("dashboard.aspx").Body
        Dim links = Regex.Matches(body, "<a  href=""([^""]+)"" target=_blank >").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Contains("workorderedit.aspx?id=" & wo.ID.ToString(), links)
        Assert.Contains("ClientServiceRequestEdit.aspx?id=" & csr.ID.ToString(), links)
        For Each link In links
            Dim r = b.Get(link)
            If link.StartsWith("workorderedit.aspx") Then
                Assert.Contains("The file &#39;/[52694]&#39; does not exist.", r.Body)
            Else
                Assert.True(r.Status = HttpStatusCode.OK, link & ": " & r.Status.ToString())
            End If
        Next
        Assert.Contains("Dashboard request 6565", b.Get("ClientServiceRequestEdit.aspx?id=" & csr.ID.ToString()).Body)
    End Sub

    ' the dashboard's new work order button opens the new work order page
    <Fact>
    Public Sub Dashboard_NewWorkorder_OpensTheNewWorkorderPage()
        Dim b = Browser.Admin()
        Dim r = b.Get("dashboard.aspx")
        Dim button As String = Regex.Match(r.Body, "<input type=""submit"" name=""([^""]+)""").Groups(1).Value
        r = b.Send("dashboard.aspx", Browser.PostBack(r.Body, button, ""))
        Dim page As String = Regex.Match(r.Body, "window\.open\('([^']+)'").Groups(1).Value
        Assert.Equal("workordernew.aspx", page)
        r = b.Get(page)
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("name=""edSearch""", r.Body)
    End Sub

    ' the service request list colours each row's priority cell by its priority (the list marks the
    ' column as a fixed colour, with no colour column of its own)
    <Fact>
    Public Sub MainGrid_ServiceRequestList_ShowsTheRequest_PriorityColoured()
        Dim c = NewClient("Request Client 4242")
        Dim csr As ClientServiceRequest = ClientServiceRequest.NewItem(c.ID)
        csr.Title = "Urgent request 4242"
        csr.Priority = ClientServiceRequestPriority.Emergency
        csr.Save()
        Dim r = Browser.Admin().Get("maingrid.aspx?l=ClientServiceRequestList")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Urgent request 4242", r.Body)
        Assert.Matches("background-color:Red;[^>]*>\s*Emergency", r.Body)
    End Sub

    ' the follow-up selector's OK opens the follow-up chosen in its list, not the first one
    <Fact>
    Public Sub FollowUp_OK_OpensTheChosenFollowUp()
        Dim c = NewClient("Follow-up Client 3131")
        Dim ids As New List(Of Guid)
        For Each name In {"Call back 3131", "Visit 3131"}
            Dim m As ScheduleMarker = ScheduleMarker.NewItem()
            m.Name = name
            m.FollowID = c.ID
            m.FollowType = RootObjectTypes.Client
            m.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.User
            m.SourceID = User.CurrentThreadUserID
            m.StartDate = DateTime.Today.AddDays(1)
            m.StopDate = DateTime.Today.AddDays(2)
            ids.Add(CType(m.Save(), ScheduleMarker).ID)
        Next
        Dim b = Browser.Admin()
        Dim page As String = "followupselector.aspx?id=" & c.ID.ToString() & "&type=" & CInt(RootObjectTypes.Client).ToString()
        Dim r = b.Get(page)
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Dim combo As String = Regex.Match(r.Body, "<select name=""([^""]*cbScheduleMarkerID)""").Groups(1).Value
        Dim visit As String = Regex.Match(r.Body, "<option value=""([^""]*)"">\s*Visit 3131\s*</option>").Groups(1).Value
        Assert.NotEqual("", visit)
        r = b.Send(page, Browser.PostBack(r.Body, combo, visit, "btnOK.x", "2", "btnOK.y", "2"))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains(ids(1).ToString(), r.Body)
        Assert.DoesNotContain(ids(0).ToString(), r.Body)
    End Sub
End Class

' The jobs that a hidden string or a right the database never holds stops: each test asserts what the code does.
<Collection("Web")>
Public Class WebStoppedJobTests
    Private ReadOnly app As WebApp

    Public Sub New(app As WebApp)
        Me.app = app
    End Sub

    ' the client, head office, unit model and work order edit pages name their master page by a hidden
    ' string (A.M.A(52694)); its placeholder names no file, so the host refuses the page
    <Theory>
    <InlineData("clientedit.aspx")>
    <InlineData("headofficeedit.aspx")>
    <InlineData("unitmodeledit.aspx")>
    <InlineData("workorderedit.aspx")>
    Public Sub EditPage_MasterPageNamedByAHiddenString_IsNotFound(page As String)
        Dim r = Browser.Admin().Get(page)
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("The file &#39;/[52694]&#39; does not exist.", r.Body)
    End Sub

    ' the unit, loan item and schedule marker edit pages name a blank master page (their markup's strings
    ' are lost), so their content template is never built and the code meets controls that are not there
    <Theory>
    <InlineData("unitedit.aspx")>
    <InlineData("loanitemedit.aspx")>
    <InlineData("schedulemarkeredit.aspx")>
    Public Sub EditPage_WithABlankMasterPage_MeetsNoControls(page As String)
        Dim r = Browser.Admin().Get(page)
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("System.NullReferenceException", r.Body)
    End Sub

    ' a new follow-up of a record (the follow-up selector's New) opens the schedule marker page, which
    ' takes the unsaved marker from the cache under the key it reads (else it would fetch it from the
    ' database, which has none) and stops at its blank master page as above, at the follow-up's button
    <Fact>
    Public Sub FollowUp_New_OpensTheScheduleMarkerPage()
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = "Follow-up Client 3030"
        c = CType(c.Save(), Client)
        Dim b = Browser.Admin()
        Dim page As String = "followupselector.aspx?id=" & c.ID.ToString() & "&type=" & CInt(RootObjectTypes.Client).ToString()
        Dim r = b.Get(page)
        Assert.Equal(HttpStatusCode.OK, r.Status)
        r = b.Send(page, Browser.PostBack(r.Body, "btnNew.x", "2", "btnNew.y", "2"))
        Assert.Equal(HttpStatusCode.Found, r.Status)
        Assert.Matches("^/schedulemarkeredit\.aspx\?action=edit&id=[0-9a-f-]{36}$", r.Location)
        r = b.Get(r.Location.TrimStart("/"c))
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("System.NullReferenceException", r.Body)
        Assert.Contains("at ScheduleMarkerEdit.SetControlValues", r.Body)
    End Sub

    ' the pick list (business list) page looks its grid's colour columns up by names the compiled page
    ' holds as hidden strings, so it stops before it reads the list's locale key for its right
    <Fact>
    Public Sub BusinessList_ColourColumnsNamedByHiddenStrings_AreNotFound()
        Dim r = Browser.Admin().Get("BusinessList.aspx?mode=Priority")
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("Cannot find a column with UniqueName &#39;fontcolor&#39;", r.Body)
    End Sub

    ' the project and client notes pages check rights named by hidden strings, which no user holds
    <Theory>
    <InlineData("projectedit.aspx")>
    <InlineData("ClientNotesEdit.aspx")>
    Public Sub EditPage_RightNamedByAHiddenString_IsDenied(page As String)
        Assert.Equal(HttpStatusCode.Forbidden, Browser.Admin().Get(page).Status)
    End Sub

    ' the memo page reads the memo's id under a hidden query key (A.M.A(22856)), which no link carries
    <Fact>
    Public Sub MemoRead_IdUnderAHiddenQueryKey_IsNotFound()
        app.UseAdmin()
        Dim m As Memo = Memo.NewItem()
        m.ToID = User.CurrentThreadUserID
        m.Subject = "Memo 6174"
        m.Message = "text"
        m = CType(m.Save(), Memo)
        Dim r = Browser.Admin().Get("memoedit.aspx?id=" & m.ID.ToString())
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("System.NullReferenceException", r.Body)
    End Sub

    ' the composer opens the recipient chooser over the memo it composes; the chooser's grid names its
    ' columns by hidden strings, which match no column of the recipients' table
    <Fact>
    Public Sub MemoRecipients_ChooserColumnsNamedByHiddenStrings_AreNotFound()
        Dim b = Browser.Admin()
        Dim r = b.Get("memocomposer.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Dim chooser As String = Regex.Match(r.Body, "memosend\.aspx\?id=[0-9a-f-]{36}").Value
        Assert.NotEqual("", chooser)
        r = b.Get(chooser)
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("Cannot find column 41180.", r.Body)
    End Sub

    ' a client account: its work orders page passes the client work order right, then looks its menu
    ' items up by values the compiled page holds blank (as its service requests pages do); the printout
    ' its rows link to (the detailed report the administrator chose for the portal) fetches the detailed
    ' work order data and shows it in the report viewer
    <Fact>
    Public Sub ClientPortal_ClientAccount_MenusBlank_PrintoutShowsTheWorkorder()
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = "Portal Client 1123"
        c = CType(c.Save(), Client)
        Dim wo As Workorder = Workorder.NewItem(WorkorderTypes.Service)
        wo.ClientID = c.ID
        wo = CType(wo.Save(), Workorder)
        Dim g As SecurityGroup = SecurityGroup.NewItem()
        g.Name = "Portal group 1123"
        For Each right As UserRight In g.Rights
            If right.Right = "Object.ClientServiceRequest" OrElse right.Right = "Object.WorkorderService" OrElse right.Right = "Object.Report" Then right.SecurityLevel = SecurityLevelTypes.ReadWrite
        Next
        g = CType(g.Save(), SecurityGroup)
        Dim u As User = User.NewItem()
        u.FirstName = "Pat"
        u.LastName = "Portal"
        u.Initials = "PP"
        u.UserType = UserTypes.Client
        u.ClientID = c.ID
        u.MemberOfGroup = g.ID
        u.Login = "portal1123"
        u.Password = "pw1123"
        u.Save()
        Dim rpt = WebRecordJobTests.NewReport("Portal printout 1123", WorkorderServiceDetailedReportData.ReportKey, "LT_O_Client", "WorkorderHeader")
        Dim admin = Browser.Admin()
        Dim r = admin.Get("GlobalSet.aspx")
        admin.Send("GlobalSet.aspx", Browser.PostBack(r.Body, "cbrpts", rpt.ID.ToString(), "edCSRText", "", "btnSave", ""))

        Dim b As New Browser()
        Assert.True(b.SignIn("portal1123", "pw1123"))
        r = b.Get("clientworkorders.aspx")
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("at ClientWorkorders.Page_Load", r.Body)
        For Each page In {"ClientServiceRequests.aspx", "ClientClientServiceRequests.aspx"}
            r = b.Get(page)
            Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
            Assert.Contains("System.NullReferenceException", r.Body)
        Next
        r = b.Get("clientworkorderview.aspx?id=" & wo.ID.ToString())
        Assert.Equal(HttpStatusCode.Found, r.Status)
        Assert.StartsWith("/reportview.aspx?ReportId=" & rpt.ID.ToString(), r.Location)
        r = b.Get(r.Location.Substring(1))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Portal Client 1123", r.Body)
    End Sub
End Class
