''' <summary>Html attribute names and session keys shared by the pages.</summary>
Public Class Constants
    Public Const Style As String = "style"
    Public Const Session_Type As String = "NewItemType"
    Public Const Session_NewItem As String = "NewItem"
End Class
