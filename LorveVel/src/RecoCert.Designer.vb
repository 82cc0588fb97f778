Option Strict On
Option Explicit On
Friend NotInheritable Class RecoCert
    Public Shared ReadOnly Property Bytes() As SByte()
        Get
            Return _BYTES
        End Get
    End Property
    ' Certificate data placeholder
    Private Shared ReadOnly _BYTES As SByte() = New SByte() {}
End Class
