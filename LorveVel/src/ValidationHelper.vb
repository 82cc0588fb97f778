' Builds the Validation.Field record for one form control, giving rules two parallel ways to read
' it: a function form such as _Name.Value and a calculation form such as _Form.getValue('Name').
' GenerateValidationField starts from defaults that give every control value and HasInk
' expressions, then a TypeOf chain adds numeric, date, image or recording expressions, or blanks
' the ink ones. An empty string leaves an expression unset. Checkboxes take their own early
' return, with GetFormControlByName syntax and a longer display label.
Imports TalroVel.MiForms.Change
Imports TalroVel.MiForms.Storage
Imports TalroVel.MiForms.Explorer
Imports TalroVel.MiForms.Validation


Public Class ValidationHelper

    Public Shared Function GenerateValidationField(xctl As MFFormControl) As TalroVel.MiForms.Validation.Field
        Dim valueFunction As String = ""
        Dim valueCalculation As String = ""
        Dim canSummarize As Boolean = False
        Dim asDateFunction As String = ""
        Dim asDateCalculation As String = ""
        Dim isDate As Boolean = False
        ' Ink expressions default to set for every type; the hidden, static, ink edit, barcode,
        ' GPS, grid and audio branches clear them.
        Dim hasInkFunction As String = "_" & xctl.Name & ".HasInk"
        Dim hasInkCalculation As String = "_Form.hasInk('" & xctl.Name & "')"
        Dim hasImageFunction As String = ""
        Dim hasImageCalculation As String = ""
        Dim hasRecordingsFunction As String = ""
        Dim hasRecordingsCalculation As String = ""

        If TypeOf xctl Is MFCTextGroup Then
            Dim xtextgrp As MFCTextGroup = CType(xctl, MFCTextGroup)
            ' TreatAsNumber wins over DateFormat: a text group with both gets numeric expressions
            ' only, and isDate stays False.
            If xtextgrp.TreatAsNumber Then
                valueFunction = "_" & xctl.Name & ".NumericValue"
                valueCalculation = "_Form.getNumericValue('" & xctl.Name & "')"
            ElseIf xtextgrp.DateFormat.Length > 0 Then
                isDate = True
                asDateFunction = "_" & xctl.Name & ".DateTimeValue"
                asDateCalculation = "_Form.getDateValue('" & xctl.Name & "')"
            End If
        ElseIf TypeOf xctl Is MFHidden OrElse TypeOf xctl Is MFStatic Then
            ' Hidden and static controls get both numeric and date expressions unconditionally,
            ' yet isDate stays False for them.
            valueFunction = "_" & xctl.Name & ".NumericValue"
            asDateFunction = "_" & xctl.Name & ".DateTimeValue"
            hasInkFunction = ""

            valueCalculation = "_Form.getNumericValue('" & xctl.Name & "')"
            asDateCalculation = "_Form.getDateValue('" & xctl.Name & "')"
            hasInkCalculation = ""
        ElseIf TypeOf xctl Is MFCheckboxGroup Then
            Dim xcbg As MFCheckboxGroup = CType(xctl, MFCheckboxGroup)
            If xcbg.IsNumeric Then
                valueFunction = "_" & xctl.Name & ".NumericValue"
                valueCalculation = "_Form.getNumericValue('" & xctl.Name & "')"
            End If
        ElseIf TypeOf xctl Is MFCheckbox Then
            Dim xctlCB As MFCheckbox = CType(xctl, MFCheckbox)
            Dim checkboxHasNumericValue = False
            Dim checkboxFunction = ""
            Dim checkboxCalculation = ""
            Dim numericValue As Double
            ' Numeric expressions are added only when Value parses under these styles with the
            ' current culture: " 3.5 " and "-2" pass, while "1,000" (no thousands) and "1e3" (no
            ' exponent) fail and leave them empty.
            If [Double].TryParse(xctlCB.Value, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, Nothing, numericValue) Then
                checkboxFunction = "_form.GetFormControlByName(""" & xctlCB.Name & """).Value"
                checkboxCalculation = "_Form.getNumericValue('" & xctlCB.Name & "')"
            End If
            ' Returns here, bypassing the shared return below; the label has the form "Name
            ' (Value, Caption)", for example "Q1 (2, Yes)".
            Return New TalroVel.MiForms.Validation.Field(xctlCB.Name, "_form.GetFormControlByName(""" & xctlCB.Name & """).Value", "_Form.getValue('" & xctlCB.Name & "')", checkboxFunction, checkboxCalculation, False, "", "", False, "_form.GetFormControlByName(""" & xctlCB.Name & """).HasInk", "_Form.hasInk('" & xctlCB.Name & "')", "", "", "", "", "", "", xctlCB.Name + " (" + xctlCB.Value + ", " + xctlCB.Caption + ")")
        ElseIf TypeOf xctl Is MFInkEdit Then
            hasInkFunction = ""
            hasInkCalculation = ""
        ElseIf TypeOf xctl Is MFBarcode Then
            hasInkFunction = ""
            hasInkCalculation = ""
        ElseIf TypeOf xctl Is MFGPS Then
            hasInkFunction = ""
            hasInkCalculation = ""
        ElseIf TypeOf xctl Is MFGrid Then
            hasInkFunction = ""
            hasInkCalculation = ""
        ElseIf TypeOf xctl Is MFImageAnnotation Then
            hasImageFunction = "_" & xctl.Name & ".HasImage"
            hasImageCalculation = "_Form.hasImage('" & xctl.Name & "')"
        ElseIf TypeOf xctl Is MFAudioAnnotation Then
            hasInkFunction = ""
            hasInkCalculation = ""
            hasRecordingsFunction = "_" & xctl.Name & ".HasRecordings"
            hasRecordingsCalculation = "_Form.hasRecordings('" & xctl.Name & "')"
        End If

        ' Every other type ends here, where canSummarize is always False, the two arguments after
        ' the image pair are always empty, and the label is just the control name.
        Return New TalroVel.MiForms.Validation.Field(xctl.Name, "_" & xctl.Name & ".Value", "_Form.getValue('" & xctl.Name & "')",
                                    valueFunction, valueCalculation,
                                    canSummarize, asDateFunction, asDateCalculation, isDate,
                                    hasInkFunction, hasInkCalculation, hasImageFunction, hasImageCalculation, "", "",
                                    hasRecordingsFunction, hasRecordingsCalculation, xctl.Name)
    End Function

End Class
