Imports GARRATO
Imports GARRATO.GarroNex

Public Class UnitModelEdit
    Inherits BaseEditPage


    Public mUnitModel As GarroNex.BLL.UnitModel
    Protected ReadOnly Property CurrentUnitModel() As GarroNex.BLL.UnitModel
        Get

            If (Not mUnitModel Is Nothing) Then
                Return mUnitModel
            End If
            Dim su As String = Request.QueryString("ID")
            Dim g As Guid = Guid.Empty
            If Not String.IsNullOrEmpty(su) Then
                Guid.TryParse(su, g)
            End If

            ' A cached record whose ID differs from the query string belongs to another record, so
            ' it is dropped and reloaded.
            mUnitModel = CType(Session(Me.SessionID), BLL.UnitModel)
            If Not mUnitModel Is Nothing AndAlso g <> Guid.Empty Then
                If mUnitModel.ID <> g Then
                    mUnitModel = Nothing
                End If
            End If
            If mUnitModel Is Nothing Then
                Try
                    If Not g = Guid.Empty Then
                        mUnitModel = BLL.UnitModel.GetItem(g)
                    Else
                        mUnitModel = BLL.UnitModel.NewItem()

                    End If
                    ' Keeping the object in session lets every postback edit and save the same
                    ' instance instead of refetching it.
                    Session(Me.SessionID) = mUnitModel
                Catch ex As System.Security.SecurityException
                    ' If access is refused, mUnitModel stays Nothing and the page is closed.
                    CloseMe()
                End Try
            End If

            Return mUnitModel
        End Get
    End Property

    Private hp As Boolean

    Protected Sub Page_Init()
        ' Client and head-office accounts are denied whatever their rights; everyone else needs a
        ' right of at least 2.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount _
               OrElse GarroNex.BLL.AyaBizUtils.Right(SecureSectionName.UnitModel) < 2 Then
            Util.Denied(Me.Context)
        End If

        ' Called here with no record; hp is then used by Page_Load to pick a one- or two-column
        ' layout.
        hp = Util.ShowCustomFields("UnitModel", Nothing, Me.CustomFields, Me.phCustom, False, rc1.ID, rt1.ID)
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsPostBack OrElse IsAjaxCallback Then
            Return
        End If
        ' A first visit always starts from a fresh load, never from a copy left in session by an
        ' earlier visit.
        Session.Remove(Me.SessionID)
        If hp Then
            divC1.Attributes.Add("class", "twoColumn")
            divC2.Attributes.Add("class", "twoColumn")
        Else
            divC1.Attributes.Add("class", "oneColumn")
            divC2.Attributes.Add("class", "oneColumn")
        End If
        If CurrentUnitModel.CanWiki Then
            Util.WikiPageInsertMenuItem(Me.Master.Menu, BLL.RootObjectTypes.UnitModel, CurrentUnitModel.ID)
        End If


        ' A right below 3 shows the record read-only.
        If GarroNex.BLL.AyaBizUtils.Right(SecureSectionName.UnitModel) < 3 Then Util.SetReadOnly(Me)


    End Sub

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As EventArgs)
        ' Form values are copied into the session object before any toolbar command runs, so a
        ' save sees the user's edits. This happens only on full postbacks with a right above 2.
        If IsPostBack AndAlso Not IsAjaxCallback _
             AndAlso GarroNex.BLL.AyaBizUtils.Right(SecureSectionName.UnitModel) > 2 Then
            RetrieveData()
        End If

        If Not IsAjaxCallback Then
            Util.Localize(Me.Page)
            LoadData()

            Me.Page.Title = Util.LocaleText("UnitModel") & ": " & Me.CurrentUnitModel.Name
        End If


        If Not Me.Master.AyMessage Is Nothing Then
            ManageMessages()
        End If
    End Sub


