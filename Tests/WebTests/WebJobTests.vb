Imports System.Net
Imports System.Text.RegularExpressions
Imports GARRATO.GarroNex.BLL

' One test per job of the main web app, each from a fresh browser against the hosted app.
<Collection("Web")>
Public Class WebJobTests
    Private ReadOnly app As WebApp

    Public Sub New(app As WebApp)
        Me.app = app
    End Sub

    <Fact>
    Public Sub Login_LicenceCheckRefusesTheForm_WrongPasswordRefused_PagesNeedLogin()
        Dim b As New Browser()
        ' the login page's subscription check (no licence) answers with its message and no form
        Dim r = b.Get("login.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("[36277]", r.Body)
        Assert.DoesNotContain("<form", r.Body)
        ' an anonymous user is sent to the login page from every page
        For Each page In {"dashboard.aspx", "nav.aspx", "maingrid.aspx?l=ClientList", "clientedit.aspx", "schedule.aspx", "memoedit.aspx"}
            r = b.Get(page)
            Assert.Equal(HttpStatusCode.Found, r.Status)
            Assert.Contains("login.aspx?ReturnUrl=", r.Location)
        Next
        ' behind the check: a wrong password is refused and pages still need login; the right one opens them
        Assert.False(b.SignIn("admin", "wrong"))
        Assert.Equal(HttpStatusCode.Found, b.Get("dashboard.aspx").Status)
        Assert.True(b.SignIn("admin", "admin"))
        Assert.Equal(HttpStatusCode.OK, b.Get("dashboard.aspx").Status)
    End Sub

    <Fact>
    Public Sub Navigation_ShowsTheMenuOfTheSignedInUser()
        Dim r = Browser.Admin().Get("nav.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("help.aspx?topic=", r.Body)
    End Sub

    ' each item's icon is the image path its caller names (Images/... or Images/nav/...), once
    <Fact>
    Public Sub Navigation_ItemIconsUseTheImagePathsAsNamed()
        Dim r = Browser.Admin().Get("nav.aspx")
        Assert.Contains("src=""/Images/tools.png""", r.Body)
        Assert.Contains("src=""/Images/nav/PartsSmall.png""", r.Body)
        Assert.DoesNotContain("Images/nav/Images/", r.Body)
    End Sub

    <Fact>
    Public Sub Dashboard_Shows()
        Dim r = Browser.Admin().Get("dashboard.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("<form", r.Body)
        Assert.Contains("__VIEWSTATE", r.Body)
    End Sub
    <Fact>
    Public Sub MainGrid_ClientList_ShowsTheClients_LimitChoicePostsBack()
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = "Gridtest Plumbing 4711"
        c = CType(c.Save(), Client)
        Dim b = Browser.Admin()
        Dim r = b.Get("maingrid.aspx?l=ClientList")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Gridtest Plumbing 4711", r.Body)
        ' the row limit and the filter choices of the tool bar
        Dim limit As String = Regex.Match(r.Body, "<select name=""([^""]*)""[^>]*__doPostBack").Groups(1).Value
        Assert.NotEqual("", limit)
        Assert.Contains("<option selected=""selected"" value=""100"">", r.Body)
        ' choosing another limit posts back and the list is shown again with that choice
        r = b.Send("maingrid.aspx?l=ClientList", Browser.PostBack(r.Body, "__EVENTTARGET", limit, limit, "25"))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("<option selected=""selected"" value=""25"">", r.Body)
        Assert.Contains("Gridtest Plumbing 4711", r.Body)
    End Sub

    ' a record's name in a link column is shown as text, not taken as markup
    <Fact>
    Public Sub MainGrid_LinkColumn_ShowsANameWithMarkupAsText()
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = "Bold & Co <b>4712</b>"
        c.Save()
        Dim r = Browser.Admin().Get("maingrid.aspx?l=ClientList")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains(">Bold &amp; Co &lt;b&gt;4712&lt;/b&gt;<", r.Body)
        Assert.DoesNotContain("<b>4712</b>", r.Body)
    End Sub

    <Fact>
    Public Sub MainGrid_EachRecordType_ShowsItsList()
        Dim b = Browser.Admin()
        For Each l In {"ClientList", "HeadOfficeList", "ProjectList", "UnitList", "UnitModelList", "LoanItemList", "WorkorderServiceList",
                       "WorkorderQuoteList", "WorkorderPMList", "PartList", "MemoList", "ScheduleMarkerList", "ClientServiceRequestList",
                       "UserList", "VendorList", "ContractList", "PurchaseOrderList", "PartWarehouseInventoryList"}
            Dim r = b.Get("maingrid.aspx?l=" & l)
            Assert.True(r.Status = HttpStatusCode.OK, l & ": " & r.Status.ToString())
            Assert.Contains("rgMasterTable", r.Body)
        Next
    End Sub

    <Fact>
    Public Sub TimeZoneOffset_SavesTheUsersOffset()
        Dim b = Browser.Admin()
        Dim r = b.Get("timezoneoffset.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("name=""edTimeZoneOffset""", r.Body)
        r = b.Send("timezoneoffset.aspx", Browser.PostBack(r.Body, "edTimeZoneOffset", "-5", "btnOK.x", "3", "btnOK.y", "3"))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        app.UseAdmin()
        Assert.Equal(-5D, User.GetItem(User.CurrentThreadUserID).TimeZoneOffset)
    End Sub

    <Fact>
    Public Sub GlobalSettings_Shows()
        Dim r = Browser.Admin().Get("GlobalSet.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("name=""btnSave""", r.Body)
        Assert.Contains("name=""ckWoWiki""", r.Body)
    End Sub

    <Fact>
    Public Sub MemoComposer_Shows()
        Dim r = Browser.Admin().Get("memocomposer.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("name=""edSubject""", r.Body)
    End Sub

    ' rule: the client portal's pages are for client and head-office accounts; staff are denied
    <Fact>
    Public Sub ClientPortal_DeniesStaffAccounts()
        Dim b = Browser.Admin()
        For Each page In {"clientworkorders.aspx", "ClientClientServiceRequests.aspx"}
            Assert.Equal(HttpStatusCode.Forbidden, b.Get(page).Status)
        Next
    End Sub
    ' rule: the schedule page's controls check their licence when the page builds them; there is no
    ' key, so the page is refused (WebScheduleTests in Tests/ show the views from behind that check)
    <Fact>
    Public Sub Schedule_RefusedByTheScheduleControlsLicenceCheck()
        Dim r = Browser.Admin().Get("schedule.aspx")
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("LicenseException", r.Body)
        Assert.Contains("Not Licensed", r.Body)
    End Sub
    Private Function NewUnit(serial As String) As Unit
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = "Owner of " & serial
        c = CType(c.Save(), Client)
        Dim u As Unit = Unit.NewItem()
        u.Serial = serial
        u.ClientID = c.ID
        Return CType(u.Save(), Unit)
    End Function

    <Fact>
    Public Sub MeterReadings_ShowsTheUnitsReadings()
        Dim u = NewUnit("MR-5150")
        Dim r = Browser.Admin().Get("UnitMeterReadings.aspx?id=" & u.ID.ToString())
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("MR-5150", r.Body)
        Assert.Contains("rgMasterTable", r.Body)
    End Sub

    ' a reading taken on a work order links to that work order's page (which stops at its master page
    ' name, README)
    <Fact>
    Public Sub MeterReadings_WorkorderLink_OpensTheWorkordersPage()
        Dim u = NewUnit("MR-6262")
        Dim wo As Workorder = Workorder.NewItem(WorkorderTypes.Service)
        wo.ClientID = u.ClientID
        wo = CType(wo.Save(), Workorder)
        Dim m As UnitMeterReading = UnitMeterReading.NewItem()
        m.UnitID = u.ID
        m.Meter = 6262
        m.MeterDate = DateTime.Now
        m.WorkorderItemID = wo.WorkorderItems(0).ID
        m.Save()
        Dim b = Browser.Admin()
        Dim r = b.Get("UnitMeterReadings.aspx?id=" & u.ID.ToString())
        Dim link As String = System.Text.RegularExpressions.Regex.Match(r.Body, "<a href=""/?([^""]*)"" target=""_blank""").Groups(1).Value
        Assert.Equal("workorder.aspx?id=" & wo.ID.ToString(), link)
        Assert.Contains("The file &#39;/[52694]&#39; does not exist.", b.Get(link).Body)
    End Sub

    <Fact>
    Public Sub ServiceBank_ShowsTheUnitsServiceBank()
        Dim u = NewUnit("SB-2112")
        Dim r = Browser.Admin().Get("servicebankedit.aspx?FKtype=" & CInt(RootObjectTypes.Unit).ToString() & "&FKID=" & u.ID.ToString())
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("rgMasterTable", r.Body)
    End Sub
End Class
