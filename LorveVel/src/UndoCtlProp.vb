''' <summary>
''' Undo record for a change to one form control. It holds serialized snapshots of the control
''' before and after the change and the lookup IDs under which each version is filed. Undo and Redo
''' mirror each other: each finds the current version in the hashtable by one ID, deserializes the
''' other snapshot with BinaryFormatter, attaches it to the form, swaps it into the same list
''' position and re-keys the hashtable. Both return True only when the control's name changed.
''' </summary>
Public Class UndoCtlProp
    Inherits UndoCmd

    Private m_baBefore() As Byte
    Private m_baAfter() As Byte
    Private m_nBeforeID As Integer
    Private m_nAfterID As Integer
    Private m_bGroupBrokenBefore As Boolean
    Private m_bGroupBrokenAfter As Boolean

    Property Before() As Byte()
        Get
            Before = m_baBefore
        End Get
        Set(ByVal aBefore() As Byte)
            m_baBefore = aBefore
        End Set
    End Property

    Property After() As Byte()
        Get
            After = m_baAfter
        End Get
        Set(ByVal aAfter() As Byte)
            m_baAfter = aAfter
        End Set
    End Property

    Property BeforeID() As Integer
        Get
            BeforeID = m_nBeforeID
        End Get
        Set(ByVal Value As Integer)
            m_nBeforeID = Value
        End Set
    End Property

    Property AfterID() As Integer
        Get
            AfterID = m_nAfterID
        End Get
        Set(ByVal Value As Integer)
            m_nAfterID = Value
        End Set
    End Property

    Property GroupBrokenBefore() As Boolean
        Get
            GroupBrokenBefore = m_bGroupBrokenBefore
        End Get
        Set(ByVal Value As Boolean)
            m_bGroupBrokenBefore = Value
        End Set
    End Property
    Property GroupBrokenAfter() As Boolean
        Get
            GroupBrokenAfter = m_bGroupBrokenAfter
        End Get
        Set(ByVal Value As Boolean)
            m_bGroupBrokenAfter = Value
        End Set
    End Property

    Sub New()
        m_nType = UndoCmd.UndoCmdType.CtlProp
    End Sub

    Function Undo(ByRef xhash As Hashtable, ByRef xlist As ArrayList, ByVal xform As MFForm) As Boolean
        Dim xField As MFFormControl
        Dim xBef As MFFormControl
        Dim xbf As Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim xms As IO.MemoryStream
        Dim nIndex As Integer

        xField = xhash(m_nAfterID)
        xbf = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        xms = New IO.MemoryStream(m_baBefore)
        ' The restored control is a new object, not the one currently held in the list or
        ' hashtable.
        xBef = xbf.Deserialize(xms)
        xBef.SetForm(xform)

        ' replace the  field in the applicable table/list
        nIndex = xlist.IndexOf(xField)
        ' Inserting before removing keeps the position: for [A, B, C] with B at 1, Insert gives
        ' [A, X, B, C] and Remove gives [A, X, C]. xField must be in the list, because IndexOf's
        ' -1 would make Insert throw.
        xlist.Insert(nIndex, xBef)
        xlist.Remove(xField)
        ' Removing first lets BeforeID equal AfterID without Add throwing on a duplicate key.
        xhash.Remove(m_nAfterID)
        xhash.Add(m_nBeforeID, xBef)

        If xBef.Name = xField.Name Then
            Return False
        End If
        Return True
    End Function

    Function Redo(ByRef xhash As Hashtable, ByRef xlist As ArrayList, ByVal xform As MFForm) As Boolean
        Dim xField As MFFormControl
        Dim xAft As MFFormControl
        Dim xbf As Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim xms As IO.MemoryStream
        Dim nIndex As Integer

        ' Expects the before version to be filed under BeforeID, as Undo leaves it.
        xField = xhash(m_nBeforeID)
        xbf = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        xms = New IO.MemoryStream(m_baAfter)
        xAft = xbf.Deserialize(xms)
        xAft.SetForm(xform)

        ' replace the  field in the applicable table/list
        nIndex = xlist.IndexOf(xField)
        xlist.Insert(nIndex, xAft)
        xlist.Remove(xField)
        xhash.Remove(m_nBeforeID)
        xhash.Add(m_nAfterID, xAft)

        If xField.Name = xAft.Name Then
            Return False
        End If
        Return True

    End Function
End Class
