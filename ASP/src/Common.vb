''' <summary>Values shared by the list pages.</summary>
Public Class Common
    ''' <summary>Separator between an object name and a field name in a locale key ("LT_Client_Name" gives "Client.Name").</summary>
    Public Const FIELD_NAME_SEPARATOR_TEXT As String = "."
End Class
