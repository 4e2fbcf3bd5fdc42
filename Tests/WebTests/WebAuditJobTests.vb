Imports System.Net
Imports System.Text.RegularExpressions
Imports GARRATO.GarroNex.BLL

' The jobs of the main web app that had no test yet, each driven over HTTP as a user would: where the
' job works the test checks its result, where it stops (licence, a hidden or blank name) it asserts where.
<Collection("Web")>
Public Class WebAuditJobTests
    Private ReadOnly app As WebApp

    Public Sub New(app As WebApp)
        Me.app = app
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

    ''' <summary>A portal account (client or head office) in a group holding the client service request right.</summary>
    Private Sub NewPortalUser(login As String, type As UserTypes, clientID As Guid, headOfficeID As Guid)
        app.UseAdmin()
        Dim g As SecurityGroup = SecurityGroup.NewItem()
        g.Name = "Group of " & login
        For Each right As UserRight In g.Rights
            If right.Right = "Object.ClientServiceRequest" Then right.SecurityLevel = SecurityLevelTypes.ReadWrite
        Next
        g = CType(g.Save(), SecurityGroup)
        Dim u As User = User.NewItem()
        u.FirstName = "Portal"
        u.LastName = login
        u.Initials = "PA"
        u.UserType = type
        If type = UserTypes.Client Then u.ClientID = clientID Else u.HeadOfficeID = headOfficeID
        u.MemberOfGroup = g.ID
        u.Login = login
        u.Password = "pw-" & login
        u.Save()
    End Sub

    ' the licence view: the login page answers with the subscription status of an unlicensed database
    ' (its opening, the "no subscription" message and its close, all hidden strings) and shows no form,
    ' also when the login form is posted
    <Fact>
    Public Sub LicenceView_LoginPageShowsTheUnlicensedStatus()
        Dim b As New Browser()
        Dim r = b.Get("login.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Equal("[36277][36186][36286]", r.Body.Trim())
        r = b.Send("login.aspx", "edUserName=admin&edPassword=admin&btnLogin.x=2&btnLogin.y=2")
        Assert.Equal("[36277][36186][36286]", r.Body.Trim())
        Assert.Equal(HttpStatusCode.Found, b.Get("dashboard.aspx").Status)
    End Sub

    ' a head-office account: the login handler would send it to its portal by hidden-string addresses
    ' (behind the licence check); signed in behind that check, staff pages deny it and its portal's
    ' work orders check the client work order right, which its group lacks
    <Fact>
    Public Sub HeadOfficeAccount_SignsIn_StaffPagesDenied_PortalWorkordersNeedTheWorkorderRight()
        app.UseAdmin()
        Dim h As HeadOffice = HeadOffice.NewItem()
        h.Name = "Head Office 3377"
        h = CType(h.Save(), HeadOffice)
        Dim c As Client = Client.NewItem()
        c.Name = "Branch 3377"
        c.HeadOfficeID = h.ID
        c.Save()
        NewPortalUser("ho3377", UserTypes.HeadOffice, Guid.Empty, h.ID)
        Dim b As New Browser()
        Assert.False(b.SignIn("ho3377", "wrong"))
        Assert.True(b.SignIn("ho3377", "pw-ho3377"))
        For Each page In {"help.aspx?topic=Client", "UnitMeterReadings.aspx?id=" & Guid.NewGuid().ToString(), "GlobalSet.aspx"}
            Assert.True(b.Get(page).Status = HttpStatusCode.Forbidden, page)
        Next
        Assert.Equal(HttpStatusCode.Forbidden, b.Get("clientworkorders.aspx").Status)
    End Sub

    ' the client portal's new service request: the form shows the client and the priorities; its menu's
    ' items (save, save and close, delete ...) carry values the compiled page holds blank, so neither a
    ' save nor the missing-title message comes: the form comes back and nothing is stored
    <Fact>
    Public Sub ClientPortal_NewServiceRequest_FormShows_MenuValuesBlank_NothingSaved()
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = "Portal Client 4455"
        c = CType(c.Save(), Client)
        NewPortalUser("cl4455", UserTypes.Client, c.ID, Guid.Empty)
        Dim b As New Browser()
        Assert.True(b.SignIn("cl4455", "pw-cl4455"))
        Dim page As String = "clientservicerequestedit.aspx?newClienrtid=" & c.ID.ToString()
        Dim r = b.Get(page)
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Portal Client 4455", r.Body)
        Assert.Contains("type=""radio""", r.Body)
        Dim menu As String = Regex.Match(r.Body, "<div id=""([^""]+)"" class=""RadMenu"">").Groups(1).Value
        Dim items = Regex.Matches(r.Body, "__doPostBack\(&#39;" & Regex.Escape(menu) & "&#39;,&#39;([0-9]+)&#39;\)"" ="""">")
        Assert.Equal(7, items.Count)
        For Each item As Match In items
            Dim p = b.Send(page, Browser.PostBack(r.Body, "__EVENTTARGET", menu, "__EVENTARGUMENT", item.Groups(1).Value))
            Assert.Equal(HttpStatusCode.OK, p.Status)
            Assert.Contains("Portal Client 4455", p.Body)
        Next
        app.UseAdmin()
        Assert.Equal(0, ClientServiceRequestList.GetListForClient(c.ID).Count)
    End Sub

    ' memo reply: the reply and forward items are on the memo's page, which reads the memo's id under a
    ' hidden query key; opened by the link the memo list builds (MemoEdit.aspx?id=) it stops before them
    <Fact>
    Public Sub MemoReply_MemoPageStopsAtItsHiddenIdKey_BeforeTheReplyMenu()
        app.UseAdmin()
        Dim m As Memo = Memo.NewItem()
        m.ToID = User.CurrentThreadUserID
        m.Subject = "Memo 9021"
        m.Message = "please reply"
        m = CType(m.Save(), Memo)
        Dim b = Browser.Admin()
        ' the memo list shows the subject (a bound column with the program's bare format "g")
        Assert.Contains("Memo 9021", b.Get("maingrid.aspx?l=MemoList").Body)
        Dim r = b.Get("MemoEdit.aspx?id=" & m.ID.ToString())
        Assert.Equal(HttpStatusCode.InternalServerError, r.Status)
        Assert.Contains("System.NullReferenceException", r.Body)
        Assert.Contains("MemoEdit.Page_Load", r.Body)
        app.UseAdmin()
        Assert.False(MemoFetcher.GetItem(m.ID, User.GetItem(User.CurrentThreadUserID).DefaultLanguage).Viewed)
    End Sub

    ''' <summary>Opens a column's filter menu on a main list (asked for through the ajax manager, whose id is a
    ''' hidden string's placeholder as the page renders it), chooses the item of that text, returns the grid.</summary>
    Private Shared Function ChooseColumnFilter(b As Browser, list As String, column As String, itemText As String) As String
        Dim page As String = "maingrid.aspx?l=" & list
        Dim r = b.Get(page)
        Assert.Contains("showfiltermenu(event,&#39;" & column & "&#39;)", r.Body)
        Dim manager As String = Regex.Match(r.Body, "window\.__rad\['([^']+)'\]=\{ajaxRequest:").Groups(1).Value
        Assert.NotEqual("", manager)
        r = b.Send(page, Browser.PostBack(r.Body, "__EVENTTARGET", manager, "__EVENTARGUMENT", "f:" & column))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Dim item As Match = Regex.Match(r.Body, "__doPostBack\(&#39;([^&]+)&#39;,&#39;([0-9]+)&#39;\)"">" & Regex.Escape(itemText) & "</a>")
        Assert.True(item.Success, itemText)
        r = b.Send(page, Browser.PostBack(r.Body, "__EVENTTARGET", item.Groups(1).Value, "__EVENTARGUMENT", item.Groups(2).Value))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Return Regex.Match(r.Body, "rgMasterTable.*?</table>", RegexOptions.Singleline).Value
    End Function

    ' the main grid's column filter: the column's filter menu lists the column's values; choosing one
    ' filters the list, also for a user who never stored a grid view
    <Fact>
    Public Sub MainGrid_ColumnFilter_ListsTheValues_ChoosingOneFiltersTheList()
        app.UseAdmin()
        For Each name In {"Filtered Client 6262", "Unfiltered Client 6263"}
            Dim c As Client = Client.NewItem()
            c.Name = name
            c.Save()
        Next
        Dim grid As String = ChooseColumnFilter(Browser.Admin(), "ClientList", "LT_O_Client", "Filtered Client 6262")
        Assert.Contains(">Filtered Client 6262<", grid)
        Assert.DoesNotContain("Unfiltered Client 6263", grid)
    End Sub

    ' the main grid's quick filters send the codes the filter helper knows: a number column's "> 0" and
    ' "= 0", a date column's "= today" find the rows they name
    <Fact>
    Public Sub MainGrid_QuickFilters_NumberAndDate_FindTheRowsTheyName()
        app.UseAdmin()
        For Each cost In {0D, 7.5D}
            Dim p As Part = Part.NewItem()
            p.PartNumber = "QF-" & cost.ToString()
            p.Name = "Quick " & cost.ToString() & " 7171"
            p.Cost = cost
            p.Save()
        Next
        Dim b = Browser.Admin()
        Dim grid As String = ChooseColumnFilter(b, "PartList", "LT_Part_Label_Cost", "&gt; 0")
        Assert.Contains("Quick 7.5 7171", grid)
        Assert.DoesNotContain("Quick 0 7171", grid)
        grid = ChooseColumnFilter(b, "PartList", "LT_Part_Label_Cost", "= 0")
        Assert.Contains("Quick 0 7171", grid)
        Assert.DoesNotContain("Quick 7.5 7171", grid)
        Dim c As Client = Client.NewItem()
        c.Name = "Quick date client 7272"
        c = CType(c.Save(), Client)
        Dim csr As ClientServiceRequest = ClientServiceRequest.NewItem(c.ID)
        csr.Title = "Quick date request 7272"
        csr.Status = ClientServiceRequestStatus.Closed ' off the dashboard, which shows the three oldest open requests
        csr.Save()
        grid = ChooseColumnFilter(b, "ClientServiceRequestList", "LT_Common_Label_Created", "= DateToday ")
        Assert.Contains("Quick date request 7272", grid)
    End Sub

    ' a listed date (shown to the second) finds the rows stored within that second
    <Fact>
    Public Sub MainGrid_ColumnFilter_AListedDateFindsItsRows()
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = "Listed date client 7373"
        c = CType(c.Save(), Client)
        Dim csr As ClientServiceRequest = ClientServiceRequest.NewItem(c.ID)
        csr.Title = "Listed date request 7373"
        csr.Status = ClientServiceRequestStatus.Closed
        csr.Save()
        Dim shown As String = ClientServiceRequestList.GetListForClient(c.ID)(0).LT_Common_Label_Created.ToString()
        Dim grid As String = ChooseColumnFilter(Browser.Admin(), "ClientServiceRequestList", "LT_Common_Label_Created", shown)
        Assert.Contains("Listed date request 7373", grid)
    End Sub

    ' memo compose: the composer keeps the typed subject and message, but its menu's one item (send)
    ' carries a value the compiled page holds blank, so no memo is sent
    <Fact>
    Public Sub MemoCompose_KeepsTheText_SendMenuValueBlank_NothingSent()
        Dim b = Browser.Admin()
        Dim r = b.Get("memocomposer.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Dim page As String = Regex.Match(r.Body, "action=""(memocomposer\.aspx[^""]*)""").Groups(1).Value.Replace("&amp;", "&")
        r = b.Send(page, Browser.PostBack(r.Body, "__EVENTTARGET", "mnu", "__EVENTARGUMENT", "0", "edSubject", "Compose 8118", "edMessage", "typed 8118"))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("value=""Compose 8118""", r.Body)
        Assert.Contains("typed 8118</textarea>", r.Body)
        app.UseAdmin()
        For Each m As MemoList.MemoListInfo In MemoList.GetList("")
            Assert.NotEqual("Compose 8118", m.LT_Memo_Label_Subject.Display)
        Next
    End Sub

    ' service bank save: the grid's command bar link that opens the insert form has a command name the
    ' compiled page holds blank, so a click opens no form and nothing is stored
    <Fact>
    Public Sub ServiceBankSave_InsertLinkCommandBlank_OpensNoForm()
        Dim u = NewUnit("SB-6060")
        Dim b = Browser.Admin()
        Dim page As String = "servicebankedit.aspx?FKtype=" & CInt(RootObjectTypes.Unit).ToString() & "&FKID=" & u.ID.ToString()
        Dim r = b.Get(page)
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Dim link As String = Regex.Match(r.Body, "__doPostBack\(&#39;([^&]*\$cmdTop\$[^&]*)&#39;,&#39;&#39;\)""></a>").Groups(1).Value
        Assert.NotEqual("", link)
        r = b.Send(page, Browser.PostBack(r.Body, "__EVENTTARGET", link, "__EVENTARGUMENT", ""))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("No records to display.", r.Body)
        Assert.DoesNotContain("type=""text""", r.Body)
        app.UseAdmin()
        Assert.Equal(0, ServiceBankList.GetList(RootObjectTypes.Unit, u.ID, "").Count)
    End Sub

    ' meter reading save: the command bar link carries the first commit's placeholder command
    ' (COMMAND_LINK_BUTTON_COMMAND) where the code waits for the insert command, so no form opens
    <Fact>
    Public Sub MeterReadingSave_InsertLinkCarriesAPlaceholderCommand_OpensNoForm()
        Dim u = NewUnit("MR-7070")
        Dim b = Browser.Admin()
        Dim page As String = "UnitMeterReadings.aspx?id=" & u.ID.ToString()
        Dim r = b.Get(page)
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("Grid$ctl00$cmdTop$COMMAND_LINK_BUTTON_ID", r.Body)
        r = b.Send(page, Browser.PostBack(r.Body, "__EVENTTARGET", "Grid$ctl00$cmdTop$COMMAND_LINK_BUTTON_ID", "__EVENTARGUMENT", ""))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("No records to display.", r.Body)
        Assert.DoesNotContain("type=""text""", r.Body)
        app.UseAdmin()
        Assert.Equal(0, UnitMeterReadingList.GetList(u.ID, "").Count)
    End Sub

    ' an image attached to a client's wiki page comes back whole through the page's file link
    <Fact>
    Public Sub AttachedImage_DownloadsThroughTheWikiPagesFileLink()
        app.UseAdmin()
        Dim c As Client = Client.NewItem()
        c.Name = "Image Owner 5533"
        c = CType(c.Save(), Client)
        Dim w As WikiPage = WikiPage.GetItem(New TypeAndID(RootObjectTypes.Client, c.ID))
        w.SetContent("Photos 5533")
        w = CType(w.Save(), WikiPage)
        Dim png As Byte()
        Using bmp As New System.Drawing.Bitmap(3, 3), ms As New MemoryStream()
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            png = ms.ToArray()
        End Using
        Dim f As AyaFile = AyaFile.NewItem()
        f.RootObjectID = w.ID
        f.RootObjectType = RootObjectTypes.WikiPage
        f.Name = "photo5533.png"
        f.SetContent(png)
        f.Save()

        Dim b = Browser.Admin()
        Dim r = b.Get("wiki.aspx" & TypeAndID.ToAyaURLQueryParameter(RootObjectTypes.Client, c.ID))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Dim link As String = System.Net.WebUtility.HtmlDecode(Regex.Match(r.Body, "<a href=""(AyaFileHandler\.ashx\?id=[^""]+)"">photo5533\.png").Groups(1).Value)
        Assert.NotEqual("", link)
        Dim w2 As HttpWebRequest = CType(WebRequest.Create(Browser.Url(link)), HttpWebRequest)
        w2.CookieContainer = b.Cookies
        Using resp = w2.GetResponse(), s = resp.GetResponseStream(), ms As New MemoryStream()
            s.CopyTo(ms)
            Assert.Equal(png, ms.ToArray())
            Assert.Contains("photo5533.png", resp.Headers("Content-Disposition"))
        End Using
    End Sub

    ' global settings: the client portal's settings are saved and shown again
    <Fact>
    Public Sub GlobalSettings_SavesThePortalSettings()
        Dim b = Browser.Admin()
        Dim r = b.Get("GlobalSet.aspx")
        Assert.Equal(HttpStatusCode.OK, r.Status)
        r = b.Send("GlobalSet.aspx", Browser.PostBack(r.Body, "cbrpts", Guid.Empty.ToString(), "edCSRText", "Call us 7788", "ckWoWiki", "on", "btnSave", ""))
        Assert.Equal(HttpStatusCode.OK, r.Status)
        Assert.Contains("UI.Label.Done", r.Body)
        r = Browser.Admin().Get("GlobalSet.aspx")
        Assert.Contains("Call us 7788</textarea>", r.Body)
        Assert.Contains("id=""ckWoWiki"" type=""checkbox"" name=""ckWoWiki"" checked=""checked""", r.Body)
    End Sub
End Class
