Public Class ThemeManager

    Public Shared Function GetThemes() As List(Of Theme)
        Dim lDir As New System.IO.DirectoryInfo(System.Web.HttpContext.Current.Server.MapPath(A.M.A(22198)))
        ' Each subfolder of the themes folder becomes one theme, files are ignored, and a missing
        ' folder throws.
        Dim lSubDirs() As System.IO.DirectoryInfo = lDir.GetDirectories
        Dim lThemes As New List(Of Theme)
        For Each di As System.IO.DirectoryInfo In lSubDirs
            Dim t As New Theme(di.Name)
            lThemes.Add(t)
        Next
        Return lThemes
    End Function

End Class
