' Reads a form document file, plain or with a base64-gzip header, and turns each of its pages into
' a DataPalettePage of DataPaletteItem entries carrying a suggested control type, label, format
' mask and options. ParseXFD decodes the file if needed, loads the XML and passes each "page"
' child of the root to ParseXFDPage, which sends every child element by name to a ParseXFD*
' handler; most handlers call ParseXFDGeneric first for the shared settings. Cell and help
' elements create no items; they fill class-level hashtables that UpdateCellItemMappings and
' UpdateDescriptionsFromHelps join onto items after all pages are read. Radios sharing a group are
' merged through a third hashtable.
Imports System.Text
Imports System.Xml
Imports ICSharpCode.SharpZipLib.GZip
Imports System.IO

Public Class XFDParser

    ''' <summary>
    ''' Maps a radio group name to the parent item created for the first radio of that group, so
    ''' later radios in the same group become sub items of it instead of new items.
    ''' </summary>
    Private _RadioGroupHash As New System.Collections.Hashtable
    ''' <summary>
    ''' Maps a cell group name to a List(Of String) of that group's cell values in document order,
    ''' duplicates kept; read by UpdateCellItemMappings.
    ''' </summary>
    Private _CellHash As New System.Collections.Hashtable
    ''' <summary>
    ''' Maps a help element's sid to its value text; only the first text stored for a sid is kept.
    ''' Read by UpdateDescriptionsFromHelps.
    ''' </summary>
    Private _HelpHash As New System.Collections.Hashtable

    ''' <summary>
    ''' Fills the settings shared by all item kinds: PageName from the page, Name from the sid
    ''' attribute, Required from a format/constraints/mandatory child, and Label, Description and
    ''' Value from direct children. Names are compared case-insensitively. The help text stored in
    ''' Description here is a reference that UpdateDescriptionsFromHelps later looks up in
    ''' _HelpHash.
    ''' </summary>
    Private Sub ParseXFDGeneric(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByRef dpItem As DataPaletteItem, ByVal node As XmlNode)

        dpItem.PageName = dpPage.Name

        Dim attrib As XmlAttribute
        For Each attrib In node.Attributes
            If String.Compare(attrib.Name, "sid", True) = 0 Then
                dpItem.Name = attrib.Value
            End If
        Next attrib

        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "format", True) = 0 Then
                Dim formatConstraints As XmlNode
                For Each formatConstraints In formatNode.ChildNodes
                    If String.Compare(formatConstraints.Name, "constraints", True) = 0 Then
                        Dim formatConstraint As XmlNode
                        For Each formatConstraint In formatConstraints.ChildNodes
                            ' Only the text "on" in any case sets Required; any other text leaves
                            ' it as it was, and nothing here clears it.
                            If String.Compare(formatConstraint.Name, "mandatory", True) = 0 AndAlso String.Compare(formatConstraint.InnerText, "on", True) = 0 Then
                                dpItem.Required = True
                            End If
                        Next formatConstraint
                    End If
                Next formatConstraints
            ElseIf String.Compare(formatNode.Name, "label", True) = 0 Then
                ' label always overwrites, while acclabel only fills an empty label, so label wins
                ' in either order; e.g. acclabel "Name" then label "Full name" ends as "Full
                ' name".
                dpItem.Label = formatNode.InnerText
            ElseIf String.Compare(formatNode.Name, "acclabel", True) = 0 Then
                If dpItem.Label = "" Then
                    dpItem.Label = formatNode.InnerText
                End If
            ElseIf String.Compare(formatNode.Name, "help", True) = 0 Then
                dpItem.Description = formatNode.InnerText
            ElseIf String.Compare(formatNode.Name, "value", True) = 0 Then
                dpItem.Value = formatNode.InnerText
            End If

        Next formatNode

    End Sub

    ''' <summary>
    ''' Only labels with an image child become items, as freeform controls whose Image is that
    ''' child's text; plain text labels are dropped. With several image children the last one
    ''' replaces the earlier items. ParseXFDGeneric is not called, so only Name is set from sid.
    ''' </summary>
    Private Sub ParseXFDLabel(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        'Lets see if this label has an Image Reference
        Dim dpItem As DataPaletteItem = Nothing
        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "image", True) = 0 Then
                dpItem = New DataPaletteItem
                dpItem.TypeSuggestion = New ControlTypePriority("MFFreeform", 100)
                dpItem.TypeChosen = New ControlTypePriority("MFFreeform", 100)
                dpItem.Image = formatNode.InnerText
            End If
        Next formatNode

        If Not dpItem Is Nothing Then
            Dim attrib As XmlAttribute
            For Each attrib In node.Attributes
                If String.Compare(attrib.Name, "sid", True) = 0 Then
                    dpItem.Name = attrib.Value
                End If
            Next attrib
            dpPage.Items.Add(dpItem)
        End If

    End Sub

    ''' <summary>
    ''' Builds a text-group item from a field element and derives its Format mask from the format
    ''' child. Several sub-elements can set Format, and since they are handled in document order the
    ''' last match wins. A length/max constraint is remembered and applied at the end as a cut to
    ''' whichever mask survived.
    ''' </summary>
    Private Sub ParseXFDField(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        Dim _dpItem As New DataPaletteItem
        ParseXFDGeneric(dp, dpPage, _dpItem, node)
        _dpItem.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
        _dpItem.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)

        ' -1 marks that no length/max was seen, which turns off the truncation at the end.
        Dim _MaxSize As Integer = -1

        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "format", True) = 0 Then


                Dim FormatElement As XmlNode
                For Each FormatElement In formatNode.ChildNodes

                    ' A datatype name maps to a fixed mask, and date and time kinds also get a
                    ' .NET DateFormat pattern; e.g. "date_time" gives "[01]N/[0-3]N/NNNN
                    ' [012]N:[0-5]N" with "MM/dd/yyyy HH:mm". Unknown names leave Format
                    ' unchanged.
                    If String.Compare(FormatElement.Name, "datatype", True) = 0 Then
                        If String.Compare(FormatElement.InnerText, "currency", True) = 0 Then
                            _dpItem.Format = "$NNNNNN.NN"
                        ElseIf String.Compare(FormatElement.InnerText, "date", True) = 0 Then
                            _dpItem.Format = "[01]N/[0-3]N/NNNN"
                            _dpItem.DateFormat = "MM/dd/yyyy"
                        ElseIf String.Compare(FormatElement.InnerText, "day_of_month", True) = 0 Then
                            _dpItem.Format = "[0-3]N"
                            _dpItem.DateFormat = "dd"
                        ElseIf String.Compare(FormatElement.InnerText, "day_of_week", True) = 0 Then
                            _dpItem.Format = "AAA"
                        ElseIf String.Compare(FormatElement.InnerText, "date_time", True) = 0 Then
                            _dpItem.Format = "[01]N/[0-3]N/NNNN [012]N:[0-5]N"
                            _dpItem.DateFormat = "MM/dd/yyyy HH:mm"
                        ElseIf String.Compare(FormatElement.InnerText, "float", True) = 0 Then
                            _dpItem.Format = "NNNNNN.NN"
                        ElseIf String.Compare(FormatElement.InnerText, "integer", True) = 0 Then
                            _dpItem.Format = "NNNNNNNNNN"
                        ElseIf String.Compare(FormatElement.InnerText, "month", True) = 0 Then
                            _dpItem.Format = "AAA"
                        ElseIf String.Compare(FormatElement.InnerText, "string", True) = 0 Then
                            _dpItem.Format = "XXXXXXXXXXXXXXXXXXXX"
                        ElseIf String.Compare(FormatElement.InnerText, "time", True) = 0 Then
                            _dpItem.Format = "[012]N:[0-5]N"
                            _dpItem.DateFormat = "HH:mm"
                        ElseIf String.Compare(FormatElement.InnerText, "year", True) = 0 Then
                            _dpItem.Format = "NNNN"
                            _dpItem.DateFormat = "yyyy"
                        End If
                    ElseIf String.Compare(FormatElement.Name, "constraints", True) = 0 Then
                        Dim formatConstraint As XmlNode
                        For Each formatConstraint In FormatElement.ChildNodes
                            If String.Compare(formatConstraint.Name, "length", True) = 0 Then
                                Dim formatLength As XmlNode
                                For Each formatLength In formatConstraint.ChildNodes
                                    If String.Compare(formatLength.Name, "max", True) = 0 Then
                                        ' Convert.ToInt32 throws on non-numeric text, which
                                        ' reaches the Try in ParseXFD and makes the whole file
                                        ' return Nothing.
                                        _MaxSize = System.Convert.ToInt32(formatLength.InnerText)
                                    End If
                                Next formatLength
                            ElseIf String.Compare(formatConstraint.Name, "template", True) = 0 Then
                                ' Template conversion: "@" becomes A, "#" becomes N, other
                                ' characters are copied; e.g. "###-@@" becomes "NNN-AA".
                                Dim ConstraintString As String = ""
                                Dim c As Char
                                For Each c In formatConstraint.InnerText
                                    If CStr(c) = "@" Then
                                        ConstraintString &= "A"
                                    ElseIf CStr(c) = "#" Then
                                        ConstraintString &= "N"
                                    Else
                                        ConstraintString &= c
                                    End If
                                Next c
                                _dpItem.Format = ConstraintString
                            End If
                        Next formatConstraint
                    ElseIf String.Compare(FormatElement.Name, "template", True) = 0 Then
                        ' Same @/# conversion as the constraints template, applied to each ae
                        ' child of a template element.
                        Dim formatTemplate As XmlNode
                        For Each formatTemplate In FormatElement.ChildNodes
                            If String.Compare(formatTemplate.Name, "ae", True) = 0 Then
                                Dim formatString As String = ""
                                Dim c As Char
                                For Each c In formatTemplate.InnerText
                                    If CStr(c) = "@" Then
                                        formatString &= "A"
                                    ElseIf CStr(c) = "#" Then
                                        formatString &= "N"
                                    Else
                                        formatString &= c
                                    End If
                                Next c
                                _dpItem.Format = formatString
                            End If
                        Next formatTemplate

                    ElseIf String.Compare(FormatElement.Name, "length", True) = 0 Then
                        ' The ae value gives the mask length as a run of X characters; e.g. 5
                        ' gives "XXXXX".
                        Dim formatLength As XmlNode
                        For Each formatLength In FormatElement.ChildNodes
                            If String.Compare(formatLength.Name, "ae", True) = 0 Then
                                Dim size As Integer = Convert.ToInt32(formatLength.InnerText)
                                Dim formatString As String
                                formatString = New String("X"c, size)
                                _dpItem.Format = formatString
                            End If
                        Next formatLength
                    ElseIf String.Compare(FormatElement.Name, "ae", True) = 0 Then
                        ' Each child's text is matched as a type keyword; the integer mask here
                        ' has eight N's, while the datatype table above uses ten.
                        Dim fString As XmlNode
                        For Each fString In FormatElement.ChildNodes
                            If String.Compare(fString.InnerText, "year", True) = 0 Then
                                _dpItem.Format = "NNNN"
                            ElseIf String.Compare(fString.InnerText, "integer", True) = 0 Then
                                _dpItem.Format = "NNNNNNNN"
                            ElseIf String.Compare(fString.InnerText, "dollar", True) = 0 Then
                                _dpItem.Format = "$NNNNNN.NN"
                            ElseIf String.Compare(fString.InnerText, "date", True) = 0 Then
                                _dpItem.Format = "[01]N/[0-3]N/NNNN"
                                _dpItem.DateFormat = "MM/dd/yyyy"
                            End If
                        Next fString
                    End If
                Next FormatElement

            End If
        Next formatNode


        'See if we need to truncate and if we do, then do it!!!
        If Not _MaxSize = -1 And _dpItem.Format.Length > _MaxSize Then
            ' The cut counts characters of the mask text, so a bracketed range such as "[01]" uses
            ' four; e.g. max 4 with the "string" mask of twenty X's gives "XXXX". It runs after
            ' all format children, so max applies wherever it appeared.
            _dpItem.Format = _dpItem.Format.Substring(0, _MaxSize)
        End If

        'Add to DP Page
        dpPage.Items.Add(_dpItem)

    End Sub

    ''' <summary>
    ''' Parses a field whose format element carries the pattern directly in a presentation child,
    ''' plus length and template children as in ParseXFDField. No length/max truncation is done
    ''' here.
    ''' </summary>
    Private Sub ParseXFDFieldv25(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        Dim _dpItem As New DataPaletteItem
        ParseXFDGeneric(dp, dpPage, _dpItem, node)
        _dpItem.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
        _dpItem.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)

        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "format", True) = 0 Then
                Dim FormatElement As XmlNode
                For Each FormatElement In formatNode.ChildNodes
                    If String.Compare(FormatElement.Name, "presentation", True) = 0 Then

                        'Check for date/time fields
                        If FormatElement.InnerText.IndexOf("MM") > -1 Or FormatElement.InnerText.IndexOf("DD") > -1 Or FormatElement.InnerText.IndexOf("YY") > -1 Then
                            Dim newDate As String = ""
                            Dim newDateDisplay As String = ""
                            Dim c As Char
                            For Each c In FormatElement.InnerText
                                If CStr(c) = "M" Or CStr(c) = "D" Or CStr(c) = "Y" Then
                                    newDate &= "N"
                                    If CStr(c) = "D" Or CStr(c) = "Y" Then
                                        newDateDisplay &= c.ToString.ToLower
                                    Else
                                        newDateDisplay &= c
                                    End If
                                Else
                                    newDate &= c
                                    newDateDisplay &= c
                                End If
                            Next c
                            _dpItem.Format = newDate
                            _dpItem.DateFormat = newDateDisplay
                        Else
                            _dpItem.Format = FormatElement.InnerText
                        End If
                    ElseIf String.Compare(FormatElement.Name, "length", True) = 0 Then
                        Dim formatLength As XmlNode
                        For Each formatLength In FormatElement.ChildNodes
                            If String.Compare(formatLength.Name, "ae", True) = 0 Then
                                Dim size As Integer = Convert.ToInt32(formatLength.InnerText)
                                Dim formatString As String
                                formatString = New String("X"c, size)
                                _dpItem.Format = formatString
                            End If
                        Next formatLength
                    ElseIf String.Compare(FormatElement.Name, "template", True) = 0 Then
                        Dim formatTemplate As XmlNode
                        For Each formatTemplate In FormatElement.ChildNodes
                            If String.Compare(formatTemplate.Name, "ae", True) = 0 Then
                                Dim formatString As String = ""
                                Dim c As Char
                                For Each c In formatTemplate.InnerText
                                    If CStr(c) = "@" Then
                                        formatString &= "A"
                                    ElseIf CStr(c) = "#" Then
                                        formatString &= "N"
                                    Else
                                        formatString &= c
                                    End If
                                Next c
                                _dpItem.Format = formatString
                            End If
                        Next formatTemplate
                    End If
                Next FormatElement
            End If
        Next formatNode

        'Add to DP Page
        dpPage.Items.Add(_dpItem)

    End Sub

    ''' <summary>
    ''' Checkbox item; Value is forced to "On", replacing any value child read by ParseXFDGeneric.
    ''' </summary>
    Private Sub ParseXFDCheck(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        Dim _dpItem As New DataPaletteItem
        ParseXFDGeneric(dp, dpPage, _dpItem, node)
        _dpItem.TypeSuggestion = New ControlTypePriority("MFCheckboxGroup", 100)
        _dpItem.TypeChosen = New ControlTypePriority("MFCheckboxGroup", 100)
        _dpItem.Value = "On"

        dpPage.Items.Add(_dpItem)

    End Sub

    ''' <summary>
    ''' The first radio of a group creates a parent checkbox-group item at priority 90, named after
    ''' the group and added to the current page; every radio, the first included, then adds a sub
    ''' item named and valued by its own sid. Label, help and Required of the parent come from the
    ''' first radio only.
    ''' </summary>
    Private Sub ParseXFDRadio(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        'Radio - Currently in designer these are not implemented so we need to create a parent checkbox group
        'and make each attribute a sub group within that group.
        Dim _dpItem As DataPaletteItem
        Dim _dpItemSub As DataPaletteItem
        ' A radio without a group child keeps the "" key, so all such radios share one parent.
        Dim _GroupName As String = ""

        'lets figure out the group name
        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "group", True) = 0 Then
                _GroupName = formatNode.InnerText
            End If
        Next formatNode

        'Now see if that group already exists if it does use that item
        If _RadioGroupHash.Contains(_GroupName) Then
            ' _RadioGroupHash lives on the class, so the parent can sit on an earlier page and
            ' this radio's sub item joins it there.
            _dpItem = DirectCast(_RadioGroupHash.Item(_GroupName), DataPaletteItem)
        Else
            _dpItem = New DataPaletteItem
            ParseXFDGeneric(dp, dpPage, _dpItem, node)
            _dpItem.TypeSuggestion = New ControlTypePriority("MFCheckboxGroup", 90)
            _dpItem.TypeChosen = New ControlTypePriority("MFCheckboxGroup", 90)
            ' Replaces the sid name set by ParseXFDGeneric so the parent carries the group name,
            ' which is also its hashtable key.
            _dpItem.Name = _GroupName
            _dpItem.Value = "On"
            _RadioGroupHash.Add(_GroupName, _dpItem)
            dpPage.Items.Add(_dpItem)
        End If

        _dpItemSub = New DataPaletteItem
        _dpItemSub.SubItem = True
        _dpItemSub.TypeSuggestion = New ControlTypePriority("MFCheckboxGroup", 90)
        _dpItemSub.TypeChosen = New ControlTypePriority("MFCheckboxGroup", 90)

        Dim attrib As XmlAttribute
        For Each attrib In node.Attributes
            If String.Compare(attrib.Name, "sid", True) = 0 Then
                _dpItemSub.Name = attrib.Value
                _dpItemSub.Value = attrib.Value
            End If
        Next attrib

        _dpItem.SubItems.Add(_dpItemSub)

    End Sub

    ''' <summary>
    ''' Picklist item whose Group comes from its group child; UpdateCellItemMappings later fills its
    ''' Options from cells with a matching group name.
    ''' </summary>
    Private Sub ParseXFDPopup(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        Dim _dpItem As New DataPaletteItem
        ParseXFDGeneric(dp, dpPage, _dpItem, node)
        _dpItem.TypeSuggestion = New ControlTypePriority("MFPicklist", 100)
        _dpItem.TypeChosen = New ControlTypePriority("MFPicklist", 100)

        'Since Popup doesn't know the name of a group we need to pull it
        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "group", True) = 0 Then
                _dpItem.Group = formatNode.InnerText
            End If
        Next formatNode

        dpPage.Items.Add(_dpItem)

    End Sub

    ''' <summary>
    ''' Same as ParseXFDPopup, for combobox elements.
    ''' </summary>
    Private Sub ParseXFDCombobox(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        Dim _dpItem As New DataPaletteItem
        ParseXFDGeneric(dp, dpPage, _dpItem, node)
        _dpItem.TypeSuggestion = New ControlTypePriority("MFPicklist", 100)
        _dpItem.TypeChosen = New ControlTypePriority("MFPicklist", 100)

        'Since Popup doesn't know the name of a group we need to pull it
        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "group", True) = 0 Then
                _dpItem.Group = formatNode.InnerText
            End If
        Next formatNode

        dpPage.Items.Add(_dpItem)

    End Sub

    ''' <summary>
    ''' Same as ParseXFDPopup, for list elements.
    ''' </summary>
    Private Sub ParseXFDList(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        Dim _dpItem As New DataPaletteItem
        ParseXFDGeneric(dp, dpPage, _dpItem, node)
        _dpItem.TypeSuggestion = New ControlTypePriority("MFPicklist", 100)
        _dpItem.TypeChosen = New ControlTypePriority("MFPicklist", 100)

        'Since Popup doesn't know the name of a group we need to pull it
        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "group", True) = 0 Then
                _dpItem.Group = formatNode.InnerText
            End If
        Next formatNode

        dpPage.Items.Add(_dpItem)

    End Sub

    ''' <summary>
    ''' A cell adds no item; its value text is appended to the list for its group in _CellHash. E.g.
    ''' cells with group "state" and values "NY" then "CA" leave the list {"NY", "CA"}. A cell
    ''' without a group child is filed under "".
    ''' </summary>
    Private Sub ParseXFDCell(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        'Lets cycle through the elements to figure out if this is the right element
        Dim _GroupName As String = ""
        Dim _Value As String = ""

        'lets pull the group name and value
        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "group", True) = 0 Then
                _GroupName = formatNode.InnerText
            ElseIf String.Compare(formatNode.Name, "value", True) = 0 Then
                _Value = formatNode.InnerText
            End If
        Next formatNode

        'do we already have a group for this one?
        If _CellHash.ContainsKey(_GroupName) Then
            Dim _SubList As List(Of String) = DirectCast(_CellHash.Item(_GroupName), List(Of String))
            _SubList.Add(_Value)
        Else
            Dim _SubList As New List(Of String)
            _SubList.Add(_Value)
            _CellHash.Add(_GroupName, _SubList)
        End If

    End Sub

    ''' <summary>
    ''' Stores a help's value text under its sid in _HelpHash. A repeated sid or several value
    ''' children keep the first text; a help without sid is stored under "".
    ''' </summary>
    Private Sub ParseXFDHelp(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        'Lets cycle through the elements to figure out if this is the right element
        Dim _ttName As String = ""

        'Lets get the attribute for the help and then save
        Dim attrib As XmlAttribute
        For Each attrib In node.Attributes
            If String.Compare(attrib.Name, "sid", True) = 0 Then
                _ttName = attrib.Value
            End If
        Next attrib

        'lets pull the group name and value
        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "value", True) = 0 Then
                If Not _HelpHash.Contains(_ttName) Then
                    _HelpHash.Add(_ttName, formatNode.InnerText)
                End If
            End If
        Next formatNode


    End Sub
    ''' <summary>
    ''' For every item on every page, appends each cell group's values whose name matches the item's
    ''' Group case-insensitively. Hashtable keys are case-sensitive, so groups differing only in
    ''' case are separate keys and an item can collect from each. Options are appended, not
    ''' replaced, so each call adds the entries again.
    ''' </summary>
    Private Sub UpdateCellItemMappings(ByVal dp As DataPalette)
        For Each dpPage In dp.Pages
            For Each dpItem In dpPage.Items
                For Each groupCell As String In _CellHash.Keys
                    If String.Compare(groupCell, dpItem.Group, True) = 0 Then
                        For Each entry As String In DirectCast(_CellHash.Item(groupCell), IEnumerable)
                            dpItem.Options.Add(entry)
                        Next
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Treats each non-empty Description as a help sid and replaces it with the stored help text; a
    ''' sid with no match clears Description to "". E.g. a help child "HELP1" plus a help element
    ''' with sid "HELP1" and value "Enter your name" yields that sentence. The lookup is
    ''' case-sensitive.
    ''' </summary>
    Private Sub UpdateDescriptionsFromHelps(ByVal dp As DataPalette)
        For Each dpPage In dp.Pages
            For Each dpItem In dpPage.Items
                If Not dpItem.Description = "" Then
                    If _HelpHash.ContainsKey(dpItem.Description) Then
                        dpItem.Description = CStr(_HelpHash.Item(dpItem.Description))
                    Else
                        dpItem.Description = ""
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Hotspot item for a button, with Value taken from its value child.
    ''' </summary>
    Private Sub ParseXFDButton(ByVal dp As DataPalette, ByVal dpPage As DataPalettePage, ByVal node As XmlNode)

        Dim _dpItem As New DataPaletteItem
        ParseXFDGeneric(dp, dpPage, _dpItem, node)
        _dpItem.TypeSuggestion = New ControlTypePriority("MFHotspot", 100)
        _dpItem.TypeChosen = New ControlTypePriority("MFHotspot", 100)

        'We need to grab the button name in the label section and place in the value section.
        Dim formatNode As XmlNode
        For Each formatNode In node.ChildNodes
            If String.Compare(formatNode.Name, "value", True) = 0 Then
                _dpItem.Value = formatNode.InnerText
            End If
        Next formatNode

        'Add to DP Page
        dpPage.Items.Add(_dpItem)

    End Sub

    ''' <summary>
    ''' Creates a page named after its sid and sends each child element, matched by name
    ''' case-insensitively, to its handler; unknown elements are ignored. The name is read before
    ''' the children because ParseXFDGeneric copies it into each item's PageName. Handlers add their
    ''' items to newPage; the caller adds the page to dp.
    ''' </summary>
    Private Function ParseXFDPage(ByVal dp As DataPalette, ByVal pageNode As XmlNode) As DataPalettePage
        Dim newPage As New DataPalettePage

        Dim attrib As XmlAttribute
        For Each attrib In pageNode.Attributes
            If String.Compare(attrib.Name, "sid", True) = 0 Then
                newPage.Name = attrib.Value
            End If
        Next attrib

        Dim dpNode As XmlNode
        For Each dpNode In pageNode.ChildNodes
            If String.Compare(dpNode.Name, "field", True) = 0 Then
                ParseXFDField(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "label", True) = 0 Then
                ParseXFDLabel(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "check", True) = 0 Then
                ParseXFDCheck(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "radio", True) = 0 Then
                ParseXFDRadio(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "popup", True) = 0 Then
                ParseXFDPopup(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "combobox", True) = 0 Then
                ParseXFDCombobox(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "list", True) = 0 Then
                ParseXFDList(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "button", True) = 0 Then
                ParseXFDButton(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "cell", True) = 0 Then
                ParseXFDCell(dp, newPage, dpNode)
            ElseIf String.Compare(dpNode.Name, "help", True) = 0 Then
                ParseXFDHelp(dp, newPage, dpNode)
            End If
        Next dpNode

        Return newPage
    End Function

    ''' <summary>
    ''' Returns Nothing if the file is missing or any step throws. If the first line is the
    ''' base64-gzip header, the rest is decoded and decompressed into a temp file and fileName is
    ''' pointed at it, so Load reads the decoded copy; otherwise the file itself is loaded as XML.
    ''' </summary>
    Public Function ParseXFD(ByVal fileName As String) As DataPalette

        If Not System.IO.File.Exists(fileName) Then
            Return Nothing
        End If

        ' Captured before fileName may be pointed at a temp file, so the palette name shows the
        ' given file's name.
        Dim strName As String = System.IO.Path.GetFileName(fileName)
        Try
            Dim fileReader1 As System.IO.TextReader
            fileReader1 = System.IO.File.OpenText(fileName)
            Dim contents As String
            contents = fileReader1.ReadLine
            ' Compared ignoring case; on an empty file ReadLine returns Nothing, which does not
            ' match, so the file goes to the plain XML path.
            If String.Compare(contents, "application/vnd.xfdl;content-encoding=""base64-gzip""", True) = 0 Then

                Dim contents2 As String = fileReader1.ReadToEnd
                fileReader1.Close()
                ' FromBase64String skips whitespace such as line breaks, so a wrapped base64 body
                ' decodes as one block.
                Dim bytes As Byte() = System.Convert.FromBase64String(contents2)
                Dim msin As System.IO.MemoryStream = New MemoryStream(bytes)
                Dim GZIN As GZipInputStream = New GZipInputStream(msin)
                ' GetTempFileName creates an empty file that receives the decompressed bytes.
                fileName = System.IO.Path.GetTempFileName()
                Dim fileout As System.IO.FileStream = System.IO.File.Create(fileName)
                Dim size As Integer = 1
                ' A VB array bound is an upper index, so this holds 1025 bytes; each Read uses at
                ' most 1024.
                Dim writeData As Byte() = New Byte(1024) {}
                ' size starts at 1 only to enter the loop; Read returning 0 marks the end of the
                ' gzip stream.
                While size > 0
                    size = GZIN.Read(writeData, 0, 1024)
                    If size > 0 Then
                        fileout.Write(writeData, 0, size)
                    End If
                End While
                fileout.Close()
            Else
                fileReader1.Close()
            End If

            'Ok file has been decoded at this point so lets parse the XML file
            Dim xfdDoc As New XmlDocument
            ' With no resolver, Load fetches no external DTDs or entities.
            xfdDoc.XmlResolver = Nothing
            xfdDoc.Load(fileName)

            Dim dp As New XFDDataPalette
            dp.Name = rm.GetString("IBM_Workplace_Form") & " (" & strName & ")"

            Dim root As XmlNode = xfdDoc.DocumentElement
            Dim formNode As XmlNode
            'Look for the "page" items under the root as that allows us to support multiple pages
            For Each formNode In root.ChildNodes
                If formNode.Name = "page" Then
                    Dim newPage As DataPalettePage = ParseXFDPage(dp, formNode)
                    dp.Pages.Add(newPage)
                End If
            Next
            ' Both passes run after every page is parsed, so cells and helps placed after the
            ' items that refer to them, even on later pages, are still applied.
            Me.UpdateCellItemMappings(dp)
            Me.UpdateDescriptionsFromHelps(dp)
            Return dp
        Catch oEX As Exception
            ' Bad base64, bad gzip data, malformed XML or a non-numeric length all end here, and
            ' the caller gets Nothing.
            Utils.DumpException(oEX)
            Return Nothing
        End Try
    End Function

End Class
