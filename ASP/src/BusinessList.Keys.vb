' Names used by the pick list editing page (BusinessList.aspx, class GenericList).
Partial Class GenericList
    Private Const SESS_DATASOURCE As String = "GenericList.DataSource"
    ''' <summary>
    ''' Query string name whose value is the list name that EditableCollectionFactory.Get resolves,
    ''' such as mode=TaxCode.
    ''' </summary>
    Private Const QUERYSTRING_MODE As String = "mode"
    Private Const MODE_KEYWORD As String = "Mode"
    ''' <summary>Suffix of the resource key of a list kind (e.g. "WorkorderStatus" + this).</summary>
    Private Const RESOURCEKEY_KIND_PLURAL As String = "KindPlural"
    ''' <summary>
    ''' Resolves to "WorkorderStatusKindPlural"; the next two follow the same pattern, while the
    ''' reports key is a fixed "Object.Report" with no suffix.
    ''' </summary>
    Private Const RESOURCEKEY_KIND_PLURAL_WORKORDERSTATUSES As String = "WorkorderStatus" & RESOURCEKEY_KIND_PLURAL
    Private Const RESOURCEKEY_KIND_PLURAL_CLIENTSERVICEWORKORDERSTATUSES As String = "ClientServiceWorkorderStatus" & RESOURCEKEY_KIND_PLURAL
    Private Const RESOURCEKEY_KIND_PLURAL_VENDORSERVICETYPES As String = "VendorServiceType" & RESOURCEKEY_KIND_PLURAL
    Private Const RESOURCEKEY_KIND_PLURAL_REPORTS As String = "Object.Report"
    Private Const ROOTOBJECT_SERVICECODE As String = "Object."
    Private Const FLD_ID As String = "ID"
    Private Const FLD_NAME As String = "Name"
    Private Const FLD_USERNAME As String = "UserName"
    Private Const FLD_COLOR As String = "ARGB"
    Private Const FLD_BACKCOLOR As String = "BackColor"
    Private Const FLD_COLORTYPE As String = "WorkorderStatusID"
    Private Const LABEL_COLOR As String = "Color"
    Private Const GRID_BIZMETHOD_ADDNEW As String = "Add"
    Private Const GRID_BIZMETHOD_REMOVEITEM As String = "Remove"
    ''' <summary>
    ''' These grid commands reuse RadGrid's own command names, so they compare equal to the command
    ''' name the grid raises for update, insert, insert start and cancel; only EditInline is a name
    ''' of this page's own.
    ''' </summary>
    Private Const GRID_CMD_UPDATE As String = RadGrid.UpdateCommandName
    Private Const GRID_CMD_PERFORMINSERT As String = RadGrid.PerformInsertCommandName
    Private Const GRID_CMD_EDIT_INLINE As String = "EditInline"
    Private Const GRID_CMD_EDIT_INSERT As String = RadGrid.InitInsertCommandName
    Private Const GRID_CMD_CANCELINSERT As String = RadGrid.CancelCommandName
    ''' <summary>
    ''' Literal English texts, with no resource key behind them.
    ''' </summary>
    Private Const MSG_ERROR_SM As String = "The list to edit (mode) is missing."
    Private Const MSG_ERROR_DS As String = "The list to edit could not be loaded."
    Private Const MSG_ERROR_MNP As String = "The list's items have no ID property."
    Private Const MSG_ERROR_OBJECTNOTFOUND As String = "The item is no longer in the list."
End Class

''' <summary>The editable pick list collections, by list name (the query string mode of BusinessList.aspx).</summary>
Public Class EditableCollectionFactory
    ''' <summary>
    ''' Maps a list name to its editable collection by calling that list's GetItems on every call.
    ''' The result is typed as Object, so callers bind or cast it themselves.
    ''' </summary>
    Public Shared Function [Get](ByVal mode As String) As Object
        Select Case mode
            Case "WorkorderStatus" : Return WorkorderStatuses.GetItems()
            Case "Priority" : Return Priorities.GetItems()
            Case "ClientGroup" : Return ClientGroups.GetItems()
            Case "ClientNoteType" : Return ClientNoteTypes.GetItems()
            Case "ContactTitle" : Return ContactTitles.GetItems()
            Case "PartCategory" : Return PartCategories.GetItems()
            Case "TaxCode" : Return TaxCodes.GetItems()
            Case "UnitOfMeasure" : Return UnitOfMeasures.GetItems()
            Case "UnitServiceType" : Return UnitServiceTypes.GetItems()
            Case "UserCertification" : Return UserCertifications.GetItems()
            Case "UserSkill" : Return UserSkills.GetItems()
            Case "WorkorderItemType" : Return WorkorderItemTypes.GetItems()
            ' The warehouse and rate lists are the only ones fetched through a GetItems overload
            ' that takes a Boolean, passed here as False.
            Case "PartWarehouse" : Return PartWarehouses.GetItems(False)
            Case "Rate" : Return Rates.GetItems(False)
        End Select
        ' Any name not listed above, including a missing mode, falls through to this throw, with
        ' the mode itself as the exception message.
        Throw New ApplicationException(mode)
    End Function
End Class
