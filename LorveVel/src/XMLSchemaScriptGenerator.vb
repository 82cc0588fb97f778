' Builds the source text of a script subroutine, SchemaValidate, that checks form field values
' against facets taken from an XML schema. GenerateSchemaScript writes the sub header, the locals
' that every generated check shares (bResult and xRegEx) and an early exit, then walks the
' instance tree through RGenerateScript. For each simple element bound to a form control,
' RGenerateScript concatenates the text from the per-facet helpers. Each helper emits an If block
' that sets bResult, followed by a Me.Validate call keyed as XMLSchema plus the control name plus
' a rule suffix, or emits nothing when the facet is absent. GenerateUnionScript then appends
' checks for controls that share an XPath, and the sub is closed last.
Imports System.Text
Imports System.Text.RegularExpressions
Imports TalroVel.MiForms.CDISC
Imports TalroVel.MiForms.Schema
Imports TalroVel.MiForms.MiFormsComponent


''' <summary>
''' Holds no state; every method builds and returns plain strings, and GenerateSchemaScript is the
''' only public entry.
''' </summary>
Public Class XMLSchemaScriptGenerator

    ''' <summary>
    ''' An empty FixedValue yields no script. Otherwise the value is wrapped in quotes, so the
    ''' control value is compared with a string literal, e.g. control Code with fixed value A gives
    ''' If (_Code.Value = "A") Then.
    ''' </summary>
    Private Function AddFixedScript(ByVal xControl As MFFormControl) As String
        Dim strScript As String = ""
        If xControl.FixedValue <> "" Then
            strScript = "If "
            strScript += "(_" & xControl.Name & ".Value = """ & xControl.FixedValue & """)"
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            ' The message from rm.GetString is wrapped in quotes and passed twice to Validate,
            ' followed by the control name and True; every helper builds its Validate call in this
            ' shape.
            Dim strErrorMsg As String = """" & rm.GetString("Invalid entry in field") & """"
            strScript += "Me.Validate(""XMLSchema" & xControl.Name & "_FixedValue"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & xControl.Name & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' A Nothing or empty list yields no script. Terms are joined with Or, so a value equal to any
    ''' listed option passes, e.g. options M and F on Sex give If (_Sex.Value = "M") Or (_Sex.Value
    ''' = "F") Then.
    ''' </summary>
    Private Function AddOptionsScript(ByVal strName As String, ByVal xOptions As ArrayList) As String
        Dim strScript As String = ""
        If Not xOptions Is Nothing AndAlso xOptions.Count > 0 Then
            strScript = "If "
            ' The joiner is written before every term except the first, so no leading or trailing
            ' Or is left.
            Dim bFirstTime As Boolean = True
            For Each strValue As String In xOptions
                If bFirstTime = False Then strScript += " Or "
                strScript += "(_" & strName & ".Value = """ & strValue & """)"
                bFirstTime = False
            Next
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Invalid entry in field") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_Options"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Terms are joined with And, so the value must match every pattern. Each term calls IsMatch on
    ''' xRegEx, which is declared only in the header that GenerateSchemaScript writes, so this text
    ''' works only inside that generated sub.
    ''' </summary>
    Private Function AddPatternsScript(ByVal strName As String, ByVal xPatterns As ArrayList) As String
        Dim strScript As String = ""
        If xPatterns.Count > 0 Then
            strScript = "If "
            Dim bFirstTime As Boolean = True
            For Each strPattern As String In xPatterns
                If bFirstTime = False Then strScript += " And "
                strScript += "(xRegEx.IsMatch(_" & strName & ".Value, """ & strPattern & """" & "))"
                bFirstTime = False
            Next
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Field does not match acceptable patterns") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_Patterns"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Emits nothing unless the Specified flag is set. A set flag with an empty bound returns "" at
    ''' the next check, which discards the "If " already started. The bound is spliced in unquoted,
    ''' e.g. 18 on Age gives If (_Age.Value &gt;= 18) Then.
    ''' </summary>
    Private Function AddMinInclusiveScript(ByVal strName As String, ByVal bSpecified As Boolean, ByVal strMinInclusive As String) As String
        Dim strScript As String = ""
        If bSpecified = True Then

            strScript = "If "
            If strMinInclusive = "" Then Return ""
            strScript += "(_" & strName & ".Value >= " & strMinInclusive & ")"
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Field is below mininum accepted value") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_MinInclusive"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Same shape as the inclusive minimum but with a strict &gt;, so a bound of 0 rejects a value
    ''' of 0. It reuses the below-minimum message; only the _MinExclusive key suffix tells the two
    ''' rules apart.
    ''' </summary>
    Private Function AddMinExclusiveScript(ByVal strName As String, ByVal bSpecified As Boolean, ByVal strMinExclusive As String) As String
        Dim strScript As String = ""
        If bSpecified = True Then
            strScript = "If "
            If strMinExclusive = "" Then Return ""
            strScript += "(_" & strName & ".Value > " & strMinExclusive & ")"
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Field is below mininum accepted value") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_MinExclusive"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Passes when the value is at or under the bound, e.g. a bound of 100 accepts 100. The
    ''' empty-bound and unset-flag cases produce no script, as for the minimum checks.
    ''' </summary>
    Private Function AddMaxInclusiveScript(ByVal strName As String, ByVal bSpecified As Boolean, ByVal strMaxInclusive As String) As String
        Dim strScript As String = ""
        If bSpecified = True Then
            strScript = "If "
            If strMaxInclusive = "" Then Return ""
            strScript += "(_" & strName & ".Value <= " & strMaxInclusive & ")"
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Field is above maximum accepted value") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_MaxInclusive"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Strict &lt; counterpart of the inclusive maximum; a bound of 100 rejects 100. It shares the
    ''' above-maximum message and differs only by the _MaxExclusive key suffix.
    ''' </summary>
    Private Function AddMaxExclusiveScript(ByVal strName As String, ByVal bSpecified As Boolean, ByVal strMaxExclusive As String) As String
        Dim strScript As String = ""
        If bSpecified = True Then
            strScript = "If "
            If strMaxExclusive = "" Then Return ""
            strScript += "(_" & strName & ".Value < " & strMaxExclusive & ")"
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Field is above maximum accepted value") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_MaxExclusive"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Compares the character count of the value with the bound. The bound is also spliced into the
    ''' message, so a length of 5 gives the looked-up prefix, then " 5 ", then the looked-up
    ''' "characters" text.
    ''' </summary>
    Private Function AddLengthScript(ByVal strName As String, ByVal bSpecified As Boolean, ByVal strLength As String) As String
        Dim strScript As String = ""
        If bSpecified = True Then
            strScript = "If "
            If strLength = "" Then Return ""
            strScript += "(_" & strName & ".Value.Length = " & strLength & ")"
            Dim strErrorLength As String = strLength
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Field is not the correct length of") & " " & strErrorLength & " " & rm.GetString("characters") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_Length"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Passes when the value has at least the given number of characters; the bound also appears in
    ''' the generated message.
    ''' </summary>
    Private Function AddMinLengthScript(ByVal strName As String, ByVal bSpecified As Boolean, ByVal strMinLength As String) As String
        Dim strScript As String = ""
        If bSpecified = True Then
            strScript = "If "
            If strMinLength = "" Then Return ""
            strScript += "(_" & strName & ".Value.Length >= " & strMinLength & ")"
            Dim strErrorLength As String = strMinLength
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Field must be at least") & " " & strErrorLength & " " & rm.GetString("characters in length") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_MinLength"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Passes when the value has at most the given number of characters; the bound also appears in
    ''' the generated message.
    ''' </summary>
    Private Function AddMaxLengthScript(ByVal strName As String, ByVal bSpecified As Boolean, ByVal strMaxLength As String) As String
        Dim strScript As String = ""
        If bSpecified = True Then
            strScript = "If "
            If strMaxLength = "" Then Return ""
            strScript += "(_" & strName & ".Value.Length <= " & strMaxLength & ")"
            Dim strErrorLength As String = strMaxLength
            strScript += " Then" & ControlChars.CrLf
            strScript += "  bResult = True" & ControlChars.CrLf
            strScript += "Else" & ControlChars.CrLf
            strScript += "  bResult = False" & ControlChars.CrLf
            strScript += "End If" & ControlChars.CrLf
            Dim strErrorMsg As String = """" & rm.GetString("Field cannot be longer than") & " " & strErrorLength & " " & rm.GetString("characters in length") & """"
            strScript += "Me.Validate(""XMLSchema" & strName & "_MaxLength"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", """ & strName & """, True)"
            strScript += ControlChars.CrLf
        End If
        Return strScript
    End Function

    ''' <summary>
    ''' Depth-first walk that appends to the caller's string through ByRef. Simple elements produce
    ''' a per-field block, and other elements only recurse into their children, so output follows
    ''' tree order.
    ''' </summary>
    Private Sub RGenerateScript(ByVal xie As XMLInstanceElement, ByRef strScript As String)
        If xie.Simple Then
            Dim xct As MFFormControl = xie.FormControl
            ' A simple element with no bound control contributes nothing; since simple elements
            ' are never recursed into, nothing below it is visited either.
            If xct Is Nothing Then Return
            Dim xst As TalroVel.MiForms.Schema.SimpleType = xie.SchemaElement.Type

            Dim tmp As String = ""
            ' Blocks are emitted in this order for each field.
            tmp += AddFixedScript(xct)
            tmp += AddOptionsScript(xct.Name, xst.Options)
            tmp += AddPatternsScript(xct.Name, xst.Patterns)
            tmp += AddMinInclusiveScript(xct.Name, xst.MinInclusiveSpecified, xst.MinInclusive)
            tmp += AddMinExclusiveScript(xct.Name, xst.MinExclusiveSpecified, xst.MinExclusive)
            tmp += AddMaxInclusiveScript(xct.Name, xst.MaxInclusiveSpecified, xst.MaxInclusive)
            tmp += AddMaxExclusiveScript(xct.Name, xst.MaxExclusiveSpecified, xst.MaxExclusive)
            tmp += AddLengthScript(xct.Name, xst.LengthSpecified, xst.Length)
            tmp += AddMinLengthScript(xct.Name, xst.MinLengthSpecified, xst.MinLength)
            tmp += AddMaxLengthScript(xct.Name, xst.MaxLengthSpecified, xst.MaxLength)
            ' When every helper returned "", the field gets no wrapper at all, so fields without
            ' facets leave no trace in the script.
            If tmp <> "" Then
                '  Remove the last crlf
                tmp = tmp.Substring(0, tmp.LastIndexOf(ControlChars.CrLf))
                ' The CrLf pattern holds no regex metacharacters, so it matches literally. Every
                ' line after the first gains eight spaces, and the first line gets its eight from
                ' the wrapper built next.
                tmp = Regex.Replace(tmp, ControlChars.CrLf, ControlChars.CrLf & Space(8), RegexOptions.Singleline)
                ' Runs the field's checks only when the event's control is this field or all
                ' validations are forced, e.g. a field Age gives If (e.Control Is _Age Or
                ' e.ForceAllValidations) Then, with a blank line after End If.
                tmp = "    If (e.Control Is _" & xct.Name & " Or e.ForceAllValidations) Then" & ControlChars.CrLf & Space(8) & tmp & ControlChars.CrLf & "    End If" & ControlChars.CrLf & ControlChars.CrLf
            End If
            strScript += tmp
        Else
            ' Children are visited in collection order, and each appends to the same accumulated
            ' string.
            For Each xitChild As XMLInstanceElement In xie.Children
                RGenerateScript(xitChild, strScript)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Groups the controls of all pages by XPath. For each XPath bound to two or more controls, it
    ''' emits a check that exactly one of them holds a value. The indentation here is written as
    ''' literal spaces, not added by the regex step used for per-field blocks.
    ''' </summary>
    Private Function GenerateUnionScript(ByVal xForm As MFForm) As String
        Dim strScript As String = ""

        Dim hsUnions As New Hashtable
        For Each xpage As MFFormPage In xForm.Pages
            For Each xct As MFFormControl In xpage.ControlList
                ' Controls with an empty XPath are never grouped, so they can never join an
                ' exclusivity check.
                If xct.XPath <> "" Then
                    If hsUnions.ContainsKey(xct.XPath) = True Then
                        Dim xal As ArrayList = CType(hsUnions.Item(xct.XPath), ArrayList)
                        xal.Add(xct)
                    Else
                        Dim xal As New ArrayList
                        xal.Add(xct)
                        hsUnions.Add(xct.XPath, xal)
                    End If
                End If
            Next
        Next

        ' Hashtable enumeration does not follow insertion order, so the order of the emitted
        ' blocks is not tied to page or control order.
        For Each objKey As Object In hsUnions
            Dim xde As DictionaryEntry = CType(objKey, DictionaryEntry)
            Dim xal As ArrayList = CType(xde.Value, ArrayList)
            ' A group with a single control gets no check, because exclusivity needs at least two
            ' fields.
            If xal.Count > 1 Then
                Dim strCL As String = ""
                ' For controls A and B this builds If (e.Control Is _A Or e.Control Is _B Or
                ' e.ForceAllValidations) Then, so a change to any member reruns the group check.
                strScript += "    If ("
                For Each xct As MFFormControl In xal
                    strScript += "e.Control Is _" & xct.Name & " Or "
                    strCL += xct.Name + ","
                Next
                ' Drops the trailing comma; the group has at least two names here, so the list is
                ' never empty.
                strCL = strCL.Substring(0, strCL.Length - 1)
                strScript += "e.ForceAllValidations) Then" & ControlChars.CrLf
                strScript += "        If ("
                For Each xct As MFFormControl In xal
                    ' Each filled field adds one (CInt(True) is -1), and the check passes only
                    ' when exactly one field is filled, so all empty fails too.
                    strScript += "-CInt(_" & xct.Name & ".Value <> """") + "
                Next
                ' This cuts the trailing "+ " (two characters) and keeps the space before
                ' the closing bracket, giving `(-CInt(_A.Value <> "") + -CInt(_B.Value <> "") ) = 1 Then`.
                strScript = strScript.Substring(0, strScript.Length - 2)
                strScript += ") = 1 Then" & ControlChars.CrLf
                strScript += "          bResult = True" & ControlChars.CrLf
                strScript += "        Else" & ControlChars.CrLf
                strScript += "          bResult = False" & ControlChars.CrLf
                strScript += "        End If" & ControlChars.CrLf

                Dim strErrorMsg As String = """" & rm.GetString("Data may only be entered into one of these fields") & """"
                ' The key uses the shared XPath rather than a control name. The control argument
                ' is the comma list, e.g. "A,B", so one Validate call covers the whole group.
                strScript &= "        Me.Validate(""XMLSchema" & xde.Key & "_Exclusive"", bResult, " & strErrorMsg & ", " & strErrorMsg & ", " & """" & strCL & """" & ", True)" & ControlChars.CrLf

                strScript += "    End If" & ControlChars.CrLf

            End If
        Next
        Return strScript
    End Function

    ''' <summary>
    ''' Returns "" for a missing tree or root, so the caller receives no sub at all rather than an
    ''' empty one. xForm supplies only the pages scanned for XPath groups.
    ''' </summary>
    Public Function GenerateSchemaScript(ByVal xtree As XMLInstanceTree, ByVal xForm As MFForm) As String
        If xtree Is Nothing Then
            Return ""
        End If
        If xtree.Root Is Nothing Then
            Return ""
        End If
        '
        '   Declarations
        '
        Dim strScript As String = ""
        strScript += "Public Sub SchemaValidate(ByVal e as OnAutoValidateEventArgs)" & ControlChars.CrLf
        strScript += "    Dim bResult as Boolean" & ControlChars.CrLf
        ' xRegEx is built with an empty pattern. The generated code uses it only through IsMatch
        ' calls that pass each pattern explicitly.
        strScript += "    Dim xRegEx as New System.Text.RegularExpressions.Regex("""")" & ControlChars.CrLf & ControlChars.CrLf
        '  Recurse the tree, generating script as necessary

        strScript += "    If (e.Control is Nothing) Then" & ControlChars.CrLf
        ' The generated sub exits when the event carries no control, so no per-field or group
        ' check runs in that case, even when ForceAllValidations is set.
        strScript += "        Return" & ControlChars.CrLf
        strScript += "    End If" & ControlChars.CrLf & ControlChars.CrLf
        Dim tmp As String = ""
        RGenerateScript(xtree.Root, tmp)
        ' Group checks are appended after all per-field blocks, so for any one control its own
        ' facet checks run before the exclusivity checks.
        tmp += GenerateUnionScript(xForm)
        strScript += tmp + ControlChars.CrLf
        strScript += "End Sub" & ControlChars.CrLf
        Return strScript
    End Function


End Class
