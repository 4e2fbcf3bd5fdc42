''' <summary>
''' Base of the record edit pages (they sit on the edit master page).
''' </summary>
Public Class BaseEditPage
    Inherits BaseThemePage

    ''' <summary>Session key of the record this page edits: the page and the record's id.</summary>
    Protected ReadOnly Property SessionID() As String
        Get
            Return CacheKeyRoot & Me.GetType().Name & "." & Request.QueryString(Util.ID_PARAM)
        End Get
    End Property

End Class
