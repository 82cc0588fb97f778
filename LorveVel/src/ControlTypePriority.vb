' Pairs a control type name with a priority and a passive flag; CompareTo orders instances so that
' sorting a list of them puts the highest priority first.
Option Explicit On
<Serializable()> Public Class ControlTypePriority
    Implements IComparable

    Public ControlType As String
    Public Priority As Single = 0.0!
    Public Passive As Boolean = False

    Public Sub New()
    End Sub

    Public Sub New(ByVal xctltype As String, ByVal fPriority As Single)
        ControlType = xctltype
        Priority = fPriority
        ' Only these two type names become passive; the empty constructor leaves Passive False.
        If xctltype = "MFHidden" Or xctltype = "MFStatic" Then
            Passive = True
        End If
    End Sub

#Region "IComparable"
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        'safe casting returns null if fails
        Dim item As ControlTypePriority = TryCast(obj, ControlTypePriority)
        If item Is Nothing Then
            Throw New ArgumentException("ControlTypePriority:CompareTo: object is not a ControlTypePriority")
        End If

        ' The operands are reversed to give descending order: Me at 1.0 against an item at 2.0
        ' returns 1, so Me sorts after it.
        Return item.Priority.CompareTo(Me.Priority)
    End Function
#End Region

End Class
