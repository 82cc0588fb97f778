''' <summary>
''' Undo record for regrouping shapes, the inverse of UndoBreakGroup. Undo hands the stored member
''' shape IDs back through xary and returns the named form control, removed from hashLookup, through
''' xctl. Redo gives that control the group's shape ID, files it in hashLookup under that ID and
''' clears xary and xctl.
''' </summary>
Public Class UndoUnbreakGroup
    Inherits UndoCmd

    Private m_aryShapeIDs As New ArrayList
    Private m_strFormCtlName As String
    Private m_nGroupID As Integer

    Sub New()
        m_nType = UndoCmd.UndoCmdType.UnbreakGroup
    End Sub

    Property ShapeIDs() As ArrayList
        Get
            ShapeIDs = m_aryShapeIDs
        End Get
        Set(ByVal aryValues As ArrayList)
            Dim n As Integer
            m_aryShapeIDs.Clear()
            For n = 0 To aryValues.Count - 1
                m_aryShapeIDs.Add(aryValues(n))
            Next
        End Set
    End Property

    Property GroupID() As Integer
        Get
            GroupID = m_nGroupID
        End Get
        Set(ByVal Value As Integer)
            m_nGroupID = Value
        End Set
    End Property

    Sub SetFormControl(ByVal strName As String)
        m_strFormCtlName = strName
    End Sub

    Function Undo(ByRef xary As ArrayList, ByRef xctl As MFFormControl, ByRef aryFields As ArrayList, ByRef hashLookup As Hashtable) As Boolean
        Dim xField As MFFormControl
        Dim n As Integer

        xary.Clear()
        For n = 0 To m_aryShapeIDs.Count - 1
            xary.Add(m_aryShapeIDs(n))
        Next

        For n = 0 To aryFields.Count - 1
            xField = aryFields(n)
            If xField.Name = m_strFormCtlName Then
                ' Removed under its current ShapeID, since Redo files it again under the group ID.
                hashLookup.Remove(xField.ShapeID)
                xctl = xField
                Return True
            End If
        Next
        ' No field matches the stored name; xary is already refilled and xctl is unchanged.
        Return False
    End Function

    Function Redo(ByRef xary As ArrayList, ByRef xctl As MFFormControl, ByRef aryFields As ArrayList, ByRef hashLookup As Hashtable) As Boolean

        xctl.ShapeID = m_nGroupID
        hashLookup.Add(xctl.ShapeID, xctl)

        xary.Clear()
        xctl = Nothing

        Return True
    End Function
End Class
