''' <summary>Localized texts of the administration pages.</summary>
Public Class ALoc
    ''' <summary>
    ''' Each property calls Util.LocaleText with its own fixed key on every read. Nothing is cached
    ''' here, so each read repeats the lookup.
    ''' </summary>
    Public Shared ReadOnly Property Administration() As String
        Get
            Return Util.LocaleText("UI.Go.Administration")
        End Get
    End Property
    Public Shared ReadOnly Property DefaultItem() As String
        Get
            Return Util.LocaleText("UI.Label.Default")
        End Get
    End Property
    Public Shared ReadOnly Property Done() As String
        Get
            Return Util.LocaleText("UI.Label.Done")
        End Get
    End Property
End Class
