''' -----------------------------------------------------------------------------
''' <summary>
''' A named structure (used for linking information with UI elements or language constructs)
''' </summary>
''' <remarks>See class MiJSBuiltInFunctions for details of use</remarks>
''' -----------------------------------------------------------------------------
Public Class MiJSDocumentTreeNode
    Implements IDocumentTreeNode

    ''' <summary>The text returned for any function not parsed</summary>
    Private Const FUNCTION_UNPARSED = "function ? (?)"

    ''' <summary>The text returned for any variable not parsed</summary>
    Private Const VARIABLE_UNPARSED = "var ?"

    Private ReadOnly _isInitialized As Boolean
    ''' <summary>
    ''' Nothing means not yet evaluated; see IsBuiltIn.
    ''' </summary>
    Private _isBuiltIn As Boolean? = Nothing
    Private _isInUse As Boolean
    Private _nodeType As Integer
    Private _nodeText As String
    Private _children As List(Of IDocumentTreeNode)
    Private _toStringCache As String

    Public Sub New()
        MyBase.New()

        Children = New List(Of IDocumentTreeNode)
        ' Only the list constructor marks a node as initialized.
        _isInitialized = False
        IsInUse = False

        InvalidateStringCache()
    End Sub

    ''' <summary>
    ''' Creates a new managed node with the given children. The node is not marked as in use, 
    ''' and this class does not evaluate its children.
    ''' </summary>
    Public Sub New(Children As List(Of MiJSDocumentTreeNode))
        Me.New()
        _isInitialized = True

        ' Me is needed because the parameter shadows the property; the cast holds because Me.New()
        ' has just assigned a List.
        DirectCast(Me.Children, List(Of IDocumentTreeNode)).AddRange(Children)
    End Sub

    ''' <summary>
    ''' Creates a new managed node representing the given function type. It will not be considered 
    ''' in use in a tree.
    ''' </summary>
    ''' <param name="ParsingNode">The parse node to wrap.</param>
    Public Sub New(ParsingNode As ActiproSoftware.Text.Parsing.IAstNode, CurrentSnapshot As ActiproSoftware.Text.ITextSnapshot)
        Me.New(ParsingNode, CurrentSnapshot, False)
    End Sub
    ''' <summary>
    ''' Creates a new managed node.
    ''' </summary>
    ''' <param name="ParsingNode">The parse node to wrap.</param>
    Public Sub New(ParsingNode As ActiproSoftware.Text.Parsing.IAstNode, CurrentSnapshot As ActiproSoftware.Text.ITextSnapshot, InUse As Boolean)
        ' Wraps the whole parse subtree recursively before this node's own fields are set;
        ' children are always built with InUse False.
        Me.New(ParseChildData(ParsingNode, CurrentSnapshot))
        Me.DocumentStartOffset = ParsingNode.StartOffset
        Me.DocumentEndOffset = ParsingNode.EndOffset
        Me.NodeType = ParsingNode.Id
        Me.IsInUse = InUse

        Me.NodeText = ASTNodeToString(ParsingNode, CurrentSnapshot)
    End Sub

    ''' <summary>See IDocumentTreeNode interface definition for comments</summary>
    Public Property Children As IList(Of IDocumentTreeNode) Implements IDocumentTreeNode.Children
        Get
            Return _children
        End Get
        Set(value As IList(Of IDocumentTreeNode))
            _children = value
            InvalidateStringCache()
        End Set
    End Property

    ''' <summary>A value that indicate where the node starts offset from the start of the document (null if not set, not -1)</summary>
    Public Property DocumentStartOffset As Integer? Implements IDocumentTreeNode.DocumentStartOffset

    ''' <summary>A value that indicate where the node ends offset from the start of the document (null if not set, not -1)</summary>
    Public Property DocumentEndOffset As Integer? Implements IDocumentTreeNode.DocumentEndOffset

    ''' <summary>Returns an ImageSource handle representing the related icon of the function for IntelliPrompts</summary>
    Public ReadOnly Property Image As System.Windows.Media.ImageSource Implements IDocumentTreeNode.Image
        Get
            Dim imageProvider As ActiproSoftware.Windows.Controls.SyntaxEditor.IntelliPrompt.Implementation.CommonImageSourceProvider = Nothing

            ' These IDs must match those tested in ToString and the two parse functions; any other
            ' ID gets the field icon. A new provider is created on every read.
            Select Case NodeType
                Case 13017
                    imageProvider = New ActiproSoftware.Windows.Controls.SyntaxEditor.IntelliPrompt.Implementation.CommonImageSourceProvider(ActiproSoftware.Windows.Controls.SyntaxEditor.IntelliPrompt.Implementation.CommonImage.FunctionMember)

                Case 13042
                    imageProvider = New ActiproSoftware.Windows.Controls.SyntaxEditor.IntelliPrompt.Implementation.CommonImageSourceProvider(ActiproSoftware.Windows.Controls.SyntaxEditor.IntelliPrompt.Implementation.CommonImage.Variable)

                Case Else
                    imageProvider = New ActiproSoftware.Windows.Controls.SyntaxEditor.IntelliPrompt.Implementation.CommonImageSourceProvider(ActiproSoftware.Windows.Controls.SyntaxEditor.IntelliPrompt.Implementation.CommonImage.Field)
            End Select

            Return imageProvider.GetImageSource
        End Get
    End Property

    ''' <summary>
    ''' Tests the function to see if it is a built-in function of the interpreter 
    ''' </summary>
    Public ReadOnly Property IsBuiltIn As Boolean Implements IDocumentTreeNode.IsBuiltIn
        Get
            ' Computed once on first read and then kept; the property setters clear only the
            ' string cache, never this value. Matching uses the ToString text, so a node counts as
            ' built in when its signature equals a default item's, whatever its body.
            If _isBuiltIn Is Nothing Then
                For Each item In MiJSBuiltInFunctions.AllDefaultItems
                    _isBuiltIn = (ToString() = item.ToString)
                    If _isBuiltIn Then Exit For
                Next
            End If

            Return _isBuiltIn
        End Get
    End Property
    ''' <summary>
    ''' Stores if the node is in use
    ''' </summary>
    Public Property IsInUse As Boolean Implements IDocumentTreeNode.IsInUse
        Get
            Return _isInUse
        End Get
        Set(value As Boolean)
            _isInUse = value
            InvalidateStringCache()
        End Set
    End Property

    ''' <summary>
    ''' Gets the parse node type that represents this node.
    ''' </summary>
    ''' <remarks>This corresponds to the ActiproSoftware.Text.Parsing.IAstNode.Id value of the parse tree this path element represents</remarks>
    Public Property NodeType As Integer Implements IDocumentTreeNode.NodeType
        Get
            Return _nodeType
        End Get
        Set(value As Integer)
            _nodeType = value
            InvalidateStringCache()
        End Set
    End Property

    ''' <summary>
    ''' The source text the node is associated with
    ''' </summary>
    Public Property NodeText As String Implements IDocumentTreeNode.NodeText
        Get
            Return _nodeText
        End Get
        Set(value As String)
            _nodeText = value
            InvalidateStringCache()
        End Set
    End Property

    ''' <summary>
    ''' Returns a string explaining the very basics of the content of this node. This is not valid 
    ''' code but gives a basic identification of the possible contents and this node.
    ''' </summary>
    Public ReadOnly Property NodeSignatureText As String Implements IDocumentTreeNode.NodeSignatureText
        Get
            Return ToString()
        End Get
    End Property

    ''' <summary>Returns True if the instance was created from a list of children</summary>
    Public ReadOnly Property IsInitialized As Boolean Implements IDocumentTreeNode.IsInitialized
        Get
            Return _isInitialized
        End Get
    End Property

    ''' <summary>Returns the code string value of the function without whitespace insignificance</summary>
    Public Overrides Function ToString() As String
        ' VB string equality treats Nothing as equal to String.Empty, so both an unset and an
        ' invalidated cache rebuild here. An empty result is never kept and is rebuilt on every
        ' call.
        If _toStringCache = String.Empty Then
            Dim value As New Text.StringBuilder

            Select Case NodeType
                Case 13017
                    value.Append(ParseFunctionDeclaration)

                Case 13042
                    value.Append(ParseVariableStatement)

                Case Else
                    value.Append(NodeText)

            End Select

            _toStringCache = value.ToString
        End If

        Return _toStringCache
    End Function
    ''' <summary>Returns the code string value of the function without whitespace insignificance</summary>
    Public Overloads Function ToString(FullTree As Boolean) As String
        ' The top-level node is indented one space.
        Return ToString(FullTree, 1)
    End Function
    ''' <summary>Returns the code string value of the function and its children if FullTree is true</summary>
    ''' <param name="FullTree">True if the string value returned is to contain the contents of its children</param>
    ''' <param name="IndentLevel">The indentation level of this node; each child is indented one level further.</param>
    Public Overloads Function ToString(FullTree As Boolean, IndentLevel As Integer) As String
        If FullTree Then
            Dim treeString As New Text.StringBuilder
            Dim tabCount As New Text.StringBuilder

            ' One space per level, not a tab: level 1 gives one leading space, its children two.
            For i As Integer = 1 To IndentLevel
                tabCount.Append(" ")
            Next
            ' NodeText must not be Nothing here. Split uses Environment.NewLine, so lines
            ' separated by a bare line feed stay one line.
            For Each line In NodeText.Split({Environment.NewLine}, StringSplitOptions.None)
                treeString.AppendLine(tabCount.ToString & line)
            Next

            ' Every child must be a MiJSDocumentTreeNode or this cast throws InvalidCastException.
            For Each child As MiJSDocumentTreeNode In Children
                treeString.Append(child.ToString(True, IndentLevel + 1))
            Next

            Return treeString.ToString
        Else
            Return ToString()
        End If
    End Function

    ''' <summary>Tells the class to regenerate the cached string when called next</summary>
    Private Sub InvalidateStringCache()
        _toStringCache = String.Empty
    End Sub

    ''' <summary>
    ''' Function for converting the function declaration (the parse tree structure) into a 
    ''' UI displayable string. This is not a valid Javascript declaration but is able to be 
    ''' read.
    ''' </summary>
    Private Function ParseFunctionDeclaration() As String
        If NodeType = 13017 Then
            ' Keeps everything up to and including the first ")", so "function add(a, b) { return
            ' a + b; }" becomes "function add(a, b)". Text with no ")" yields FUNCTION_UNPARSED.
            Dim match = System.Text.RegularExpressions.Regex.Match(NodeText, "^[^)]*?[)]")

            If match.Success Then
                Return match.Value
            Else
                Return FUNCTION_UNPARSED
            End If
        Else
            Throw New InvalidOperationException("Cannot return a parsed function for node ID" & NodeType.ToString)
        End If
    End Function
    ''' <summary>
    ''' Function for converting the variable statement (the parse tree structure) into a 
    ''' UI displayable string. This is not a valid Javascript declaration but is able to be 
    ''' read.
    ''' </summary>
    Private Function ParseVariableStatement() As String
        If NodeType = 13042 Then
            ' Group 1 is "var" plus the name up to the first "=", ";" or whitespace, so "  var
            ' count = 5;" becomes "var count". Text not starting with "var" after leading
            ' whitespace yields VARIABLE_UNPARSED.
            Dim match = System.Text.RegularExpressions.Regex.Match(NodeText, "^\s*(var\s*[^=;\s]*)")

            If match.Success Then
                Return match.Groups(1).Value
            Else
                Return VARIABLE_UNPARSED
            End If
        Else
            Throw New InvalidOperationException("Cannot return a parsed variable for node ID " & NodeType.ToString)
        End If
    End Function

    ''' <summary>
    ''' Looks into the structure of the given parent node for the item nearest to its children without going deeper 
    ''' than the given node type. NOTE: This only returns the item that represents the closest search path. This function 
    ''' will not return a breadth of items. OPTIMALLY, this function will produce trees of length X where all branches end 
    ''' in the desired NodeID.
    ''' </summary>
    ''' <param name="ParentNode">the node to search for the NodeID descendent within</param>
    ''' <param name="NodeID">The parse node ID to look for</param>
    ''' <returns>The first node of NodeID type encountered in the ParentNode breadth</returns>
    Public Shared Function DrillDownToClosestMatchingNodeID(ParentNode As MiJSDocumentTreeNode, NodeID As Integer) As MiJSDocumentTreeNode
        Dim parsedResult As MiJSDocumentTreeNode = Nothing

        ' Depth-first, pre-order: the first match among the children or their descendants wins.
        ' ParentNode itself is never tested, and Nothing is returned when no descendant matches.
        ' Each child must be a MiJSDocumentTreeNode or the loop cast throws.
        For Each item As MiJSDocumentTreeNode In ParentNode.Children
            If item.NodeType = NodeID Then
                parsedResult = item
                Exit For
            Else
                parsedResult = DrillDownToClosestMatchingNodeID(item, NodeID)

                If parsedResult IsNot Nothing AndAlso parsedResult.NodeType = NodeID Then Exit For
            End If
        Next

        Return parsedResult
    End Function

    ''' <summary>
    ''' Used to create the root node of a parsed syntax tree.
    ''' </summary>
    Public Shared Function GetDefaultRootNode() As MiJSDocumentTreeNode
        ' NodeType stays 0, so ToString returns "Root Node" and Image returns the field icon.
        Return New MiJSDocumentTreeNode With {
            .DocumentStartOffset = 0,
            .DocumentEndOffset = 0,
            .NodeText = "Root Node"
        }
    End Function
    ''' <summary>
    ''' A recursive function to generate a tree of the given node type using the provided tree as a starting point. This is where some filtering takes place, 
    ''' eliminating identical calls to the same function bodies.
    ''' </summary>
    ''' <param name="ParentNode">the branch to look for the given NodeID to add as a subchild.</param>
    ''' <param name="NodeIDs">The parse node ID to look for</param>
    ''' <returns>True if the ParentNode or its children can either be IDs or contain IDs in their children at some point. This is how we know whether to build parents or not.</returns>
    Public Shared Function GetTreeOfTypes(ParentNode As MiJSDocumentTreeNode, NodeIDs() As Integer, Recursive As Boolean, ByRef BuiltTree As MiJSDocumentTreeNode, MarkAllInUse As Boolean) As Boolean
        ' Non-matching nodes are skipped and their matching descendants are attached to the
        ' nearest matching ancestor's copy, or to the root. Example: Function A, then Block, then
        ' Variable x, with both IDs sought, yields Root Node, then A, then x. Returns False when
        ' ParentNode is Nothing.
        Dim MatchFound As Boolean = False

        If ParentNode IsNot Nothing Then
            ' if this is the first call and there is no tree provided, init the resources needed
            If BuiltTree Is Nothing Then BuiltTree = GetDefaultRootNode()

            Dim AddedNode As MiJSDocumentTreeNode

            ' If the current parent is one we seek, make sure we're pointing to it (the scan begins with the top-of-tree here).
            If NodeIDs.Contains(ParentNode.NodeType) Then
                ' make note of the fact we have an ID extraction that is appropriate for this thread
                MatchFound = True

                ' Add the missing ID as a child to the parent
                AddedNode = New MiJSDocumentTreeNode
                ' Only fields are copied, not Children, so the copy starts empty and collects just
                ' the matching descendants found below.
                AddedNode.DocumentStartOffset = ParentNode.DocumentStartOffset
                AddedNode.DocumentEndOffset = ParentNode.DocumentEndOffset
                ' Reading IsBuiltIn here computes and caches it on the source node; the copy gets
                ' the value directly and is not matched again.
                AddedNode._isBuiltIn = ParentNode.IsBuiltIn
                AddedNode.NodeType = ParentNode.NodeType
                ' IIf evaluates both branches and returns Object, which is converted to Boolean on
                ' assignment.
                AddedNode.IsInUse = IIf(MarkAllInUse, True, ParentNode.IsInUse)
                AddedNode.NodeText = ParentNode.NodeText
                BuiltTree.Children.Add(AddedNode)

            Else
                ' The item is not needed, but the children it has might be; therefore we begin the recursion.
                AddedNode = BuiltTree
            End If

            ' With Recursive False only ParentNode itself is tested.
            If Recursive Then
                For Each item As MiJSDocumentTreeNode In ParentNode.Children
                    ' Call a pass into the function and use the return value to know if the given thread 
                    ' of categories needs to be created.
                    If GetTreeOfTypes(item, NodeIDs, Recursive, AddedNode, MarkAllInUse) Then MatchFound = True
                Next
            End If
        End If

        Return MatchFound
    End Function

    ''' <summary>
    ''' Function for converting the parse tree structure into a simple child array for display
    ''' </summary>
    Private Shared Function ParseChildData(ParsingData As ActiproSoftware.Text.Parsing.IAstNode, ByRef CurrentSnapshot As ActiproSoftware.Text.ITextSnapshot) As List(Of MiJSDocumentTreeNode)
        Dim returnValue As New List(Of MiJSDocumentTreeNode)

        If ParsingData.HasChildren Then
            For Each item In ParsingData.Children
                returnValue.Add(New MiJSDocumentTreeNode(item, CurrentSnapshot))
            Next
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns the given node as a string. If the document is given, the string is pulled directly from 
    ''' the document.
    ''' </summary>
    ''' <param name="Node">The node to transpose into a string.</param>
    Private Shared Function ASTNodeToString(Node As ActiproSoftware.Text.Parsing.IAstNode, ByRef CurrentSnapshot As ActiproSoftware.Text.ITextSnapshot) As String
        ' If either offset is missing NodeText is empty, which ToString never caches for nodes
        ' that are neither functions nor variables.
        If Node.StartOffset IsNot Nothing AndAlso Node.EndOffset IsNot Nothing Then
            ' The length is End minus Start, so a node spanning offsets 10 to 25 reads 15
            ' characters starting at 10.
            Return CurrentSnapshot.GetMergedBufferReader.GetSubstring(Node.StartOffset, Node.EndOffset - Node.StartOffset)
        Else
            Return String.Empty
        End If
    End Function

End Class

''' <summary>
''' Sub-class allowing for a <seealso cref="MiJSDocumentTreeNode"/> instance to be used
''' as a key in collection types that require this comparer (dictionary, hashtable, etc...)
''' </summary>
''' <remarks>This is used with a MiJSDocumentTreeNode's <seealso cref="MiJSDocumentTreeNode.ToString">ToString() 
''' value, so careful consideration should be used when using this comparer.</remarks>
Public Class MiJSDocumentTreeNodeStringComparer
    Implements System.Collections.Generic.IEqualityComparer(Of MiJSDocumentTreeNode)

    Public Function Equals(x As MiJSDocumentTreeNode, y As MiJSDocumentTreeNode) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of MiJSDocumentTreeNode).Equals
        ' Nodes are equal when their display text is, so two different functions with the same
        ' signature, or two "var x" statements in different scopes, collide. Neither argument may
        ' be Nothing.
        Return x.ToString = y.ToString
    End Function

    Public Function GetHashCode(product As MiJSDocumentTreeNode) As Integer Implements System.Collections.Generic.IEqualityComparer(Of MiJSDocumentTreeNode).GetHashCode
        ' The hash comes from the same text as Equals, so equal nodes always hash alike.
        Return product.ToString.GetHashCode
    End Function

End Class
