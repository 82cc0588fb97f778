' Builds a tree of XMLInstanceElement nodes that mirrors a schema Element, and keeps it consistent
' across activation changes and serialization. The two-argument constructor resets the shared
' xpath table, sets the previous tree only while BuildTree runs, then clears it, so the old tree's
' instance counts can size repeated groups. In a choice, only the first alternative is built
' active, and RSetActive applies the same rule later. PreSerialize and PostSerialize must bracket
' serialization: the first clears every TrueParent back-link and the second rebuilds them from the
' child lists.
Imports TalroVel.MiForms.Schema

<Serializable()> Public Class XMLInstanceTree

    Private _xroot As XMLInstanceElement
Public Property Root() As XMLInstanceElement
        Get
            Return _xroot
        End Get
        Set(ByVal Value As XMLInstanceElement)
            _xroot = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared by every instance and keyed by xpath, each entry holds the names recorded in call
    ''' order. The two-argument constructor replaces it, so GetXpathCount depends on that
    ''' constructor having run.
    ''' </summary>
    Private Shared _xXPathCount As Hashtable
    ''' <summary>
    ''' Holds a value only during the constructor's BuildTree call, so later BuildTree calls ignore
    ''' old counts.
    ''' </summary>
    Private _XOldTree As XMLInstanceTree = Nothing


    ''' <summary>
    ''' Appends strName to the list for strXpath. nSeqNum becomes the list length after the append,
    ''' and nInstanceNum counts the entries equal to strName. For example, the calls ("/a","x"),
    ''' ("/a","y") and ("/a","x") give the third call seq 3 and instance 2.
    ''' </summary>
    Public Shared Sub GetXpathCount(ByVal strXpath As String, ByVal strName As String, ByRef nSeqNum As Integer, ByRef nInstanceNum As Integer)
        Dim values As ArrayList
        If _xXPathCount.Contains(strXpath) Then
            values = DirectCast(_xXPathCount(strXpath), ArrayList)
            values.Add(strName)
            nSeqNum = values.Count
            nInstanceNum = 0
            For Each strName2 As String In values
                If strName2 = strName Then nInstanceNum += 1
            Next
        Else
            values = New ArrayList()
            values.Add(strName)
            _xXPathCount.Add(strXpath, values)
            nSeqNum = 1
            nInstanceNum = 1
        End If
    End Sub
    ''' <summary>
    ''' Loops thru all children of xie for a match on xpath. Matches at the
    ''' next "higher" level count as multiple instances, but matches "deeper" in the
    ''' tree are not counted. (Added this to make copied groups work properly, must count
    ''' instances of multiple children per group)
    ''' </summary>
    Public Function FindByXPathOrID(ByVal xie As XMLInstanceElement, ByVal strXPath As String, ByVal strID As String) As Integer
        Dim nCount As Integer = 0
        ' Only the starting node is tested by xpath here. Its children are tested by ID first, and
        ' a child that matches by ID counts once without its subtree being searched.
        If xie.Simple AndAlso xie.XPath = strXPath Then
            Return 1
        End If
        For Each xieChild As XMLInstanceElement In xie.Children
            If strID = xieChild.ID Then
                nCount += 1
            Else
                nCount += FindByXPathOrID(xieChild, strXPath, strID)
            End If
        Next
        Return nCount
    End Function
    ''' <summary>
    ''' Creates the instance for xse under xie, then adds Max(1, MinOccurs) instances of each schema
    ''' child, so optional elements still get one. That count is raised to the old tree's count when
    ''' it is above the minimum and no more than MaxOccurs. For example, with Min 0, Max 5 and old
    ''' count 3, three instances are built; with an old count of 7 it stays 1.
    ''' </summary>
    Public Function BuildTree(ByVal xie As XMLInstanceElement, ByVal xse As Element, _
                              Optional ByVal nSeqNum As Integer = 1, Optional ByVal bActive As Boolean = True) As XMLInstanceElement

        Dim intI As Integer
        Dim xieChild As XMLInstanceElement
        Dim nInstanceCount As Integer

        'New code
        xieChild = Nothing
        Try
            xieChild = New XMLInstanceElement(xie, xse, 0)
        Catch ex As Exception
            Utils.DumpException(ex)
        End Try

        xieChild.Active = bActive
        'Restricted this to complex types to fix ET-542
        If TypeOf xse.Type Is SimpleType Then
            'do nothing
        ElseIf TypeOf xse.Type Is ComplexType Then

            ' intI is passed to each child as its sequence number and rises once per schema child,
            ' not once per instance, so repeated instances share a number.
            intI = 0
            For Each xseChild As Element In xse.Elements
                Dim intMin As Integer = CType(Math.Max(1, xseChild.MinOccurs), Integer)
                If _XOldTree IsNot Nothing Then 'handle copied groups
                    nInstanceCount = _XOldTree.FindByXPathOrID(_XOldTree.Root, xseChild.XPath, xseChild.ID)
                    If nInstanceCount > intMin And nInstanceCount <= xseChild.MaxOccurs Then intMin = nInstanceCount
                End If
                For intK As Integer = 1 To intMin
                    xieChild.Children.Add(BuildTree(xieChild, xseChild, intI, bActive))
                Next
                intI = intI + 1
            Next
        ElseIf TypeOf xse Is Choice Then
            intI = 0
            For Each xseChild As Element In xse.Elements
                Dim intMin As Integer = CType(Math.Max(1, xseChild.MinOccurs), Integer)
                If _XOldTree IsNot Nothing Then 'handle copied groups
                    nInstanceCount = _XOldTree.FindByXPathOrID(_XOldTree.Root, xseChild.XPath, xseChild.ID)
                    If nInstanceCount > intMin And nInstanceCount <= xseChild.MaxOccurs Then intMin = nInstanceCount
                End If
                ' Once the parent is active, the first alternative keeps True and every later one
                ' is built False. After bActive turns False this test fails, so it stays False for
                ' the rest of the loop.
                If bActive Then
                    If intI > 0 Then
                        bActive = False
                    Else
                        bActive = True
                    End If
                End If
                For intK As Integer = 1 To intMin
                    xieChild.Children.Add(BuildTree(xieChild, xseChild, intI, bActive))
                Next
                intI = intI + 1
            Next
        ElseIf TypeOf xse Is Sequence Then
            For Each xseChild As Element In xse.Elements
                Dim intMin As Integer = CType(Math.Max(1, xseChild.MinOccurs), Integer)
                If _XOldTree IsNot Nothing Then 'handle copied groups
                    nInstanceCount = _XOldTree.FindByXPathOrID(_XOldTree.Root, xseChild.XPath, xseChild.ID)
                    If nInstanceCount > intMin And nInstanceCount <= xseChild.MaxOccurs Then intMin = nInstanceCount
                End If
                For intK As Integer = 1 To intMin
                    xieChild.Children.Add(BuildTree(xieChild, xseChild, intI, bActive))
                Next
            Next
        ElseIf TypeOf xse Is All Then
            For Each xseChild As Element In xse.Elements
                Dim intMin As Integer = CType(Math.Max(1, xseChild.MinOccurs), Integer)
                If _XOldTree IsNot Nothing Then 'handle copied groups
                    nInstanceCount = _XOldTree.FindByXPathOrID(_XOldTree.Root, xseChild.XPath, xseChild.ID)
                    If nInstanceCount > intMin And nInstanceCount <= xseChild.MaxOccurs Then intMin = nInstanceCount
                End If
                For intK As Integer = 1 To intMin
                    xieChild.Children.Add(BuildTree(xieChild, xseChild, intI, bActive))
                Next
            Next
        End If
        Return xieChild
    End Function

    Public Function DeepCopy( _
                   ByVal xparent As XMLInstanceElement, _
                   ByVal xieorig As XMLInstanceElement, _
                   ByVal xieorigParent As XMLInstanceElement) As XMLInstanceElement

        Dim xie As XMLInstanceElement


        ' Copies the schema element, sequence number and Active flag. The recursion ends at simple
        ' nodes, and children are attached to the new node, not the original.
        xie = New XMLInstanceElement(xparent, xieorig.SchemaElement, xieorig.SequenceNumber)
        xie.Active = xieorig.Active

        If xieorig.Simple Then
            'end of recursion
        Else
            For Each xieOrigChild As XMLInstanceElement In xieorig.Children
                xie.Children.Add(DeepCopy(xie, xieOrigChild, xieorig))
            Next
        End If
        Return xie
    End Function 'DeepCopy

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Starts a fresh shared xpath table for each tree built this way. The old tree is cleared
    ''' after the build so it is not held or reused.
    ''' </summary>
    Public Sub New(ByVal xse As Element, ByVal xoldtree As XMLInstanceTree)
        _xXPathCount = New Hashtable
        _XOldTree = xoldtree
        _xroot = BuildTree(Nothing, xse)
        _XOldTree = Nothing
    End Sub

    Public Sub PrintTree()
        RPrintTree(_xroot)
    End Sub

    ''' <summary>
    ''' Indents each level by four more spaces. Simple nodes also log their template, their date
    ''' format when it is non-empty, and the chosen control type.
    ''' </summary>
    Private Sub RPrintTree(ByVal xie As XMLInstanceElement, Optional ByVal strIndent As String = "")

        Dim CPT As ControlTypePriority
        Dim xieChild As XMLInstanceElement

        LogLine(strIndent & xie.Name & " (" & xie.XPath & ")")
        If xie.Simple Then
            LogLine(strIndent & "    TextFieldTemplate: " & xie.TextFieldTemplate)
            If xie.DateTimeFormat <> "" Then LogLine(strIndent & "    DateTimeFormat: " & xie.DateTimeFormat)
            CPT = xie.SelectedControlType
            LogLine(strIndent & "    top field choice: " & CPT.ControlType.ToString)

        End If
        For Each xieChild In xie.Children
            RPrintTree(xieChild, strIndent & "    ")
        Next

    End Sub

    ''' <summary>
    ''' Sets the flag on xie, then recurses. Under a choice node, only the first child receives True
    ''' and every later child receives False, while False always spreads to the whole subtree.
    ''' </summary>
    Public Sub RSetActive(ByVal xie As XMLInstanceElement, ByVal bValue As Boolean)

        Dim xieChild As XMLInstanceElement
        Dim nCount As Integer = 0

        xie.Active = bValue
        For Each xieChild In xie.Children
            If bValue And xie.IsChoice And nCount > 0 Then bValue = False
            RSetActive(xieChild, bValue)
            nCount += 1
        Next

    End Sub

    ''' <summary>
    ''' Clears TrueParent on every node, so until PostSerialize runs, nodes keep only their child
    ''' links.
    ''' </summary>
    Public Sub PreSerialize()
        If _xroot Is Nothing Then
            Return
        End If
        RemoveCircularReferences(_xroot)
    End Sub 'PreSerialize
    Private Sub RemoveCircularReferences(ByVal xie As XMLInstanceElement)
        Dim xieChild As XMLInstanceElement
        xie.TrueParent = Nothing

        For Each xieChild In xie.Children
            RemoveCircularReferences(xieChild)
        Next

    End Sub 'RemoveCircularReferences


    Public Sub PostSerialize()
        If _xroot Is Nothing Then
            Return
        End If
        RestoreCircularReferences(Nothing, _xroot)
    End Sub 'PostSerialize
    ''' <summary>
    ''' Walks top-down, so a parent's TrueParent is restored before its children are visited. A
    ''' nested-particle parent is skipped by linking the child to that parent's own TrueParent
    ''' instead. The root keeps Nothing.
    ''' </summary>
    Private Sub RestoreCircularReferences(ByVal xparent As XMLInstanceElement, ByVal xie As XMLInstanceElement)
        Dim xieChild As XMLInstanceElement

        If Not xparent Is Nothing Then
            If xparent.IsNestedParticle Then
                xparent = xparent.TrueParent
            End If
            xie.TrueParent = xparent
        End If
        For Each xieChild In xie.Children
            RestoreCircularReferences(xie, xieChild)
        Next
    End Sub 'RestoreCircularReferences


End Class
