''' <summary>
''' Contract for a named tree that exposes its root node, an initialized flag and an update event.
''' </summary>
Public Interface IDocumentTree
    Property Name() As String
    ReadOnly Property RootNode() As IDocumentTreeNode
    ReadOnly Property IsInitialized() As Boolean
    Event DocumentTreeUpdated()
End Interface
