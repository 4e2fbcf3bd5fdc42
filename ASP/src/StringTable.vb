' Hidden-string accessor used by the compiled page classes (StringTable.Lookup(n)); decodes
' nothing and returns a placeholder made from the number alone, like A.M.A(n).
Friend Module StringTable
    Friend Function Lookup(ByVal n As Integer) As String
        Return Global.A.M.A(n)
    End Function
End Module
