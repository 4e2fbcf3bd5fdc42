' Hidden-string accessor of the web app (A.M.A(n)). The string table it read is not part of the
' source: it decodes nothing and returns a placeholder made from the number alone.
Namespace A
    Friend Module M
        Friend Function A(ByVal n As Integer) As String
            Return "[" & n.ToString() & "]"
        End Function
    End Module
End Namespace
