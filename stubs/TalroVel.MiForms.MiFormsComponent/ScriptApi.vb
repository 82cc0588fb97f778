' Stand-in for the script API of the forms runtime TalroVel.MiForms.MiFormsComponent, which can't be had here.
Namespace TalroVel.MiForms
    Public Enum FormScriptEventType
        AfterActivate
        AfterDataPathRun
        AfterDataPathsRun
        AfterDateTimeEval
        AfterDigitalPenInkProcessed
        AfterInkAdded
        AfterInkRemoved
        AfterOpen
        AfterPageChange
        AfterSetData
        AfterSubformLoaded
        AfterSubformRemoved
        BeforeClose
        BeforeDataPathRun
        BeforeDigitalPenInkProcessed
        BeforeDiscard
        BeforeFinish
        BeforePageChange
        BeforePenChange
        BeforePrint
        BeforeSave
        BeforeSerialize
        BeforeTemplateImport
        FocusChanged
        OnValidate
        ServerContacted
        ServerError
        ServerProcessingCost
        ServerQueuing
        ValidationRuleSatisfied
        ValidationRuleViolated
        OnAutoValidate
        AutoAfterOpen
        AutoBeforeClose
    End Enum
    Public Enum PageScriptEventType
        AfterEnter
        AfterInkAdded
        AfterInkRemoved
        AfterLeave
        BeforePrint
    End Enum
    Public Enum ControlScriptEventType
        AfterGotFocus
        AfterInkAdded
        AfterInkRemoved
        AfterLostFocus
        AfterRowSelected
        AfterSetData
    End Enum

    ' Marks a script method as the handler of a form, page (by name) or control (by name) event.
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class MiCodeAttribute
        Inherits Attribute
        Public ReadOnly EventType As [Enum], Name As String
        Public Sub New(ByVal xType As FormScriptEventType)
            EventType = xType
        End Sub
        Public Sub New(ByVal xType As PageScriptEventType, ByVal strName As String)
            EventType = xType : Name = strName
        End Sub
        Public Sub New(ByVal xType As ControlScriptEventType, ByVal strName As String)
            EventType = xType : Name = strName
        End Sub
    End Class

    ' Binds a script field to the form control of that name.
    <AttributeUsage(AttributeTargets.Field)>
    Public Class MiControlAttribute
        Inherits Attribute
        Public ReadOnly Name As String
        Public Sub New(ByVal strName As String)
            Name = strName
        End Sub
    End Class

    Public Class ScriptEventArgs
        Inherits EventArgs
        Public Form As LoadedForm, Page As FormPage, Control As FormControl, Cancel As Boolean
    End Class
    Public Class OnAutoValidateEventArgs : Inherits ScriptEventArgs : Public ForceAllValidations As Boolean : End Class
    Public Class AfterPageChangeEventArgs : Inherits ScriptEventArgs : Public OldPage, NewPage As Integer : End Class
    Public Class BeforePageChangeEventArgs : Inherits ScriptEventArgs : Public OldPage, NewPage As Integer : End Class
    Public Class AfterDataPathRunEventArgs : Inherits ScriptEventArgs : Public DataPath As DataPath, Result As ExportResult : End Class
    Public Class BeforeDataPathRunEventArgs : Inherits ScriptEventArgs : Public DataPath As DataPath : End Class
    Public Class ValidationRuleSatisfiedEventArgs : Inherits ScriptEventArgs : Public ValidationError As ValidationError : End Class
    Public Class ValidationRuleViolatedEventArgs : Inherits ScriptEventArgs : Public ValidationError As ValidationError : End Class
    Public Class AfterGotFocusEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterInkAddedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterInkRemovedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterLostFocusEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterRowSelectedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterSetDataEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterEnterEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterLeaveEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforePrintEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterActivateEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterDataPathsRunEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterDateTimeEvalEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterDigitalPenInkProcessedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterOpenEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterSubformLoadedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class AfterSubformRemovedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforeCloseEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforeDigitalPenInkProcessedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforeDiscardEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforeFinishEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforePenChangeEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforeSaveEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforeSerializeEventArgs : Inherits ScriptEventArgs : End Class
    Public Class BeforeTemplateImportEventArgs : Inherits ScriptEventArgs : End Class
    Public Class FocusChangedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class OnValidateEventArgs : Inherits ScriptEventArgs : End Class
    Public Class ServerContactedEventArgs : Inherits ScriptEventArgs : End Class
    Public Class ServerErrorEventArgs : Inherits ScriptEventArgs : End Class
    Public Class ServerProcessingCostEventArgs : Inherits ScriptEventArgs : End Class
    Public Class ServerQueuingEventArgs : Inherits ScriptEventArgs : End Class

    Public Class HighlightTableEntry
        Public Highlight As Boolean, HighlightColor, HighlightRectangleColor As System.Drawing.Color
        Public Sub New(ByVal bHighlight As Boolean, ByVal xColor As System.Drawing.Color, ByVal xRectColor As System.Drawing.Color)
            Highlight = bHighlight : HighlightColor = xColor : HighlightRectangleColor = xRectColor
        End Sub
    End Class

    ' Base of a form's script class (FormBehavior_<FormID>): what the generated regions call.
    Public Class FormScript
        Public Form As LoadedForm
        ' FormControl -> ArrayList of HighlightTableEntry, filled by ValidationRule and applied by AutoValidate.
        Protected _HighlightTable As New Hashtable

        ' Records one check: a failed check lists a validation error on the form.
        Public Sub Validate(ByVal strID As String, ByVal bResult As Boolean, ByVal strShort As String, ByVal strLong As String, ByVal strFields As String, ByVal bCritical As Boolean)
            Form.SetValidation(strID, bResult, strShort, strLong, strFields.Split({","c}, StringSplitOptions.RemoveEmptyEntries), bCritical)
        End Sub

        Public Sub FormControlRequired(ByVal xCtl As FormControl, ByVal bFilled As Boolean)
            Validate("Required_" & xCtl.Name, bFilled, xCtl.Name & " is required", "The field " & xCtl.Name & " must be filled in.", xCtl.Name, True)
        End Sub
    End Class
End Namespace
