''' <summary>
''' Base of the undo records; each subclass constructor sets m_nType so that Type reports which kind
''' of record it is.
''' </summary>
Public Class UndoCmd

    Enum UndoCmdType
        CtlProp
        BreakGroup
        UnbreakGroup
    End Enum

    Protected m_nType As UndoCmdType
    ReadOnly Property Type() As UndoCmdType
        Get
            Type = m_nType
        End Get
    End Property

End Class
