' Builds the text of script event handler stubs for a form, its pages and its controls, as
' ScriptSignature records that each pair an attribute line with a matching Public Sub declaration.
' Each of the three shared functions returns a new ArrayList whose entries follow a fixed
' alphabetical event order. The bWindowsMobile flag drops the ink, print, digital pen and server
' events, and for controls the control's runtime type also adds or removes events. These functions
' only build strings and keep no state between calls.
Imports LorveVel.MiForms.ScriptEventGenerator

''' <summary>
''' A plain record with three public string fields and no constructor, so each field is Nothing
''' until one of the shared builders below sets it.
''' </summary>
Public Class ScriptSignature
   ''' <summary>
   ''' The bare event name. The builders reuse it as the enum member in AttributeSig and as the
   ''' suffix of the sub name in FunctionSig, so all three strings stay in step.
   ''' </summary>
   Public EventName As String
   Public AttributeSig As String
   Public FunctionSig As String

   ''' <summary>
   ''' Decides four flags from the platform and the control type first, then emits signatures in a
   ''' fixed order (GotFocus, InkAdded, InkRemoved, LostFocus, RowSelected, SetData), skipping those
   ''' whose flag is off. On the desktop an ordinary control gets five entries and a grid gets four
   ''' (no ink, plus RowSelected). On mobile a hotspot gets three (GotFocus, InkAdded, LostFocus)
   ''' and a freeform gets five.
   ''' </summary>
   Public Shared Function GetControlEventSigs(ByVal xctl As MFFormControl, ByVal bWindowsMobile As Boolean) As ArrayList
      Dim result As New ArrayList()

      ' The defaults describe a desktop control: ink and set-data events on, row selection off.
      ' The branches below only adjust these.
      Dim bHasInkAdded As Boolean = True
      Dim bHasInkRemoved As Boolean = True
      Dim bHasSetData As Boolean = True
      Dim bHasRowSelected As Boolean = False

      ' On mobile, ink events start off and only the type checks turn them back on. The type tests
      ' are separate Ifs rather than ElseIf, so every test that matches applies its changes in
      ' turn.
      If bWindowsMobile Then
         bHasInkAdded = False
         bHasInkRemoved = False
         If TypeOf xctl Is MFFreeform Then
            bHasInkAdded = True
            bHasInkRemoved = True
         End If
         ' A mobile hotspot gets AfterInkAdded but not AfterInkRemoved, and loses AfterSetData.
         If TypeOf xctl Is MFHotspot Then
            bHasInkAdded = True
            bHasSetData = False
         End If
         If TypeOf xctl Is MFGrid Then
            bHasRowSelected = True
         End If
      Else
         ' On the desktop a hotspot keeps both ink events and loses only AfterSetData.
         If TypeOf xctl Is MFHotspot Then
            bHasSetData = False
         End If
         ' A desktop grid gives up both ink events in exchange for AfterRowSelected, which ends
         ' with the same event set as a mobile grid.
         If TypeOf xctl Is MFGrid Then
            bHasInkAdded = False
            bHasInkRemoved = False
            bHasRowSelected = True
         End If
      End If

      Dim sig As ScriptSignature

      ' AfterGotFocus is emitted for every control, so the list is never empty.
      sig = New ScriptSignature
      sig.EventName = "AfterGotFocus"
      ' The control name goes into both strings unchanged. For a control named txtAge this yields
      ' <MiCode(ControlScriptEventType.AfterGotFocus, "txtAge")> and Public Sub
      ' Ctl_txtAge_AfterGotFocus(ByVal e As AfterGotFocusEventArgs).
      sig.AttributeSig = "<MiCode(ControlScriptEventType." & sig.EventName & ", """ & xctl.Name & """)>"
      sig.FunctionSig = "Public Sub Ctl_" & xctl.Name & "_" & sig.EventName & "(ByVal e As AfterGotFocusEventArgs)"
      result.Add(sig)

      If bHasInkAdded Then
         sig = New ScriptSignature
         sig.EventName = "AfterInkAdded"
         sig.AttributeSig = "<MiCode(ControlScriptEventType." & sig.EventName & ", """ & xctl.Name & """)>"
         sig.FunctionSig = "Public Sub Ctl_" & xctl.Name & "_" & sig.EventName & "(ByVal e As AfterInkAddedEventArgs)"
         result.Add(sig)
      End If

      If bHasInkRemoved Then
         sig = New ScriptSignature
         sig.EventName = "AfterInkRemoved"
         sig.AttributeSig = "<MiCode(ControlScriptEventType." & sig.EventName & ", """ & xctl.Name & """)>"
         sig.FunctionSig = "Public Sub Ctl_" & xctl.Name & "_" & sig.EventName & "(ByVal e As AfterInkRemovedEventArgs)"
         result.Add(sig)
      End If

      ' AfterLostFocus is also unconditional, so each control gets at least these two focus
      ' events.
      sig = New ScriptSignature
      sig.EventName = "AfterLostFocus"
      sig.AttributeSig = "<MiCode(ControlScriptEventType." & sig.EventName & ", """ & xctl.Name & """)>"
      sig.FunctionSig = "Public Sub Ctl_" & xctl.Name & "_" & sig.EventName & "(ByVal e As AfterLostFocusEventArgs)"
      result.Add(sig)

      ' Only grids set this flag, on either platform.
      If bHasRowSelected Then
         sig = New ScriptSignature
         sig.EventName = "AfterRowSelected"
         sig.AttributeSig = "<MiCode(ControlScriptEventType." & sig.EventName & ", """ & xctl.Name & """)>"
         sig.FunctionSig = "Public Sub Ctl_" & xctl.Name & "_" & sig.EventName & "(ByVal e As AfterRowSelectedEventArgs)"
         result.Add(sig)
      End If

      If bHasSetData Then
         sig = New ScriptSignature
         sig.EventName = "AfterSetData"
         sig.AttributeSig = "<MiCode(ControlScriptEventType." & sig.EventName & ", """ & xctl.Name & """)>"
         sig.FunctionSig = "Public Sub Ctl_" & xctl.Name & "_" & sig.EventName & "(ByVal e As AfterSetDataEventArgs)"
         result.Add(sig)
      End If


      ' Each call returns a new list with between three and five entries, depending on the flags
      ' chosen above.
      Return result
   End Function

   ''' <summary>
   ''' Emits AfterEnter, AfterInkAdded, AfterInkRemoved, AfterLeave and BeforePrint in that order.
   ''' On mobile only AfterEnter and AfterLeave remain, giving two entries instead of five.
   ''' </summary>
   Public Shared Function GetPageEventSigs(ByRef xpage As MFFormPage, ByVal bWindowsMobile As Boolean) As ArrayList
      Dim result As New ArrayList()

      ' Each run of one or more characters other than ASCII letters, digits and underscore becomes
      ' a single underscore, so "Page 1 - Intro" becomes "Page_1_Intro". Different page names can
      ' collapse to the same text, since "Page-1" and "Page 1" both give "Page_1".
      Dim sPageName As String = System.Text.RegularExpressions.Regex.Replace(xpage.Name, "[^A-Za-z0-9_]+", "_")

      Dim sig As ScriptSignature

      sig = New ScriptSignature
      sig.EventName = "AfterEnter"
      ' The attribute keeps the unaltered page name, while only the sub name uses the cleaned
      ' sPageName.
      sig.AttributeSig = "<MiCode(PageScriptEventType." & sig.EventName & ", """ & xpage.Name & """)>"
      sig.FunctionSig = "Public Sub Page_" & sPageName & "_" & sig.EventName & "(ByVal e As AfterEnterEventArgs)"
      result.Add(sig)

      ' The two ink events are guarded by separate, identical tests, so their order in the list
      ' matches the alphabetical order used elsewhere.
      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "AfterInkAdded"
         sig.AttributeSig = "<MiCode(PageScriptEventType." & sig.EventName & ", """ & xpage.Name & """)>"
         sig.FunctionSig = "Public Sub Page_" & sPageName & "_" & sig.EventName & "(ByVal e As AfterInkAddedEventArgs)"
         result.Add(sig)
      End If

      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "AfterInkRemoved"
         sig.AttributeSig = "<MiCode(PageScriptEventType." & sig.EventName & ", """ & xpage.Name & """)>"
         sig.FunctionSig = "Public Sub Page_" & sPageName & "_" & sig.EventName & "(ByVal e As AfterInkRemovedEventArgs)"
         result.Add(sig)
      End If

      ' AfterLeave is added on every platform, between the ink events and BeforePrint.
      sig = New ScriptSignature
      sig.EventName = "AfterLeave"
      sig.AttributeSig = "<MiCode(PageScriptEventType." & sig.EventName & ", """ & xpage.Name & """)>"
      sig.FunctionSig = "Public Sub Page_" & sPageName & "_" & sig.EventName & "(ByVal e As AfterLeaveEventArgs)"
      result.Add(sig)

      ' BeforePrint is desktop only, as it is for the form list.
      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "BeforePrint"
         sig.AttributeSig = "<MiCode(PageScriptEventType." & sig.EventName & ", """ & xpage.Name & """)>"
         sig.FunctionSig = "Public Sub Page_" & sPageName & "_" & sig.EventName & "(ByVal e As BeforePrintEventArgs)"
         result.Add(sig)
      End If

      Return result
   End Function

   ''' <summary>
   ''' Takes no form object, so the attribute carries only the FormScriptEventType member and every
   ''' sub name has the fixed prefix Form_. The result has 22 entries on mobile and 31 on the
   ''' desktop. The nine extra desktop entries are the digital pen, ink, print and server events,
   ''' inserted at their alphabetical places.
   ''' </summary>
   Public Shared Function GetFormEventSigs(ByVal bWindowsMobile As Boolean) As ArrayList
      Dim result As New ArrayList()

      Dim sig As ScriptSignature

      sig = New ScriptSignature
      sig.EventName = "AfterActivate"
      ' With no second attribute argument, a form event is identified by its enum member alone.
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterActivateEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "AfterDataPathRun"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterDataPathRunEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "AfterDataPathsRun"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterDataPathsRunEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "AfterDateTimeEval"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterDateTimeEvalEventArgs)"
      result.Add(sig)

      ' This event and BeforeDigitalPenInkProcessed further down are both left out on mobile.
      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "AfterDigitalPenInkProcessed"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterDigitalPenInkProcessedEventArgs)"
         result.Add(sig)
      End If

      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "AfterInkAdded"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterInkAddedEventArgs)"
         result.Add(sig)
      End If

      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "AfterInkRemoved"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterInkRemovedEventArgs)"
         result.Add(sig)
      End If

      sig = New ScriptSignature
      sig.EventName = "AfterOpen"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterOpenEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "AfterPageChange"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      ' This parameter has no ByVal keyword. In Visual Basic an unmarked parameter is passed
      ' ByVal, so the declaration means the same as the others.
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(e As AfterPageChangeEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "AfterSetData"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterSetDataEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "AfterSubformLoaded"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterSubformLoadedEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "AfterSubformRemoved"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As AfterSubformRemovedEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "BeforeClose"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforeCloseEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "BeforeDataPathRun"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforeDataPathRunEventArgs)"
      result.Add(sig)

      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "BeforeDigitalPenInkProcessed"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforeDigitalPenInkProcessedEventArgs)"
         result.Add(sig)
      End If

      sig = New ScriptSignature
      sig.EventName = "BeforeDiscard"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforeDiscardEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "BeforeFinish"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforeFinishEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "BeforePageChange"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      ' This line also omits ByVal, with the same meaning as the AfterPageChange entry.
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(e As BeforePageChangeEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "BeforePenChange"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforePenChangeEventArgs)"
      result.Add(sig)

      ' BeforePrint is desktop only, placed between BeforePenChange and BeforeSave.
      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "BeforePrint"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforePrintEventArgs)"
         result.Add(sig)
      End If

      sig = New ScriptSignature
      sig.EventName = "BeforeSave"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforeSaveEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "BeforeSerialize"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforeSerializeEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "BeforeTemplateImport"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As BeforeTemplateImportEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "FocusChanged"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As FocusChangedEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "OnValidate"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As OnValidateEventArgs)"
      result.Add(sig)

      ' A single guard adds all four server events together, between OnValidate and the
      ' validation-rule events.
      If bWindowsMobile = False Then
         sig = New ScriptSignature
         sig.EventName = "ServerContacted"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As ServerContactedEventArgs)"
         result.Add(sig)

         sig = New ScriptSignature
         sig.EventName = "ServerError"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As ServerErrorEventArgs)"
         result.Add(sig)

         sig = New ScriptSignature
         sig.EventName = "ServerProcessingCost"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As ServerProcessingCostEventArgs)"
         result.Add(sig)

         sig = New ScriptSignature
         sig.EventName = "ServerQueuing"
         sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
         sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As ServerQueuingEventArgs)"
         result.Add(sig)
      End If

      ' The two validation-rule events close the list on both platforms.
      sig = New ScriptSignature
      sig.EventName = "ValidationRuleSatisfied"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As ValidationRuleSatisfiedEventArgs)"
      result.Add(sig)

      sig = New ScriptSignature
      sig.EventName = "ValidationRuleViolated"
      sig.AttributeSig = "<MiCode(FormScriptEventType." & sig.EventName & ")>"
      sig.FunctionSig = "Public Sub Form_" & sig.EventName & "(ByVal e As ValidationRuleViolatedEventArgs)"
      result.Add(sig)


      ' Each call returns a new list, so a caller can change it without affecting later calls.
      Return result
   End Function
End Class
