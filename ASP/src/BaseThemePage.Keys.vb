Partial Public Class BaseThemePage
    ' The pages keep the signed-in principal and their records in the session (the compiled page
    ' classes lost the marker that asks the host for it).
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>Query string name of the record a page (or handler) works on.</summary>
    Public Const QueryStr_CurrentItem As String = "id"
    ''' <summary>Root of the session keys under which pages keep their record between requests.</summary>
    Public Const CacheKeyRoot As String = "WBI."

End Class
