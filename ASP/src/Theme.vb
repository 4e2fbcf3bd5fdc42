''' <summary>
''' Holds only a theme name, which ThemeManager takes from a folder name.
''' </summary>
Public Class Theme
    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
End Class