#Region " Form data "
    Private Sub LoadData()
        Dim c As BLL.UnitModel = CurrentUnitModel

        Util.ComboPopulateBizList("UnitModelCategory", cbUnitModelCategoryID, False, Nothing, False)
        cbUnitModelCategoryID.SelectedValue = c.UnitModelCategoryID.ToString

        Util.ComboInitialize(cbVendor, "Vendor", c.VendorID)

        edModelNumber.Text = c.ModelNumber
        edName.Text = c.Name
        edUPC.Text = c.UPC
        edWarrantyLength.Text = c.WarrantyLength.ToString
        edWarrantyTerms.Text = c.WarrantyTerms
        edNotes.Text = c.Notes
        ckActive.Checked = c.Active
        ckDiscontinued.Checked = c.Discontinued
        ckLifeTimeWarranty.Checked = c.LifeTimeWarranty
        dtIntroducedDate.DbSelectedDate = c.IntroducedDate
        dtDiscontinuedDate.DbSelectedDate = c.DiscontinuedDate

        Util.ShowCustomFields("UnitModel", c, CustomFields, phCustom, False, rc1.ID, rt1.ID)

        'Reports
        If GarroNex.BLL.AyaBizUtils.Right(SecureSectionName.Report) < 2 Then
            ' The first master menu item is used as the reports menu.
            CType(Me.Master.Menu.Items(0), Telerik.Web.UI.RadMenuItem).Visible = False
        Else
            Util.ReportFillList(CType(Me.Master.Menu.Items(0), Telerik.Web.UI.RadMenuItem), BLL.UnitModelList.ReportKey, "")
        End If

    End Sub

    Private Sub RetrieveData()
        Dim c As BLL.UnitModel = CurrentUnitModel


        c.UnitModelCategoryID = Util.ComboValue(cbUnitModelCategoryID)
        c.VendorID = Util.ComboValue(cbVendor)
        c.ModelNumber = edModelNumber.Text
        c.Name = edName.Text
        c.UPC = edUPC.Text
        c.WarrantyLength = Util.ParseInt(edWarrantyLength.Text)
        c.WarrantyTerms = edWarrantyTerms.Text
        c.Notes = edNotes.Text
        c.Active = ckActive.Checked
        c.Discontinued = ckDiscontinued.Checked
        c.LifeTimeWarranty = ckLifeTimeWarranty.Checked
        c.IntroducedDate = dtIntroducedDate.DbSelectedDate
        c.DiscontinuedDate = dtDiscontinuedDate.DbSelectedDate
        Util.GetCustomFields("UnitModel", c, Me.phCustom)

    End Sub

    Protected Sub cbVendor_ItemsRequested(ByVal o As Object, ByVal e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList("Vendor", cbVendor, True, e, False)
    End Sub
#End Region

#Region " Messages "
    Private Sub ManageMessages()

        Select Case Me.Master.AyMessage.MessageType

            Case AYMessageType.ToolBarClick
                Select Case Me.Master.AyMessage.Message
                    Case "CmdClose"
                        SaveAndClose()

                    Case "CmdSave"
                        Save()

                    Case "CmdSaveAndClose"
                        'Save and close
                        If Save() Then
                            SaveAndClose()
                        End If

                    Case "CmdDelete"
                        'Delete
                        Try
                            BLL.UnitModel.DeleteItem(CurrentUnitModel.ID)
                        Catch ex As Exception
                            Me.Master.SetErrors(Util.ReportSQLError(ex))
                            ' On a failed delete the page stays open and shows the error.
                            Exit Select
                        End Try
                        SaveAndClose()

                    Case "CmdSaveAndNew"
                        'Save and New
                        If Save() Then
                            ' With the session entry and field cleared, the redirect carries no
                            ' ID, so a new item is created.
                            Session.Remove(Me.SessionID)
                            mUnitModel = Nothing
                            Response.Redirect("UnitModelEdit.aspx")
                        End If

                    Case "CmdHistory"

                        Util.PopupAlert(Me.Page, Util.RecordHistoryText(Me.CurrentUnitModel.Creator, Me.CurrentUnitModel.Modifier, Me.CurrentUnitModel.Created, Me.CurrentUnitModel.Modified), "RecordHistory")

                End Select

            Case AYMessageType.Print
                ' The message has the form "choice,formname"; formname(1) is read only when the
                ' choice is not Cancel.
                Dim formname() As String = Me.Master.AyMessage.Message.Split(CChar(","))
                If formname(0) <> "Cancel" Then

                    Util.Report(Me.Page, formname(1), BLL.UnitModelList.ReportKey, BLL.UnitModelList.GetListForSingleItem(Me.CurrentUnitModel.ID))

                End If


        End Select


    End Sub




    ''' <summary>
    ''' Attempt to save record, display any errors
    ''' </summary>
    ''' <returns>True if successfully saved</returns>
    ''' <remarks></remarks>
    Private Function Save() As Boolean
        ' An unchanged record counts as saved, so save-and-close still closes.
        If Not (CType(CurrentUnitModel, CSLA.BusinessBase).IsDirty) Then Return True

        If CType(CurrentUnitModel, CSLA.BusinessBase).IsSavable Then
            ' The CSLA Save call returns a new object, so both the field and the session entry
            ' must take the returned instance.
            mUnitModel = CType(CType(mUnitModel, CSLA.BusinessBase).Save(), BLL.UnitModel)
            Session(Me.SessionID) = mUnitModel
            Me.Master.SetErrors(String.Empty)
            Return True
        Else
            Me.Master.SetErrors(CType(mUnitModel, CSLA.BusinessBase).BrokenRulesText)
            Return False
        End If
    End Function

    Private Sub SaveAndClose()
        Session.Remove(Me.SessionID)
        CloseMe()

    End Sub

#End Region

End Class
