Imports System.ComponentModel
Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRATO.GarroNex.BLL
Imports Unit = System.Web.UI.WebControls.Unit
Imports GARRATO.CustomWebControls
Imports Telerik.Web.UI

Partial Class GenericList
    Inherits BaseThemePage
    Implements System.Web.SessionState.IRequiresSessionState

    'Base business object data source
    Private _DataSource As Object = Nothing
    Private _dataTableColorTypes As DataTable = Nothing
    ''' <summary>
    ''' Set in GridLoad and again in Page_Load, on the first load only.
    ''' </summary>
    Private iRight As SecurityLevelTypes = SecurityLevelTypes.NoAccess

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This account check runs on every request, while the rights check below runs only on the
        ' first load.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount Then Util.Denied(Context)

        If Not IsPostBack Then
            'IMPORTANT! make user leaves session var so that editable collection will instantiate a new base
            Session.Remove(SESS_DATASOURCE)
            Util.Localize(Page)
            ' Must run before the rights check below, because it fills _DataSource, which the
            ' locale key is read from.
            GridLoad()

            Dim sLocaleKey As String = Util.GetBizObjectLocaleKey(_DataSource)
            Select Case sLocaleKey
                Case "LabelWorkOrderStatus"
                    iRight = CType(AyaBizUtils.Right(RootObjectTypes.WorkorderStatus), SecurityLevelTypes)
                Case "LabelVendorServiceTypes"
                    iRight = CType(AyaBizUtils.Right(RootObjectTypes.Vendor), SecurityLevelTypes)
                Case Else
                    ' The key must contain ".", otherwise IndexOf returns -1 and Substring
                    ' throws. A key of "X.Label.List" yields "X".
                    iRight = CType(AyaBizUtils.Right(ROOTOBJECT_SERVICECODE & sLocaleKey.Substring(0, sLocaleKey.IndexOf("."))), SecurityLevelTypes)

            End Select

            ' Read-only rights make the page read-only and no rights deny access. Anything higher
            ' leaves the page editable.
            If iRight = SecurityLevelTypes.ReadOnly Then
                Util.SetReadOnly(Me)
            End If
            If iRight = SecurityLevelTypes.NoAccess Then Util.Denied(Context)
        End If
    End Sub

    ''' <summary>
    ''' Resolves in this order: the page field, then the session, then a new collection built from
    ''' the query-string mode. Keeping it in session lets postbacks work on the same collection,
    ''' unsaved edits included. Throws when no mode is given and nothing is in session.
    ''' </summary>
    Protected ReadOnly Property DataSource() As Object
        Get
            If _DataSource Is Nothing Then
                _DataSource = Session(SESS_DATASOURCE)
                If _DataSource Is Nothing Then
                    Dim s As String = Request.QueryString(QUERYSTRING_MODE)
                    If String.IsNullOrEmpty(s) Then Throw New ApplicationException(MSG_ERROR_SM)
                    _DataSource = EditableCollectionFactory.Get(s)
                    Session(SESS_DATASOURCE) = _DataSource
                End If
            End If
            Return _DataSource
        End Get
    End Property

    Protected Sub Grid_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)
        Grid.DataSource = DataSource
    End Sub

    Protected Sub Grid_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs)


        If TypeOf (e.Item) Is GridDataItem Then

            Dim colColors As GridColumn = Grid.MasterTableView.Columns.FindByUniqueName("fontcolor")
            Dim colBackColors As GridColumn = Grid.MasterTableView.Columns.FindByUniqueName("backcolor")
            Dim keyValues As Hashtable = Util.GridExtractValues(e.Item)
            Dim sItemKey As String = ""
            If keyValues.ContainsKey(MODE_KEYWORD) Then
                sItemKey = keyValues(MODE_KEYWORD).ToString
            End If

            Dim sBackColor As String = ""
            If colBackColors.Visible Then
                ' Falls back to FLD_COLOR when no "backcolor" value is extracted. One of the two
                ' must be present, since a missing Hashtable key yields Nothing and ToString then
                ' throws.
                If keyValues.ContainsKey("backcolor") Then
                    sBackColor = keyValues("backcolor").ToString
                Else
                    sBackColor = keyValues(FLD_COLOR).ToString
                End If
            End If

            If e.Item.IsInEditMode Then
                If sBackColor <> "" Then
                    Dim colorBack As AyColorPicker = CType(e.Item.FindControl(FLD_BACKCOLOR), AyColorPicker)
                    colorBack.SetPreselectedColor(LABEL_COLOR, Integer.Parse(sBackColor))
                End If

                Dim combo As Telerik.Web.UI.RadComboBox = CType(e.Item.FindControl(FLD_COLORTYPE), Telerik.Web.UI.RadComboBox)
                ' Bound for every row in edit mode, while ColorTypes loads its table only once per
                ' request.
                BindColorType(ColorTypes, combo, sItemKey)

            Else

                If sBackColor <> "" Then
                    'in future we may have a bar here
                    Dim colorInt As Integer = Integer.Parse(sBackColor)
                    ' The stored integer is a packed ARGB value; for example, -65536 is opaque
                    ' red.
                    Dim color As Drawing.Color = Drawing.Color.FromArgb(colorInt)
                    Dim BC As Label = CType(e.Item.FindControl(FLD_BACKCOLOR), Label)
                    BC.Text = LABEL_COLOR
                    BC.BackColor = color
                End If

                Dim lbl As Label = CType(e.Item.FindControl(FLD_COLORTYPE), Label)
                lbl.Text = ResolveColorTypeText(ColorTypes, sItemKey)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns "" for an empty key or when no row's FLD_ID matches.
    ''' </summary>
    Private Function ResolveColorTypeText(ByVal dt As DataTable, ByVal sKey As String) As String
        If String.IsNullOrEmpty(sKey) Then Return ""
        For Each row As DataRow In dt.Rows
            If row(FLD_ID).ToString = sKey Then Return row(FLD_NAME).ToString
        Next
        Return ""
    End Function

    Private Sub BindColorType(ByVal dt As DataTable, ByVal combo As Telerik.Web.UI.RadComboBox, ByVal sKey As String)
        combo.DataSource = dt
        combo.DataValueField = FLD_ID
        combo.DataTextField = FLD_NAME
        combo.DataBind()


        ' Set after DataBind so the value exists among the items. An empty key leaves the default
        ' selection.
        If Not String.IsNullOrEmpty(sKey) Then
            combo.SelectedValue = sKey
        End If
    End Sub

    ''' <summary>
    ''' Cached in a page field, so all rows of one request share a single lookup.
    ''' </summary>
    Private ReadOnly Property ColorTypes() As DataTable
        Get
            If _dataTableColorTypes Is Nothing Then
                _dataTableColorTypes = Util.GetDataBiz(RESOURCEKEY_KIND_PLURAL_WORKORDERSTATUSES, Guid.Empty, False, Guid.Empty, Nothing, True)
            End If
            Return _dataTableColorTypes
        End Get
    End Property


    Private Sub GridLoad()

        ' Both colour columns start hidden and are shown only when the item type has the matching
        ' properties.
        Dim colColors As GridColumn = Grid.MasterTableView.Columns.FindByUniqueName("fontcolor")
        colColors.Visible = False
        Dim colBackColors As GridColumn = Grid.MasterTableView.Columns.FindByUniqueName("backcolor")
        colBackColors.Visible = False

        ' Must come before the query-string read below. With the session cleared, DataSource
        ' throws when the mode is missing, so ToString never sees Nothing.
        If DataSource Is Nothing Then Throw New ApplicationException(MSG_ERROR_DS)
        Dim modeResourceKey As String = Request.QueryString(QUERYSTRING_MODE).ToString & RESOURCEKEY_KIND_PLURAL
        lblGridTitle.Text = Util.LocaleText(modeResourceKey)

        'Fill mnu with this business object report names
        ReportFillMenuItem(modeResourceKey)

        iRight = SecurityLevelTypes.NoAccess
        Select Case modeResourceKey

            Case RESOURCEKEY_KIND_PLURAL_CLIENTSERVICEWORKORDERSTATUSES
                iRight = CType(AyaBizUtils.Right(RootObjectTypes.WorkorderStatus), SecurityLevelTypes)
            Case RESOURCEKEY_KIND_PLURAL_VENDORSERVICETYPES
                iRight = CType(AyaBizUtils.Right(RootObjectTypes.Vendor), SecurityLevelTypes)
            Case Else
                iRight = CType(AyaBizUtils.Right(ROOTOBJECT_SERVICECODE & modeResourceKey.Substring(0, modeResourceKey.IndexOf("Kind"))), SecurityLevelTypes)

        End Select
        ' Rights levels compare by order, and anything below ReadWriteDelete hides the first
        ' declared column.
        If iRight < SecurityLevelTypes.ReadWriteDelete Then
            Grid.MasterTableView.Columns(0).Visible = False
        End If

        Dim propertiesToExclude As List(Of String) = New List(Of String)()
        propertiesToExclude.Add("NotesNotNull")
        propertiesToExclude.Add("Deleted")
        propertiesToExclude.Add("OriginalHash")
        propertiesToExclude.Add("Notes")
        propertiesToExclude.Add("Revision")
        propertiesToExclude.Add("Name")
        If modeResourceKey = "RMAKinds" Then
            propertiesToExclude.Add("EstDaysStockPart")
        End If
        ' _DataSource is used directly because the DataSource call above has already filled it.
        Dim propinfo() As PropertyInfo = _DataSource.GetType().GetProperties()
        For Each pi As PropertyInfo In propinfo
            If pi.PropertyType.IsPublic Then
                ' Only a property whose type derives directly from CSLA.BusinessBase counts. The
                ' first one found supplies the columns, and the loop stops after it.
                If pi.PropertyType.BaseType Is GetType(CSLA.BusinessBase) Then
                    Dim itemPropInfo() As PropertyInfo = pi.PropertyType.GetProperties()
                    For Each itempi As PropertyInfo In itemPropInfo
                        ' A property needs an explicit Browsable(True) attribute to become a
                        ' column. Properties without the attribute are skipped.
                        Dim atts() As BrowsableAttribute = CType(itempi.GetCustomAttributes(GetType(BrowsableAttribute), False), BrowsableAttribute())
                        If atts.Length > 0 AndAlso atts(0).Browsable = True AndAlso Not propertiesToExclude.Contains(itempi.Name) Then

                            If itempi.PropertyType Is GetType(Boolean) Then
                                Dim gc As GridCheckBoxColumn = New GridCheckBoxColumn()
                                ' Each column is added to the collection before its properties are
                                ' set, so those settings are kept across postbacks.
                                Me.Grid.MasterTableView.Columns.Add(gc)
                                gc.HeaderText = itempi.Name
                                gc.DataField = itempi.Name
                                gc.DataType = GetType(Boolean)
                            Else
                                Dim gc As GridBoundColumn = New GridBoundColumn()
                                Me.Grid.MasterTableView.Columns.Add(gc)
                                gc.HeaderText = itempi.Name
                                gc.DataField = itempi.Name
                                ' Properties typed as Object are bound as dates.
                                If itempi.PropertyType Is GetType(Object) Then
                                    gc.DataType = GetType(DateTime)
                                Else
                                    gc.DataType = itempi.PropertyType
                                End If


                                If itempi.Name = FLD_USERNAME Then gc.Display = False

                                ' A colour property shows the "fontcolor" column and hides its own
                                ' raw number through Display, which still renders the column, only
                                ' hidden.
                                If itempi.Name = FLD_COLOR OrElse itempi.Name = FLD_BACKCOLOR Then
                                    colColors.Visible = True
                                    colColors.HeaderText = Util.LocaleText("LabelFontColor")
                                    gc.Display = False
                                End If

                                ' A colour-type property makes the "backcolor" column visible.
                                ' ItemDataBound reads colour values only while that column is
                                ' visible.
                                If itempi.Name = FLD_COLORTYPE Then
                                    gc.Display = False
                                    colBackColors.Visible = True
                                End If

                            End If
                        End If

                    Next


                    ' The edit button column is added only for users with ReadWriteDelete rights.
                    If iRight >= SecurityLevelTypes.ReadWriteDelete Then
                        Dim gb As GridButtonColumn = New GridButtonColumn()
                        Me.Grid.MasterTableView.Columns.Add(gb)

                        gb.UniqueName = "buttonedit"
                        gb.ImageUrl = "~/images/editico.gif"
                        gb.Text = ""
                        gb.CommandName = "edit"
                        gb.ButtonType = GridButtonColumnType.ImageButton
                        gb.HeaderStyle.Width = New Unit(16)
                    End If
                    Util.GridInitEditable(modeResourceKey, Grid, Request.QueryString(QUERYSTRING_MODE).ToString())

                    Exit For
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Scans the collection by the FLD_ID Guid. Every item must expose that property, and an ID
    ''' with no match throws rather than returning Nothing.
    ''' </summary>
    Private Function getDataItem(ByVal ItemID As Guid) As Object
        Dim bo As Object = Nothing
        Dim iList As IList = CType(DataSource, IList)
        For i As Integer = 0 To iList.Count - 1
            Dim item As Object = iList(i)
            Dim propertyInfoID As PropertyInfo = item.GetType().GetProperty(FLD_ID)
            If propertyInfoID Is Nothing Then
                Throw New ApplicationException(MSG_ERROR_MNP)
            End If
            Dim currentID As Guid = CType(propertyInfoID.GetValue(item, Nothing), Guid)
            If currentID = ItemID Then
                bo = item
                Exit For
            End If
        Next
        If bo Is Nothing Then
            Throw New ApplicationException(MSG_ERROR_OBJECTNOTFOUND)
        End If

        Return bo
    End Function


    ''' <summary>
    ''' Removes the row's item from the collection and saves at once. The item is fetched before
    ''' removal so its broken rules can still be shown when the collection is not savable.
    ''' </summary>
    Private Sub AttemptSubmitChanges(ByVal args As GridCommandEventArgs)
        Dim keyValues As Hashtable = Util.GridExtractValues(args.Item)
        Dim ID As Guid = New Guid(keyValues(FLD_ID).ToString)

        Dim bo As Object = getDataItem(ID)

        DataSource.GetType().GetMethod(GRID_BIZMETHOD_REMOVEITEM, New Type() {GetType(Guid)}).Invoke(DataSource, New Object() {ID})

        If DirectCast(DataSource, CSLA.BusinessCollectionBase).IsSavable Then

            SetErrors("", False)

            'All good, save
            Try
                ' Save returns the collection to use from now on, so the result replaces the
                ' field.
                _DataSource = DirectCast(DataSource, CSLA.BusinessCollectionBase).Save
                Session(SESS_DATASOURCE) = _DataSource
            Catch ex As Exception
                SetErrors(Util.ReportSQLError(ex), False)
                args.Canceled = True
                ' After a failed save, both the page copy and the session copy are dropped. The
                ' next access rebuilds the collection from the factory, so unsaved changes are
                ' lost.
                _DataSource = Nothing
                Session.Remove(SESS_DATASOURCE)
            End Try


        Else
            'Show broken rules
            SetErrors(DirectCast(bo, CSLA.BusinessBase).BrokenRulesText, True)
            For Each cell As TableCell In args.Item.Cells
                cell.BackColor = System.Drawing.Color.Red
            Next
            args.Canceled = True

        End If
    End Sub

    ''' <summary>
    ''' Copies every extracted value onto the item, then saves if the collection is savable.
    ''' Otherwise it returns False and cancels the command.
    ''' </summary>
    Private Function lrAttemptSubmitChanges(ByVal args As GridCommandEventArgs) As Boolean
        Dim keyValues As Hashtable = Util.GridExtractValues(args.Item)
        Dim ID As Guid = New Guid(keyValues(FLD_ID).ToString)

        Dim color As AyColorPicker = TryCast(args.Item.FindControl(FLD_COLOR), AyColorPicker)
        Dim combo As Telerik.Web.UI.RadComboBox = CType(args.Item.FindControl(FLD_COLORTYPE), Telerik.Web.UI.RadComboBox)

        Dim bo As Object = getDataItem(ID)

        For Each key As DictionaryEntry In keyValues
            Select Case key.Key.ToString
                Case FLD_ID
                    'Dont do id
                Case FLD_BACKCOLOR
                    ' Colour values come from the picker, not the extracted text. Integer.Parse
                    ' throws if the picker has no numeric selection.
                    SetValue(bo, FLD_BACKCOLOR, Integer.Parse(color.SelectedValue))
                Case FLD_COLOR
                    SetValue(bo, FLD_COLOR, Integer.Parse(color.SelectedValue))
                Case FLD_COLORTYPE
                    ' Built as a Guid here because SetValue cannot convert text to Guid.
                    SetValue(bo, FLD_COLORTYPE, New Guid(combo.SelectedValue))

                Case Else
                    SetValue(bo, key.Key.ToString, key.Value)
            End Select
        Next

        If CType(DataSource, CSLA.BusinessCollectionBase).IsSavable Then

            SetErrors("", False)

            'All good, save
            _DataSource = CType(DataSource, CSLA.BusinessCollectionBase).Save
            Session(SESS_DATASOURCE) = _DataSource
            Return (True)
        Else

            'Show broken rules
            SetErrors(DirectCast(bo, CSLA.BusinessBase).BrokenRulesText, True)
            For Each cell As TableCell In args.Item.Cells
                cell.BackColor = System.Drawing.Color.Red
            Next
            args.Canceled = True
            Return (False)

        End If
    End Function

    ''' <summary>
    ''' Convert.ChangeType turns text such as "12" into the Int32 12 for an Integer property. It
    ''' throws for a null into a value type and for any conversion to Guid, so Guid values are built
    ''' before they reach here. A null becomes "" only for String properties.
    ''' </summary>
    Private Sub SetValue(ByVal o As Object, ByVal field As String, ByVal proposedValue As Object)
        Dim propertyInfo As PropertyInfo = o.GetType().GetProperty(field)
        If propertyInfo Is Nothing Then
            Throw New ApplicationException(MSG_ERROR_MNP)
        End If
        If proposedValue Is Nothing Then
            If propertyInfo.PropertyType Is GetType(String) Then
                proposedValue = ""
            End If
        End If
        propertyInfo.SetValue(o, Convert.ChangeType(proposedValue, propertyInfo.PropertyType), Nothing)
    End Sub


    Protected Sub Grid_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs)


        Select Case e.CommandName

            Case GRID_CMD_UPDATE
                Dim blSuccess As Boolean = lrAttemptSubmitChanges(e)

            Case GRID_CMD_PERFORMINSERT
                ' AddNew is found through reflection, and the new item becomes the insert item's
                ' initial values.
                e.Item.OwnerTableView.InsertItem(DataSource.GetType().GetMethod(GRID_BIZMETHOD_ADDNEW, New Type() {}).Invoke(DataSource, Nothing))
            Case GRID_CMD_EDIT_INLINE
                lrAttemptSubmitChanges(e)
            Case GRID_CMD_EDIT_INSERT
                AttemptSubmitChanges(e)
            Case GRID_CMD_CANCELINSERT
                ' Only insert items take the remove-and-save path, so the item added for the
                ' insert is taken out again.
                Dim gdii As GridDataInsertItem = TryCast(e.Item, GridDataInsertItem)
                If gdii IsNot Nothing Then
                    AttemptSubmitChanges(e)
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Messages are appended to phErrors, not replaced, so several calls in one request add up. An
    ''' empty string only hides the box, and broken-rule line breaks become &lt;br/&gt;.
    ''' </summary>
    Public Sub SetErrors(ByVal sErrors As String, ByVal IsBrokenRules As Boolean)
        'Fill error message space with pretty error text

        If sErrors = "" Then
            divError.Visible = False
        Else
            divError.Visible = True
            If IsBrokenRules Then
                phErrors.Controls.Add(New LiteralControl(Util.BrokenRuleCollectionLocalizer(sErrors).Replace(vbCrLf, "<br/>")))
            Else
                phErrors.Controls.Add(New LiteralControl(sErrors))
            End If
        End If
    End Sub

#Region "Business Object Report Fill Menu"
    Private Sub ReportFillMenuItem(ByVal sKey As String)

        'This values can change on the biz classes so it cannot be cached here.
        Dim reportRight As Integer = AyaBizUtils.Right(RESOURCEKEY_KIND_PLURAL_REPORTS)
        ' Below ReadOnly report rights, the menu is hidden and no report items are filled.
        If reportRight < SecurityLevelTypes.ReadOnly Then
            mnu.Visible = False
            Return

        End If

        mnu.Visible = True
        ' Reports are listed under the first top item, which must exist.
        Util.ReportFillList(mnu.Items(0), sKey, "")

    End Sub

    ''' <summary>
    ''' Only items whose value starts with the report-type prefix print; other items do nothing
    ''' here.
    ''' </summary>
    Protected Sub mnu_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)
        'This is the report menu

        If e.Item.Value.StartsWith(Util.PREFIX_REPORTTYPE) Then

            ReportBusinessObjectCollectionGrid(e.Item.Value)
        End If


    End Sub

    Private Sub ReportBusinessObjectCollectionGrid(ByVal sID As String)

        'Sections to the report id passed in, the first flags special internal use
        'the second portion is the .repx file name i.e "Workorder.repx" or "CounterSale.repx"
        'datasource is passed so entire visible collection is printed (i.e. current filters are honored from view)

        Dim menuItemParams() As String = sID.Split(Chr(44)) 'Chr(44) is comma
        If menuItemParams(0) = "internal" Then Return 'special internal use here
        Dim ReportTitle As String = Request.QueryString(QUERYSTRING_MODE).ToString & RESOURCEKEY_KIND_PLURAL
        ' Needs at least two comma-separated parts; a value such as "x,Workorder.repx" prints
        ' Workorder.repx from the current DataSource.
        Util.Report(Me.Page, menuItemParams(1), ReportTitle, DataSource)

    End Sub


#End Region

End Class
