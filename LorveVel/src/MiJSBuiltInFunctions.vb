' Builds the starter JavaScript event handlers for a form script and maintains the
' marker-delimited block that wires those handlers to event names. A shared constructor runs each
' DefaultItems value through GetDefaultItem, GetDefaultItemCode and the two node builders, turning
' it into a detached syntax-tree node. The listing properties read the shared map that this fills.
' EventWireupFromDefaults writes a wireup block between the begin and end markers, keeping
' disabled handlers as commented lines. ReplaceEventWireup swaps such a block into an existing
' script. TryUpgradeLegacyEventsToNew converts an older unmarked list by keeping its non-built-in
' entries and then calling those two in turn.
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class MiJSBuiltInFunctions
    ''' <summary>
    ''' Prefix, trailing space included, put in front of a wireup line to disable it inside the
    ''' generated block.
    ''' </summary>
    Public Const JS_COMMENT$ = "// "

    ''' <summary>
    ''' Matches line start, optional whitespace, three slashes and optional whitespace. So the regex
    ''' forms of the markers accept "/// !BEGIN_AUTO_EVENTS", while the literal forms below accept
    ''' only the unspaced spelling.
    ''' </summary>
    Public Const JS_SPECIAL_COMMENT_REG$ = "^\s*///\s*"
    Public Const JS_SPECIAL_COMMENT$ = "///"

    ''' <summary>
    ''' The class [^$] means any character except a literal dollar sign, line breaks included. It is
    ''' taken lazily up to the nearest end-of-line position under Multiline, so the marker patterns
    ''' absorb any trailing text on the marker line.
    ''' </summary>
    Public Const JS_EOL_REG$ = "[^$]*?$"

    Private Const AUTO_EVENTS_BEGIN_REG$ = JS_SPECIAL_COMMENT_REG & "!BEGIN_AUTO_EVENTS" & JS_EOL_REG
    Private Const AUTO_EVENTS_END_REG$ = JS_SPECIAL_COMMENT_REG & "!END_AUTO_EVENTS" & JS_EOL_REG

    Private Const AUTO_EVENTS_BEGIN$ = JS_SPECIAL_COMMENT & "!BEGIN_AUTO_EVENTS"
    Private Const AUTO_EVENTS_END$ = JS_SPECIAL_COMMENT & "!END_AUTO_EVENTS"

    ''' <summary>
    ''' Three groups: the text up to and through the begin marker, the text after it, and the end
    ''' marker with what follows. Without RegexOptions.Singleline the bare .* parts stop at a line
    ''' break.
    ''' </summary>
    Public Const AUTO_EVENT_FULL_MATCH$ = "(.*" & AUTO_EVENTS_BEGIN_REG & ")" & "(.*)" & "(" & AUTO_EVENTS_END_REG & ".*)"

    ''' <summary>
    ''' Legacy scripts have no markers. This finds a line starting with "setForm:", exactly one
    ''' whitespace character and "setForm,", and takes everything after it up to, but not including,
    ''' the next closing brace.
    ''' </summary>
    Public Const AUTO_EVENT_FULL_MATCH_LEGACY$ = "^\s*setForm:\ssetForm,[^}]*"

    ''' <summary>
    ''' LowercaseFormSetter, UppercaseFormSetter and varD produce only variable declarations and
    ''' have no event entry. The other eleven values each have a wireup in GetDefaultEventWireUp.
    ''' </summary>
    Public Enum DefaultItems
        MFAutoValidation
        MFValidate
        MFAfterOpen
        MFAfterSetData
        MFAfterInkAdded
        MFBeforePageChange
        MFAfterPageChange
        LowercaseFormSetter
        UppercaseFormSetter
        setForm
        varD
        MFBeforeSectionChange
        MFAfterSectionChange
        MFBeforeDiscard
    End Enum

    ''' <summary>
    ''' Keyed by enum value and holding one detached node per item once the shared constructor has
    ''' run; all the listing properties below read it.
    ''' </summary>
    Shared _defaultItemMap As New Dictionary(Of DefaultItems, MiJSDocumentTreeNode)

    ''' <summary>
    ''' Runs before the first use of any shared member. Any enum value that GetDefaultItem sent to
    ''' Case Else would be stored here as Nothing.
    ''' </summary>
    Shared Sub New()
        For Each val As DefaultItems In [Enum].GetValues(GetType(DefaultItems))
            _defaultItemMap.Add(val, GetDefaultItem(val))
        Next
    End Sub

    Public Shared Function GetDefaultItem(Item As DefaultItems) As MiJSDocumentTreeNode
        ' Function items become FunctionExpression trees named after their JavaScript handler and
        ' carrying its parameter. The three declaration items become VariableStatement nodes.
        Select Case Item
            Case DefaultItems.MFAutoValidation
                Return BuildUnattachedFunctionNode("MFAutoValidate", GetDefaultItemCode(Item), "triggeringField")
            Case DefaultItems.MFValidate
                Return BuildUnattachedFunctionNode("MFValidate", GetDefaultItemCode(Item), "triggeringField")
            Case DefaultItems.MFAfterOpen
                Return BuildUnattachedFunctionNode("MFAfterOpen", GetDefaultItemCode(Item))
            Case DefaultItems.MFAfterSetData
                Return BuildUnattachedFunctionNode("MFAfterSetData", GetDefaultItemCode(Item), "fieldName")
            Case DefaultItems.MFAfterInkAdded
                Return BuildUnattachedFunctionNode("MFAfterInkAdded", GetDefaultItemCode(Item), "fieldName")
            Case DefaultItems.MFBeforePageChange
                Return BuildUnattachedFunctionNode("MFBeforePageChange", GetDefaultItemCode(Item), "pageTo")
            Case DefaultItems.MFAfterPageChange
                Return BuildUnattachedFunctionNode("MFAfterPageChange", GetDefaultItemCode(Item), "pageFrom")
            Case DefaultItems.MFBeforeSectionChange
                Return BuildUnattachedFunctionNode("MFBeforeSectionChange", GetDefaultItemCode(Item), "sectionTo")
            Case DefaultItems.MFAfterSectionChange
                Return BuildUnattachedFunctionNode("MFAfterSectionChange", GetDefaultItemCode(Item), "sectionFrom")
            Case DefaultItems.MFBeforeDiscard
                Return BuildUnattachedFunctionNode("MFBeforeDiscard", GetDefaultItemCode(Item))
            Case DefaultItems.setForm
                Return BuildUnattachedFunctionNode("setForm", GetDefaultItemCode(Item), "formInstance")
            Case DefaultItems.varD
                Return BuildUnattachedVariableNode("d", GetDefaultItemCode(Item))
            Case DefaultItems.LowercaseFormSetter
                Return BuildUnattachedVariableNode("_form", GetDefaultItemCode(Item))
            Case DefaultItems.UppercaseFormSetter
                Return BuildUnattachedVariableNode("_Form", GetDefaultItemCode(Item))
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Multi-line bodies go through ArrayToLines, so each of their lines, the last included, ends
    ''' in a newline. The three declaration items are single lines with no newline.
    ''' </summary>
    Public Shared Function GetDefaultItemCode(Item As DefaultItems) As String
        Select Case Item
            Case DefaultItems.MFAutoValidation
                Return ArrayToLines(
                    "// Region auto validation",
                    "function MFAutoValidate(triggeringField) {",
                    "",
                    "}",
                    "// End Region"
                )
            Case DefaultItems.MFValidate
                Return ArrayToLines(
                    "// Add validation rules here",
                    "function MFValidate(triggeringField) {",
                    "",
                    "}"
                )
            Case DefaultItems.MFAfterOpen
                Return ArrayToLines(
                    "// Triggered when the form is opened",
                    "function MFAfterOpen() {",
                    "",
                    "}"
                )
            Case DefaultItems.MFAfterSetData
                Return ArrayToLines(
                    "// Triggered when a field's value changes",
                    "function MFAfterSetData(fieldName) {",
                    "",
                    "}"
                )
            Case DefaultItems.MFAfterInkAdded
                Return ArrayToLines(
                    "// Triggered when a field gains ink",
                    "function MFAfterInkAdded(fieldName) {",
                    "",
                    "}"
                )
            Case DefaultItems.MFBeforePageChange
                ' The default return of false keeps a fresh handler from cancelling the page
                ' change; MFBeforeDiscard below returns true so discard is not blocked.
                Return ArrayToLines(
                    "// Triggered before a page change occurs",
                    "// Return ""true"" to cancel this event, or ""false"" otherwise.",
                    "function MFBeforePageChange(pageTo) {",
                    "",
                    "  return false;",
                    "}"
                )
            Case DefaultItems.MFAfterPageChange
                Return ArrayToLines(
                    "// Triggered after a page change occurs",
                    "function MFAfterPageChange(pageFrom) {",
                    "",
                    "}"
                )
            Case DefaultItems.MFBeforeSectionChange
                Return ArrayToLines(
                    "// Triggered before a section change occurs",
                    "// Return ""true"" to cancel this event, or ""false"" otherwise.",
                    "function MFBeforeSectionChange(sectionTo) {",
                    "",
                    "  return false;",
                    "}"
                )
            Case DefaultItems.MFAfterSectionChange
                Return ArrayToLines(
                    "// Triggered after a section change occurs",
                    "function MFAfterSectionChange(sectionFrom) {",
                    "",
                    "}"
                )
            Case DefaultItems.MFBeforeDiscard
                Return ArrayToLines(
                    "// Triggered before discard occurs. Return true to allow discard, false to prevent it",
                    "function MFBeforeDiscard() {",
                    "",
                    "  return true;",
                    "}"
                )
            Case DefaultItems.setForm
                ' Assigns both _Form and _form, the two names declared by UppercaseFormSetter and
                ' LowercaseFormSetter.
                Return ArrayToLines(
                    "function setForm(formInstance)",
                    "{",
                    "_Form = formInstance;",
                    "_form = formInstance;",
                    "",
                    "}"
                )
            Case DefaultItems.LowercaseFormSetter
                Return "var _form;"
            Case DefaultItems.UppercaseFormSetter
                Return "var _Form;"
            Case DefaultItems.varD
                Return "var d = this.length - pattern.length;"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Names that GetDefaultItemFromString gives Nothing for are dropped. MFAutoValidation and
    ''' setForm are then appended with no duplicate check, so they appear twice if the conversion
    ''' already produced them.
    ''' </summary>
    Public Shared Function GetDefaultItemsFromStrings(ItemStrings As String()) As DefaultItems()
        Dim ItemsIn As New List(Of DefaultItems)()
        For Each item In ItemStrings
            Dim type = GetDefaultItemFromString(item)
            If type IsNot Nothing Then
                ItemsIn.Add(type)
            End If
        Next
        '' Always add setForm and MFAutoValidation
        ItemsIn.Add(DefaultItems.MFAutoValidation)
        ItemsIn.Add(DefaultItems.setForm)
        Return ItemsIn.ToArray()
    End Function
    ''' <summary>
    ''' Returns a new array on each call, in the map's enumeration order.
    ''' </summary>
    Public Shared ReadOnly Property AllDefaultItems As MiJSDocumentTreeNode()
        Get
            Return _defaultItemMap.Values.ToArray()
        End Get
    End Property

    Public Shared ReadOnly Property AllManualDefaultItems As MiJSDocumentTreeNode()
        Get
            Return AllManualDefaultItemTypes.Select(Function(x) _defaultItemMap(x)).ToArray()
        End Get
    End Property

    Public Shared ReadOnly Property AllDefaultItemTypes As DefaultItems()
        Get
            Return _defaultItemMap.Keys.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Leaves the nine handlers a user picks by hand. It excludes setForm and MFAutoValidation,
    ''' which GetDefaultItemsFromStrings always adds, and the three declaration items.
    ''' </summary>
    Public Shared ReadOnly Property AllManualDefaultItemTypes As DefaultItems()
        Get
            Return _defaultItemMap.
                Where(Function(curItem) _
                    curItem.Key <> DefaultItems.setForm _
                        AndAlso curItem.Key <> DefaultItems.LowercaseFormSetter _
                        AndAlso curItem.Key <> DefaultItems.UppercaseFormSetter _
                        AndAlso curItem.Key <> DefaultItems.varD _
                        AndAlso curItem.Key <> DefaultItems.MFAutoValidation).
                Select(Function(curItem) curItem.Key).ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Gives the object-literal entry "key: FunctionName," with its trailing comma. Items with no
    ''' event give an empty string, which callers skip via IsNullOrWhiteSpace.
    ''' TryUpgradeLegacyEventsToNew compares lines against these exact strings.
    ''' </summary>
    Private Shared ReadOnly Property GetDefaultEventWireUp(Item As DefaultItems) As String
        Get
            Select Case Item
                Case DefaultItems.MFValidate
                    Return "validate: MFValidate,"
                Case DefaultItems.MFAfterOpen
                    Return "afterOpen: MFAfterOpen,"
                Case DefaultItems.MFAfterSetData
                    Return "afterSetData: MFAfterSetData,"
                Case DefaultItems.MFAfterInkAdded
                    Return "afterInkAdded: MFAfterInkAdded,"
                Case DefaultItems.MFBeforePageChange
                    Return "beforePageChange: MFBeforePageChange,"
                Case DefaultItems.MFAfterPageChange
                    Return "afterPageChange: MFAfterPageChange,"
                Case DefaultItems.MFBeforeSectionChange
                    Return "beforeSectionChange: MFBeforeSectionChange,"
                Case DefaultItems.MFAfterSectionChange
                    Return "afterSectionChange: MFAfterSectionChange,"
                Case DefaultItems.MFAutoValidation
                    Return "autoValidate: MFAutoValidate,"
                Case DefaultItems.setForm
                    Return "setForm: setForm,"
                Case DefaultItems.MFBeforeDiscard
                    Return "beforeDiscard: MFBeforeDiscard,"
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    ''' <summary>
    ''' For {MFValidate, setForm}: a blank line, the begin marker, "validate: MFValidate,",
    ''' "setForm: setForm,". Then the other nine event entries each prefixed with "// ", the last
    ''' without its comma. Then the end marker and a blank line.
    ''' </summary>
    Public Shared Function EventWireupFromDefaults(EnabledItems As DefaultItems()) As String
        Dim commentedEventWireups As New StringBuilder()
        commentedEventWireups.AppendLine()
        commentedEventWireups.AppendLine(AUTO_EVENTS_BEGIN)

        Dim allEvents As New List(Of String)()
        For Each item In EnabledItems
            Dim eventWireup = GetDefaultEventWireUp(item)
            If Not String.IsNullOrWhiteSpace(eventWireup) Then
                allEvents.Add(eventWireup)
            End If
        Next

        ' Except yields each item absent from EnabledItems once. Active and commented entries
        ' together cover all eleven event items, so allEvents always has at least eleven entries
        ' and the index below is valid.
        For Each item In AllDefaultItemTypes.Except(EnabledItems)
            Dim eventWireup = GetDefaultEventWireUp(item)
            If Not String.IsNullOrWhiteSpace(eventWireup) Then
                allEvents.Add(JS_COMMENT & eventWireup)
            End If
        Next

        '' Remove the last comma (Proper JS)
        allEvents(allEvents.Count - 1) = allEvents.Last().TrimEnd(","c)


        ' The comma trim above acts on the final list entry, which is a commented line whenever
        ' any event item is left out of EnabledItems.
        allEvents.ForEach(Sub(s As String) commentedEventWireups.AppendLine(s))

        commentedEventWireups.AppendLine(AUTO_EVENTS_END)
        commentedEventWireups.AppendLine()
        Return commentedEventWireups.ToString()
    End Function

    ''' <summary>
    ''' Falls back to the marker regex when the literal markers are not found in the script.
    ''' </summary>
    Public Shared Function ReplaceEventWireup(OldScript As String, UpdatedWireup As String) As String
        Return ReplaceEventWireup(OldScript, UpdatedWireup, AUTO_EVENT_FULL_MATCH)
    End Function

    Public Shared Function ReplaceEventWireup(OldScript As String, UpdatedWireup As String,
                                              ReplacePattern As String) As String

        ' Plain text search for the exact marker "///!BEGIN_AUTO_EVENTS", so a marker written as
        ' "/// !BEGIN_AUTO_EVENTS" is not found here even though the regex patterns allow that
        ' spacing. With several blocks, the last begin and last end markers are used; a begin
        ' marker with no end marker after it is left to the pattern below.
        Dim beginAutoEventsBegin = OldScript.LastIndexOf(AUTO_EVENTS_BEGIN)
        If beginAutoEventsBegin > -1 AndAlso OldScript.LastIndexOf(AUTO_EVENTS_END) > beginAutoEventsBegin Then

            ' The span runs from the first character of the last begin marker through the last
            ' character of the last end marker, so text after the end marker on that line stays.
            Dim beginAutoEventEnd = OldScript.LastIndexOf(AUTO_EVENTS_END)
            Dim fullEvents = OldScript.Substring(beginAutoEventsBegin,
                                   beginAutoEventEnd - beginAutoEventsBegin + AUTO_EVENTS_END.Length)

            ' String.Replace swaps every occurrence of that exact span. Trim drops the blank lines
            ' EventWireupFromDefaults adds, so the line breaks already around the old block remain
            ' unchanged.
            Return OldScript.Replace(fullEvents, UpdatedWireup.Trim())
        End If
        ' Without the markers (a 9.x script) the block the pattern finds is replaced.
        Return Regex.Replace(OldScript, ReplacePattern, UpdatedWireup.Trim() & Environment.NewLine, RegexOptions.Multiline)
    End Function

    ''' <summary>
    ''' Returns True and sets NewScript only when the legacy pattern matches and the rewrite throws
    ''' nothing. With no match or an exception, NewScript keeps the value passed in.
    ''' </summary>
    Public Shared Function TryUpgradeLegacyEventsToNew(OldScript As String, ByRef NewScript As String) As Boolean
        Dim upgradedFormEvents As Boolean = False

        Dim legacySetFormMatch As Match = Regex.Match(OldScript, AUTO_EVENT_FULL_MATCH_LEGACY, RegexOptions.Multiline)
        Try
            If legacySetFormMatch.Success Then

                ' Custom entries go first, one per line, followed by the full default block with
                ' every built-in commented out. The replace call below uses the legacy pattern,
                ' but ReplaceEventWireup still prefers a literal marker pair if the script has
                ' one.
                Dim commentedEventWireups As New StringBuilder()
                Dim customWireupEvents As New List(Of String)()
                '' Create a list of names/built-in events to verify against the built-ins
                For Each item In [Enum].GetValues(GetType(DefaultItems))
                    ' Built from every enum value so the check follows GetDefaultEventWireUp
                    ' exactly; items without an event add nothing.
                    Dim eventWireup = GetDefaultEventWireUp(DirectCast(item, DefaultItems))
                    If Not String.IsNullOrWhiteSpace(eventWireup) Then
                        customWireupEvents.Add(eventWireup)
                    End If
                Next

                '' Collect the event wireup lines that are not built-in events
                Dim eventWireupLines = legacySetFormMatch.Value.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                For Each line In eventWireupLines
                    If String.IsNullOrWhiteSpace(line) Then Continue For

                    ' Takes only the first name: value pair on a line and re-adds one comma, so
                    ' "afterOpen: MFAfterOpen, // note" becomes "afterOpen: MFAfterOpen,". The
                    ' original spacing is kept, so "validate:MFValidate" is not equal to the
                    ' built-in string and is kept as custom.
                    Dim eventWireupRegexMatch = Regex.Match(line, "\w+\s*:\s*\w+")
                    If eventWireupRegexMatch.Success Then
                        Dim eventWireup = eventWireupRegexMatch.Value & ","
                        ' The leading "setForm: setForm," line of every match equals a built-in
                        ' entry and is dropped, as are other built-ins spelled the same way. They
                        ' return, commented, through the default block appended below.
                        If Not customWireupEvents.Contains(eventWireup) Then
                            commentedEventWireups.AppendLine(eventWireup)
                        End If
                    End If
                Next

                '' Add default builtins, all of them commented out
                commentedEventWireups.AppendLine(EventWireupFromDefaults(New DefaultItems() {}))

                '' Replace the "custom" section with the "manual" section
                NewScript = ReplaceEventWireup(OldScript, commentedEventWireups.ToString(), AUTO_EVENT_FULL_MATCH_LEGACY)
                upgradedFormEvents = True
            Else
                upgradedFormEvents = False
            End If
        Catch ex As Exception
            upgradedFormEvents = False
        End Try
        Return upgradedFormEvents
    End Function

    ''' <summary>
    ''' The first child is an Identifier holding the name, followed by one FormalParameter node per
    ''' parameter, each wrapping an Identifier of the same text. The root and name nodes get their
    ''' offsets set to Nothing, tying them to no position in a document.
    ''' </summary>
    Public Shared Function BuildUnattachedFunctionNode(FunctionName As String, Body As String,
                                                       ParamArray Parameters As String()) As MiJSDocumentTreeNode
        '' Build the unattached function tree
        Dim UnattachedFunctionDefaultBody = _
            New MiJSDocumentTreeNode() _
                With {.NodeText = FunctionName, .NodeType = NodeType.Identifier,
                      .DocumentStartOffset = Nothing, .DocumentEndOffset = Nothing}
        Dim UnattachedFunctionRootNode = _
            New MiJSDocumentTreeNode _
                With {.NodeType = NodeType.FunctionExpression,
                      .DocumentStartOffset = Nothing, .DocumentEndOffset = Nothing}

        ''Containing function node for use with the overall document
        UnattachedFunctionRootNode.Children.Add(UnattachedFunctionDefaultBody)

        ''Build out the function parameters
        Dim aStringBuilder = New StringBuilder()
        ' Joins the names with ", ", so ("a", "b") gives "a, b". The test compares values, so an
        ' earlier name equal to the last one also gets no comma.
        If Parameters.Length > 0 Then
            For Each para As String In Parameters
                If para <> Parameters.Last Then
                    aStringBuilder.Append(para & ", ")
                Else
                    aStringBuilder.Append(para)
                End If
            Next
        End If
        ' For setForm this yields "function setForm(formInstance) {", then the full code text from
        ' GetDefaultItemCode, then a closing brace.
        UnattachedFunctionRootNode.NodeText = _
            "function " & FunctionName & "(" & aStringBuilder.ToString() & ") {" & Body & "}"

        ''If there are any parameters, add them as the children of the unattached function now
        For Each para As String In Parameters
            Dim NodeRoot = New MiJSDocumentTreeNode With {.NodeText = para, .NodeType = NodeType.Identifier}
            Dim Node = New MiJSDocumentTreeNode With {.NodeText = para, .NodeType = NodeType.FormalParameter}
            Node.Children.Add(NodeRoot)
            UnattachedFunctionRootNode.Children.Add(Node)
        Next

        Return UnattachedFunctionRootNode
    End Function

    ''' <summary>
    ''' Returns a VariableStatement node holding the whole declaration line, with one Identifier
    ''' child for the declared name; for example, "var _form;" gets the child "_form".
    ''' </summary>
    Public Shared Function BuildUnattachedVariableNode(VariableName As String, VariableLine As String) _
        As MiJSDocumentTreeNode

        Dim UnattachedVariableLineNode = New MiJSDocumentTreeNode With {.NodeText = VariableLine, _
                                                                        .NodeType = NodeType.VariableStatement}
        Dim UnattachedVariableNode = New MiJSDocumentTreeNode With {.NodeText = VariableName,
                                                                    .NodeType = NodeType.Identifier}
        UnattachedVariableLineNode.Children.Add(UnattachedVariableNode)

        Return UnattachedVariableLineNode
    End Function

    ''' <summary>
    ''' Adds a newline after each line, the last included, so ("a", "", "b") gives three lines plus
    ''' a trailing newline; a call with no lines returns an empty string.
    ''' </summary>
    Private Shared Function ArrayToLines(ParamArray Lines As String()) As String
        Dim aStringBuilder = New StringBuilder()
        For Each line In Lines
            aStringBuilder.AppendLine(line)
        Next
        Return aStringBuilder.ToString()
    End Function
End Class
