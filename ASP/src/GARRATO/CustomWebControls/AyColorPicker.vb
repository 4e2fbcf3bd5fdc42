Imports System.ComponentModel
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Drawing

Namespace GARRATO.CustomWebControls

    ''' <summary>
    ''' Extension to DropDownList object to populate 
    ''' it with an aray of colors and names
    ''' </summary>
    Public Class AyColorPicker
        Inherits DropDownList

        Public Sub New()
            ' Fills the list from every named color the Color type converter knows, so each
            ' instance starts with the full standard set before any preselected colors are added.
            Dim depIter As IEnumerator = TypeDescriptor.GetConverter(GetType(System.Drawing.Color)).GetStandardValues().GetEnumerator()

            While depIter.MoveNext()
                Dim dep As Color = CType(depIter.Current, Color)
                ' System colors are skipped because their values follow the desktop settings
                ' rather than being fixed.
                If Not dep.IsSystemColor Then
                    Dim _item As New ListItem()
                    _item.Text = TypeDescriptor.GetConverter(dep).ConvertToString(dep)
                    ' The value is the signed ARGB integer, and duplicates are found by it later;
                    ' opaque red is stored as -65536.
                    _item.Value = dep.ToArgb().ToString()
                    _item.Attributes.Add(A.M.A(22219), A.M.A(22230) & _item.Text)

                    Items.Add(_item)
                End If
            End While
        End Sub

        ''' <summary>
        ''' Allow adding a list of colors to the color list by name and numerical value, if they are not already in it
        ''' </summary>
        Public Sub SetPreselectedColors(ByVal lPreSelectedColors As Dictionary(Of String, Integer))
            ' A color whose ARGB value is already listed is left as it is, even if the supplied
            ' name differs.
            For Each lKvp As KeyValuePair(Of String, Integer) In lPreSelectedColors
                Dim lItem As ListItem = Items.FindByValue(lKvp.Value.ToString())
                If lItem Is Nothing Then
                    lItem = New ListItem()
                    lItem.Text = lKvp.Key
                    lItem.Value = lKvp.Value.ToString()
                    lItem.Attributes.Add(A.M.A(22219), A.M.A(22230) & System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.FromArgb(lKvp.Value)))
                    Items.Add(lItem)
                End If
            Next
        End Sub

        Public Sub SetPreselectedColor(ByVal sDisplay As String, ByVal nValue As Integer)
            Dim lItem As ListItem = Items.FindByValue(nValue.ToString())
            If lItem Is Nothing Then
                lItem = New ListItem()
                lItem.Text = sDisplay
                lItem.Value = nValue.ToString()
                lItem.Attributes.Add(A.M.A(22219), A.M.A(22230) & System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.FromArgb(nValue)))
                Items.Add(lItem)
            End If

            ' Runs whether or not the item was added, so the given color always ends up selected.
            Me.SelectedValue = nValue.ToString()
        End Sub

    End Class
End Namespace
