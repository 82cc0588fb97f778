''' <summary>
''' Node contract with nullable document start and end offsets, a settable child list, node text and
''' signature text, an image, and built-in, in-use and initialized flags.
''' </summary>
Public Interface IDocumentTreeNode
    ReadOnly Property IsBuiltIn() As Boolean
    Property IsInUse() As Boolean
    Property NodeType() As Integer
    Property DocumentStartOffset() As Integer?
    Property DocumentEndOffset() As Integer?
    Property Children() As IList(Of IDocumentTreeNode)
    ReadOnly Property Image() As System.Windows.Media.ImageSource
    Property NodeText() As String
    ReadOnly Property NodeSignatureText() As String
    ReadOnly Property IsInitialized() As Boolean
End Interface
