Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Grid column template that shows the display name for a stored list value instead of the raw
''' value.
''' </summary>
Public Class ListItemTemplate
    Implements ITemplate

    Protected textBox As TextBox
    Protected biz As Boolean

    Protected fieldName As String = ""
    Protected listName As String = ""

    Public Sub New(ByVal FieldName As String, ByVal ListName As String, ByVal Biz As Boolean)
        Me.fieldName = FieldName
        Me.listName = ListName
        Me.biz = Biz
    End Sub

    ''' <summary>
    ''' Creates only an empty label; its text is filled at data binding, when the row's data item is
    ''' available.
    ''' </summary>
    Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        Dim lbl As New System.Web.UI.WebControls.Label
        lbl.Visible = True

        AddHandler lbl.DataBinding, AddressOf Me.textBox_DataBinding
        container.Controls.Add(lbl)
    End Sub

    ' In the DataBinding event handler the value of the field 
    ' is looked up and its display name is appended to the label. 
    Private Sub textBox_DataBinding(ByVal sender As Object, ByVal e As EventArgs)
        ' The Label control to populate.
        Dim lbl As System.Web.UI.WebControls.Label = DirectCast(sender, System.Web.UI.WebControls.Label)

        ' The containing control.
        Dim container As Telerik.Web.UI.GridDataItem = DirectCast(lbl.NamingContainer, Telerik.Web.UI.GridDataItem)

        ' The value of the field, which is 
        ' exposed through the dataitem.dataitem property. 
        Dim value As Object = DataBinder.Eval(container.DataItem, Me.fieldName)

        'Do the lookup
        Dim lValue As String = ""

        ' Non-biz lists are keyed by integers and biz lists by Guids; a value of the wrong shape
        ' throws here.
        If (Not Me.biz) Then
            lValue = Util.GetNonBizName(Me.listName, Convert.ToInt32(value))
        Else
            lValue = Util.GetBizObjectName(Me.listName, New Guid(value.ToString))
        End If

        ' Appends, so any text already in the label stays in front.
        lbl.Text &= lValue

    End Sub

End Class
