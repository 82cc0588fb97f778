' Extends the validation rule with helpers for "required" rules and for checking field references.
' NewRequiredRule builds a single-condition rule for a control, and IsRequired recognises that
' same shape. FindRequiredRule and ContainsRequiredRule use IsRequired to search a list of rules.
' CheckFields confirms that the fields a rule's expressions use are in a given set of names,
' reporting the first missing one. ReplaceField swaps a field across the rule's four expressions.
Imports TalroVel.MiForms.Validation
Imports System.Collections

<Serializable()> _
Public Class MFValidationRule
    Inherits TalroVel.MiForms.Validation.ValidationRule

    Public Sub New()
        MyBase.New()
    End Sub

#Region " RequiredData Support "

    'if this rule is a simple control being required then control value must be "(not <name>.value eq "")"
    'or equivalent in numeric case
    Public Function IsRequired(ByVal xctl As MFFormControl) As Boolean
        ' RuleType 0 is required and the subexpression must name this control; the context checks
        ' below mirror the two forms NewRequiredRule builds.
        If (RuleType <> 0) Then
            Return False
        End If

        If (Me.Exp.SubExps.Count <> 1) Then 'must be a single subexp
            Return False
        End If

        Dim se As SubExp = CType(Me.Exp.SubExps(0), SubExp)

        If (se.Field.Name <> xctl.Name) Then  'must reference control
            Return False
        End If

        'if freeform then value must be ::<name>.value neq ""
        If xctl.ShapeType = MFForm.ShapeType.Freeform Then
            ' Only context, negation and comparison are tested; the right-hand side flag is not.
            If se.CompOp.ComparisonContext = ComparisonContextEnum.InkContext Then
                If se.CompOp.Not = False Then
                    If se.CompOp.Comparison = ComparisonEnum.neq Then
                        Return True
                    End If
                End If
            End If
            Return False
        End If

        'not freeform -- 
        If se.CompOp.ComparisonContext = ComparisonContextEnum.StringContext Then
            If se.CompOp.Not = True Then 'get not eq
                If se.CompOp.Comparison = ComparisonEnum.eq Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first match in list order, or Nothing; an element that is not an
    ''' MFValidationRule raises InvalidCastException in the loop.
    ''' </summary>
    Public Shared Function FindRequiredRule(ByVal xctl As MFFormControl, ByVal xary As ArrayList) As MFValidationRule
        For Each xrule As MFValidationRule In xary
            If xrule.IsRequired(xctl) Then
                Return xrule
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Yields a name only when ThenExp has one subexpression whose relevant fields come to a single
    ''' name; every other case returns an empty string.
    ''' </summary>
    Public Function GetOnlyFormControl() As String
        If ThenExp Is Nothing Then Return ""
        If ThenExp.SubExps.Count <> 1 Then
            Return ""
        End If

        Dim se As SubExp = CType(ThenExp.SubExps(0), SubExp)
        Dim names As New Hashtable
        se.GetRelevantFields(names)
        If names.Count <> 1 Then
            Return ""
        End If

        ' The table holds exactly one key here, so the first pass returns it.
        For Each fname As String In names.Keys
            Return fname
        Next
        Return ""
    End Function


    ''' <summary>
    ''' Same test as FindRequiredRule, returning only whether a match exists.
    ''' </summary>
    Public Shared Function ContainsRequiredRule(ByVal xctl As MFFormControl, ByVal xary As ArrayList) As Boolean
        For Each xrule As MFValidationRule In xary
            If xrule.IsRequired(xctl) Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Shared Function NewRequiredRule(ByVal xctl As MFFormControl, ByVal xrule As MFValidationRule, _
        ByVal bKeepDescription As Boolean) As MFValidationRule
        ' A fresh rule is always built; from the old rule it takes only criticality and
        ' highlighting, plus the descriptions when bKeepDescription is True. With no old rule the
        ' fresh one is returned as is.
        Dim xnewrule As MFValidationRule = NewRequiredRule(xctl)
        If xrule Is Nothing Then
            Return xnewrule
        End If
        xnewrule.Critical = xrule.Critical
        xnewrule.HighlightFields = xrule.HighlightFields
        xnewrule.HighlightColorInt = xrule.HighlightColorInt
        If bKeepDescription = True Then
            xnewrule.ShortDescription = xrule.ShortDescription
            xnewrule.LongDescription = xrule.LongDescription
        End If
        Return xnewrule
    End Function

    Public Shared Function NewRequiredRule(ByVal xctl As MFFormControl) As MFValidationRule
        Dim xnewrule As New MFValidationRule
        ' The caption is preferred in the message, with the name used when the caption is empty.
        If xctl.Caption <> "" Then
            xnewrule.ShortDescription = String.Format(rm.GetString("FormControlRequired"), xctl.Caption)
        Else
            xnewrule.ShortDescription = String.Format(rm.GetString("FormControlRequired"), xctl.Name)
        End If

        xnewrule.LongDescription = xnewrule.ShortDescription
        ' A control named Age gets the ID "Age_Required".
        xnewrule.ID = xctl.Name + "_Required"
        xnewrule.Exp = New Expression()
        Dim nse As New SubExp
        ' The field carries paired script accessors for each kind of value; for a control named
        ' Age the value pair is "_Age.Value" and "_Form.getValue('Age')".
        nse.Field = New Field( _
            xctl.Name, "_" + xctl.Name + ".Value", "_Form.getValue('" + xctl.Name + "')", _
            "_" + xctl.Name + ".NumericValue", "_Form.getNumericValue('" + xctl.Name + "')", False, _
            "_" + xctl.Name + ".DateTimeValue", "_Form.getDateValue('" + xctl.Name + "')", False, _
            "_" + xctl.Name + ".HasInk", "_Form.hasInk('" + xctl.Name + "')", _
            "_" + xctl.Name + ".HasImage", "_Form.hasImage('" + xctl.Name + "')", _
            "_" + xctl.Name + ".HasFileAttachment", "_Form.hasFileAttachment('" + xctl.Name + "')", _
            "_" + xctl.Name + ".HasRecording", "_Form.hasRecordings('" + xctl.Name + "')", _
            xctl.Name)
        nse.CompOp = New ComparisonOperator()
        ' Freeform controls test ink not-equal with no right-hand side; others test a negated
        ' string eq, the form IsRequired looks for.
        If xctl.ShapeType = MFForm.ShapeType.Freeform Then
            nse.CompOp.ComparisonContext = ComparisonContextEnum.InkContext
            nse.CompOp.Comparison = ComparisonEnum.neq
            nse.CompOp.HasRHS = False
        Else
            nse.CompOp.ComparisonContext = ComparisonContextEnum.StringContext
            nse.CompOp.Not = True
            nse.CompOp.Comparison = ComparisonEnum.eq
            nse.CompOp.HasRHS = False
        End If

        xnewrule.Exp.SubExps.Add(nse)

        Return xnewrule
    End Function

#End Region

#Region " Field Handling "

    ''' <summary>
    ''' A Nothing expression passes. strError receives the first field name missing from xnames, and
    ''' the check stops there.
    ''' </summary>
    Private Function CheckFields(ByVal xexp As Expression, ByVal xnames As Hashtable, ByRef strError As String) As Boolean
        If xexp Is Nothing Then Return True
        For Each se As SubExp In xexp.SubExps
            If xnames.Contains(se.Field.Name) = False Then
                strError = se.Field.Name
                Return False
            End If
            Dim oplist As ArrayList = Nothing

            ' Only string, numeric and date contexts supply right-hand operands; any other
            ' context, or no right-hand side, leaves an empty list.
            If se.CompOp.HasRHS Then
                Select Case se.CompOp.ComparisonContext
                    Case ComparisonContextEnum.StringContext
                        oplist = se.StringRHSExpression.Operands

                    Case ComparisonContextEnum.NumericContext
                        oplist = se.NumericRHSExpression.Operands

                    Case ComparisonContextEnum.DateContext
                        oplist = se.DateRHSExpression.Operands

                End Select
            End If

            If oplist Is Nothing Then
                oplist = New ArrayList
            End If

            For Each ot As OpTuple In oplist
                If ot.IsField Then
                    If Not ot.Field Is Nothing Then
                        ' Internal fields among the operands are skipped; the left-hand field is
                        ' checked regardless.
                        If ot.Field.IsInternalField = False Then
                            If xnames.Contains(ot.Field.Name) = False Then
                                strError = ot.Field.Name
                                Return False
                            End If
                        End If
                    End If
                End If
            Next
        Next

        Return True
    End Function

    Public Function CheckFields(ByVal xnames As Hashtable, ByRef strError As String) As Boolean
        ' Expressions are checked in the order Else, If, Then, so strError names the first missing
        ' field in that order; Then is checked for every rule type.
        If RuleType = ValidationRule.RuleTypeEnum.ElseType Then
            If Not CheckFields(Me.ElseExp, xnames, strError) Then Return False
        End If
        If RuleType = ValidationRule.RuleTypeEnum.IfThen OrElse _
            RuleType = ValidationRule.RuleTypeEnum.ElseType Then
            If Not CheckFields(Me.IfExp, xnames, strError) Then Return False
        End If
        If Not CheckFields(Me.ThenExp, xnames, strError) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Shadows hides the base ReplaceField, so a call through a ValidationRule reference runs the
    ''' base version instead of this one.
    ''' </summary>
    Public Shadows Sub ReplaceField(ByVal strOldField As String, ByVal xField As Field)
        Exp.ReplaceField(strOldField, xField)
        If Not IfExp Is Nothing Then
            IfExp.ReplaceField(strOldField, xField)
        End If
        If Not ThenExp Is Nothing Then
            ThenExp.ReplaceField(strOldField, xField)
        End If
        If Not ElseExp Is Nothing Then
            ElseExp.ReplaceField(strOldField, xField)
        End If
    End Sub

#End Region

End Class
