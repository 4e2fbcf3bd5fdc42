Namespace WBI
Public Module Timestamp
    Public ReadOnly Property BuildAt() As Date
        Get
            ' Build moment as a fixed tick count, with Kind left Unspecified.
            Return New Date(638053346624463336L)
        End Get
    End Property
    Public ReadOnly Property TimeStampedBy() As String
        Get
            Return A.M.A(22265)
        End Get
    End Property
End Module
End Namespace
