''' <summary>
''' Undo record for breaking a group. It keeps the member shape IDs, the group's shape ID and the
''' name of the form control that owned the group. Undo gives that control back the group ID and
''' re-registers it in hashLookup. Redo hands the member IDs back through xary and returns the named
''' control, unregistered, through xctl.
''' </summary>
Public Class UndoBreakGroup
    Inherits UndoCmd

    Private m_aryShapeIDs As New ArrayList
    Private m_strFormCtlName As String
    Private m_nGroupID As Integer


    Sub New()
        m_nType = UndoCmd.UndoCmdType.BreakGroup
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
        xctl.ShapeID = m_nGroupID
        ' Hashtable.Add throws if the group ID is already a key.
        hashLookup.Add(xctl.ShapeID, xctl)
        xary.Clear()
        xctl = Nothing
        Return True
    End Function

    Function Redo(ByRef xary As ArrayList, ByRef xctl As MFFormControl, ByRef aryFields As ArrayList, ByRef hashLookup As Hashtable) As Boolean
        Dim xField As MFFormControl
        Dim n As Integer
        xary.Clear()
        For n = 0 To m_aryShapeIDs.Count - 1
            xary.Add(m_aryShapeIDs(n))
        Next


        For n = 0 To aryFields.Count - 1
            xField = aryFields(n)
            If xField.Name = m_strFormCtlName Then
                hashLookup.Remove(xField.ShapeID)
                xctl = xField
                Return True
            End If
        Next
        ' No field has the stored name: xary is already refilled and xctl is left unchanged.
        Return False
    End Function
End Class
