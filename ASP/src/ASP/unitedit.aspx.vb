Namespace ASP
    Partial Public Class unitedit_aspx
        Inherits UnitEdit

        ''' <summary>
        ''' ScriptTimeout is in seconds, so 30000000 is about 347 days.
        ''' </summary>
        Public Sub New()
            'set to large value so that user are not timed out during debugging 
            Server.ScriptTimeout() = 30000000

        End Sub

    End Class
End Namespace
