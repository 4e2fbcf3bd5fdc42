Public Class cb2e(Of T)
    Public Shared Shadows Function [get](ByVal cb As Telerik.Web.UI.RadComboBox) As T
        ' An empty or unknown selected value makes Enum.Parse throw.
        Return [Enum].Parse(GetType(T), cb.SelectedValue)
    End Function
End Class
