Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports GARRATO.GarroNex.BLL
Imports System.Web

Imports System.Text


''' <summary>
''' Shows one part's inventory per warehouse, with serial numbers, or a zero-stock row when the part
''' has no inventory records.
''' </summary>
Public Class PartInventoryView
  Inherits BaseThemePage
  Implements System.Web.SessionState.IRequiresSessionState
  Protected rsm As RadScriptManager
  Protected rfd As RadFormDecorator
  Protected litDetails As Literal
  Protected form1 As System.Web.UI.HtmlControls.HtmlForm


#Region " Page Load "


  ''' <summary>
  ''' Handle page load
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
    'build title
    Util.Localize(Me.Page)

    Me.Page.Title = Util.LocaleText("PartStockView")

    Dim bldTxt As New Text.StringBuilder
    ' The id query value must be a GUID; a missing or malformed id throws here before any output
    ' is built.
    Dim itemList As PartInventoryList = PartInventoryList.GetListForSingleItem(New Guid(Request.QueryString("id")))

    Dim strPartInventoriesQOH As String = Util.LocaleText("PartInventoriesQOH")
    Dim strPartInventoriesSerialNumbers As String = Util.LocaleText("PartInventoriesSerialNumbers")
    Dim strPartInventoriesAddress As String = Util.LocaleText("PartInventoriesAddress")
    Dim strPartInventoriesQOS As String = Util.LocaleText("PartInventoriesQOS")
    Dim strPartInventoriesQOR As String = Util.LocaleText("PartInventoriesQOR")
    Dim strPartInventoriesPartDescription As String = Util.LocaleText("PartInventoriesPartDescription")
    Dim strLabelNoReports As String = Util.LocaleText("LabelNoReports")

    bldTxt.Append("<h1>" & Me.Page.Title & "</h1>")

    ' No inventory records means the part is stocked nowhere, so the else branch shows its name
    ' with zero quantities instead of an empty page.
    If itemList.Count > 0 Then
      For Each pwh As PartInventoryList.PartInventoryListInfo In itemList
        bldTxt.Append("<table border = ""0"">")
        ' Part, warehouse and serial values are HTML-encoded because they are record data placed
        ' straight into markup.
        bldTxt.Append(HttpUtility.HtmlEncode(pwh.LT_O_Part))
        bldTxt.Append("<tr>")
        bldTxt.Append("<td colspan=""5"" width=""35%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
        bldTxt.Append("</td><td colspan=""2"" width=""15%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
        bldTxt.Append(strPartInventoriesQOS)
        bldTxt.Append("</td><td colspan=""3"" width=""20%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
        bldTxt.Append(HttpUtility.HtmlEncode(pwh.LT_O_PartWarehouse))
        bldTxt.Append("</td><td colspan=""2"" width=""15%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
        bldTxt.Append(strPartInventoriesPartDescription)
        bldTxt.Append("</td><td colspan=""3"" width=""20%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
        ' Format "0.#" keeps at most one decimal, so 5 shows as "5" and 12.34 as "12.3".
        bldTxt.Append(pwh.LT_PartByWarehouseInventory_Label_QuantityOnHand.ToString("0.#"))
        bldTxt.Append("</td><td colspan=""2"" width=""15%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
        bldTxt.Append(strLabelNoReports)
        bldTxt.Append("</td><td colspan=""3"" width=""20%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
        bldTxt.Append(pwh.LT_PartByWarehouseInventory_Label_QuantityOnOrder.ToString("0.#"))
        ' The serial list may be Nothing or empty; the address column is added only when there is
        ' at least one serial.
        If pwh.LT_PartSerial_Label_List IsNot Nothing AndAlso pwh.LT_PartSerial_Label_List.Count > 0 Then
          bldTxt.Append("</td><td colspan=""2"" width=""15%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
          bldTxt.Append(strPartInventoriesAddress)
          bldTxt.Append("</td><td colspan=""3"" width=""20%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
          Dim sn As PartSerialPickList.PartSerialPickListInfo
          For Each sn In pwh.LT_PartSerial_Label_List
            bldTxt.Append(HttpUtility.HtmlEncode(sn.SerialNumber) & ", ")
          Next
          ' Drops the trailing ", " left by the last serial. At least one serial was appended, so
          ' there are always two characters to remove.
          bldTxt.Length -= 2
        End If
        bldTxt.Append("</table>")
      Next
    Else

      ' This assumes GetOnePart returns at least one row for the id, because item 0 is read
      ' without a check.
      Dim singleItem As PartPickList = PartPickList.GetOnePart(New Guid(Request.QueryString("id")))
      bldTxt.Append("<table border = ""0"">")
      bldTxt.Append(HttpUtility.HtmlEncode(singleItem(0).DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat)))
      bldTxt.Append("<tr>")
      bldTxt.Append("<td colspan=""5"" width=""35%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
      bldTxt.Append("</td><td colspan=""2"" width=""15%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
      bldTxt.Append(strPartInventoriesPartDescription)
      bldTxt.Append("</td><td colspan=""3"" width=""20%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
      bldTxt.Append("0")
      bldTxt.Append("</td><td colspan=""2"" width=""15%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
      bldTxt.Append(strLabelNoReports)
      bldTxt.Append("</td><td colspan=""3"" width=""20%"" align=""center"" style=""border-bottom: black 1px solid; background-color:ButtonFace;font-weight:bold;font-style:italic;"">")
      bldTxt.Append("0")

    End If
    ' The whole table is written through one Literal.
    litDetails.Text = bldTxt.ToString

  End Sub



#End Region
End Class
