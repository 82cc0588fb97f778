Imports System.Collections
Imports System.Text
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Resources
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Xml.XPath
Imports TalroVel.MiForms.Scripting
Imports TalroVel.MiForms.Validation

<Serializable()> Public Class MFScript
  Dim m_aryReferences As New ArrayList
  Dim m_strSource As String = ""
  Dim m_bWindowsMobile As Boolean = False
  Public Property WindowsMobile() As Boolean
    Get
      Return m_bWindowsMobile
    End Get
    Set(ByVal Value As Boolean)
      m_bWindowsMobile = Value
    End Set
  End Property

  Public Const JS_AUTO_GEN_WRAPPER = "// Region auto validation.+?// End Region"
  Public Const JS_FULL_LEGACY_REGEX = "(^.*// Region auto validation.*?// End Region)(.*?)(// Region Public members[^$]*$)"
  Public Const JS_CONFIG_COMMENT = "///"
  Public Const JS_BEGIN_HEADER = "!BEGIN_HEADER"
  Public Const JS_END_HEADER = "!END_HEADER"
  Public Const JS_BEGIN_FOOTER = "!BEGIN_FOOTER"
  Public Const JS_END_FOOTER = "!END_FOOTER"
  Public Const JS_10_0_VERSION As Integer = 2
  Public Const JS_UPGRADE_FROM_OPENING = "<UpgradedFromMiFormsVersion>"
  Public Const JS_UPGRADE_FROM_CLOSING = "</UpgradedFromMiFormsVersion>"
  Public Const JS_UPGRADE_TO_OPENING = "<UpgradedToMiFormsVersion>"
  Public Const JS_UPGRADE_TO_CLOSING = "</UpgradedToMiFormsVersion>"
  Public Const JS_VERSION_OPENING = "<SkeletonVersion>"
  Public Const JS_VERSION_CLOSING = "</SkeletonVersion>"
  Public Const JS_VERSION_NUMBER_MATCH = "^\s*///\s*<SkeletonVersion>\s*(\d+)\s*</SkeletonVersion>"

  Dim m_bJS As Boolean = False
  Public Property JS() As Boolean
    Get
      Return m_bJS
    End Get
    Set(ByVal Value As Boolean)
      m_bJS = Value
    End Set
  End Property

  Public Sub New()
    m_bWindowsMobile = False
    InitializeSource("0")
  End Sub
  Public Sub New(ByVal strFormID As String, ByVal bWindowsMobile As Boolean, ByVal JS As Boolean)
    m_bWindowsMobile = bWindowsMobile
    m_bJS = JS
    InitializeSource(strFormID)
    InitializeReferences()
    InitializeCompilerOptions()
  End Sub

  Public ReadOnly Property [References]() As ArrayList
    Get
      Return m_aryReferences
    End Get
  End Property

  Dim _strPrivateBinPath As String = "script_assemblies"
  Public Property PrivateBinPath() As String
    Get
      Return _strPrivateBinPath
    End Get
    Set(ByVal Value As String)
      _strPrivateBinPath = Value
    End Set
  End Property
  Dim _strCompilerOptions As String
  Public Property CompilerOptions() As String
    Get
      Return _strCompilerOptions
    End Get
    Set(ByVal Value As String)
      _strCompilerOptions = Value
    End Set
  End Property
  Dim _strAutoScript As String
  Public Property AutoScript() As String
    Get
      Return _strAutoScript
    End Get
    Set(ByVal Value As String)
      _strAutoScript = Value
      InjectMachineSource()
    End Set
  End Property
  Dim _strAutoValidateScript As String
  Public Property AutoValidateScript() As String
    Get
      Return _strAutoValidateScript
    End Get
    Set(ByVal Value As String)
      _strAutoValidateScript = Value
      InjectMachineSource()
    End Set
  End Property
  Dim _strAutoValidateScriptJS As String
  Public Property AutoValidateScriptJS() As String
    Get
      Return _strAutoValidateScriptJS
    End Get
    Set(ByVal Value As String)
      _strAutoValidateScriptJS = Value
    End Set
  End Property

  Dim _strMCAScript As String
  Public Property MCAScript() As String
    Get
      Return _strMCAScript
    End Get
    Set(ByVal Value As String)
      _strMCAScript = Value
      InjectMachineSource()
    End Set
  End Property

  Private Sub InjectMachineSource()
    Dim strAutoValidate As String = ""
    Dim sb As StringBuilder = New StringBuilder
    If _strAutoValidateScript <> "" Then
      strAutoValidate &= "       AutoValidate(e)" & vbCrLf
      sb.Append(_strAutoValidateScript)
    ElseIf _strAutoScript <> "" Then
      strAutoValidate &= "       AutoValidate(e)" & vbCrLf
      sb.Append(_strAutoScript)
    End If

    If _strSchemaScript <> "" Then
      strAutoValidate &= "       SchemaValidate(e)" & vbCrLf
      sb.Append(_strSchemaScript)
    End If

    If strAutoValidate <> "" Then
      sb.Append(vbCrLf)
      sb.Append(vbCrLf)
      sb.Append("    <MiCode(FormScriptEventType.OnAutoValidate)> _")
      sb.Append(vbCrLf)
      sb.Append("    Public Sub Form_OnAutoValidate(ByVal e as OnAutoValidateEventArgs)" & vbCrLf)
      sb.Append(strAutoValidate)
      sb.Append("    End Sub")
      Dim strValidationRule As String = ""
      If Not Regex.Match(m_strSource, "Sub ValidationRule", RegexOptions.Singleline).Success Then
        Dim mVR As Match = Regex.Match(GetScriptSkeleton, "(Sub ValidationRule.+?End Sub)", RegexOptions.Singleline)
        If mVR.Success Then
          strValidationRule = vbCrLf & "    " & mVR.Groups(1).Value
        End If
      End If
      m_strSource = Regex.Replace(m_strSource, "#Region ""?MF_AutoValidation.+?#End Region", "#Region ""MF_AutoValidation""" & vbCrLf & vbCrLf & _
        "' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes" & vbCrLf & _
        "' made to code here will be overwritten. If you wish to edit validation rules, please use " & vbCrLf & _
        "' the Validation Rule Editor via the Designer's File menu" & vbCrLf & vbCrLf & sb.ToString & vbCrLf & "#End Region" & strValidationRule, RegexOptions.Singleline)
    Else
      m_strSource = Regex.Replace(m_strSource, "#Region ""?MF_AutoValidation.+?#End Region", "#Region ""MF_AutoValidation""" & vbCrLf & vbCrLf & _
        "' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes" & vbCrLf & _
        "' made to code here will be overwritten. If you wish to edit validation rules, please use " & vbCrLf & _
        "' the Validation Rule Editor via the Designer's File menu" & vbCrLf & vbCrLf & "#End Region", RegexOptions.Singleline)
    End If

    Dim strAutoOpen As String = ""
    Dim strAutoClose As String = ""
    Dim bOpenSupport As Boolean = False
    Dim bCloseSupport As Boolean = False
    If _strMCAScript <> "" Then
      bOpenSupport = True
      bCloseSupport = True
      strAutoOpen = "      MCA_Init()" & vbCrLf
      strAutoClose = "      MCA_UnInit()" & vbCrLf
      m_strSource = Regex.Replace(m_strSource, "#Region ""?MF_MCA_Support.+?#End Region", "#Region ""MF_MCA_Support""" & vbCrLf & vbCrLf & _
        "' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes" & vbCrLf & _
        "' made to code here will be overwritten." & vbCrLf & vbCrLf & _
        _strMCAScript & "#End Region", RegexOptions.Singleline)
    Else
      m_strSource = Regex.Replace(m_strSource, "#Region ""?MF_MCA_Support.+?#End Region", "#Region ""MF_MCA_Support""" & vbCrLf & vbCrLf & _
        "' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes" & vbCrLf & _
        "' made to code here will be overwritten." & vbCrLf & vbCrLf & "#End Region", RegexOptions.Singleline)
    End If

    If bOpenSupport Then
      sb = New StringBuilder
      sb.AppendLine("    <MiCode(FormScriptEventType.AutoAfterOpen)> _")
      sb.AppendLine("    Public Sub Form_AutoOpen(ByVal e as AfterOpenEventArgs)")
      sb.Append(strAutoOpen)
      sb.AppendLine("    End Sub")
      m_strSource = Regex.Replace(m_strSource, "#Region ""?MF_AutoOpen.+?#End Region", "#Region ""MF_AutoOpen""" & vbCrLf & vbCrLf & _
        "' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes" & vbCrLf & _
        "' made to code here will be overwritten." & vbCrLf & vbCrLf & _
        sb.ToString & _
        "#End Region", RegexOptions.Singleline)
    Else
      m_strSource = Regex.Replace(m_strSource, "#Region ""?MF_AutoOpen.+?#End Region", "#Region ""MF_AutoOpen""" & vbCrLf & vbCrLf & _
        "' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes" & vbCrLf & _
        "' made to code here will be overwritten." & vbCrLf & vbCrLf & _
        "#End Region", RegexOptions.Singleline)
    End If
    If bCloseSupport Then
      sb = New StringBuilder
      sb.AppendLine("    <MiCode(FormScriptEventType.AutoBeforeClose)> _")
      sb.AppendLine("    Public Sub Form_AutoBeforeClose(ByVal e as BeforeCloseEventArgs)")
      sb.Append(strAutoClose)
      sb.AppendLine("    End Sub")
      m_strSource = Regex.Replace(m_strSource, "#Region ""?MF_AutoClose.+?#End Region", "#Region ""MF_AutoClose""" & vbCrLf & vbCrLf & _
        "' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes" & vbCrLf & _
        "' made to code here will be overwritten." & vbCrLf & vbCrLf & _
        sb.ToString & _
        "#End Region", RegexOptions.Singleline)
    Else
      m_strSource = Regex.Replace(m_strSource, "#Region ""?MF_AutoClose.+?#End Region", "#Region ""MF_AutoClose""" & vbCrLf & vbCrLf & _
        "' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes" & vbCrLf & _
        "' made to code here will be overwritten." & vbCrLf & vbCrLf & _
        "#End Region", RegexOptions.Singleline)
    End If
  End Sub

  Dim _strSchemaScript As String
  Public Property SchemaScript() As String
    Get
      Return _strSchemaScript
    End Get
    Set(ByVal Value As String)
      _strSchemaScript = Value
      InjectMachineSource()
    End Set
  End Property

  Public Property Source() As String
    Get
      Return m_strSource
    End Get
    Set(ByVal Value As String)
      m_strSource = Value
    End Set
  End Property

  Public Sub AddReference(ByVal xref As MFScriptReference)
    For Each refActRef As MFScriptReference In m_aryReferences
      If refActRef.DLLName = xref.DLLName Then
        Exit Sub
      End If
    Next
    m_aryReferences.Add(xref)
  End Sub

  Public Sub AppendControlEventHandler(ByRef aControl As MFFormControl, ByVal anEventName As String, ByVal aScript As String)
    ' get the sigs for this ctl
    Dim xsig As ScriptSignature = Nothing
    For Each xsig_test As ScriptSignature In ScriptSignature.GetControlEventSigs(aControl, False)
      If xsig_test.EventName.Equals(anEventName) Then xsig = xsig_test
    Next
    If xsig Is Nothing Then Throw New Exception("Script Event not defined")

    ' add handler if necessary
    If Not Regex.Match(Source, Regex.Escape(xsig.AttributeSig), RegexOptions.Singleline).Success Then
      ' add the sig
      Dim strScript As String = vbCrLf & "    " & xsig.AttributeSig & " _ " & vbCrLf & _
                                "    " & xsig.FunctionSig & vbCrLf & _
                                "        " & vbCrLf & "    End Sub" & vbCrLf & vbCrLf
      Source = Regex.Replace(Source, "End Class", strScript & vbCrLf & "End Class")
    End If
    ' append script
    Dim strPatt As String = "(" & Regex.Escape(xsig.AttributeSig) & ".+?)End Sub"
    Source = Regex.Replace(Source, strPatt, "$1" & aScript & vbCrLf & "    End Sub", RegexOptions.Singleline)
  End Sub

  Public Sub AppendFormEventHandler(ByVal anEventName As String, ByVal aScript As String)
    ' get the sigs for the form
    Dim xsig As ScriptSignature = Nothing
    For Each xsig_test As ScriptSignature In ScriptSignature.GetFormEventSigs(False)
      If xsig_test.EventName.Equals(anEventName) Then xsig = xsig_test
    Next
    If xsig Is Nothing Then Throw New Exception("Script Event not defined")

    ' add handler if necessary
    If Not Regex.Match(Source, Regex.Escape(xsig.AttributeSig), RegexOptions.Singleline).Success Then
      ' add the sig
      Dim strScript As String = vbCrLf & "    " & xsig.AttributeSig & " _ " & vbCrLf & _
                                "    " & xsig.FunctionSig & vbCrLf & _
                                "        " & vbCrLf & "    End Sub" & vbCrLf & vbCrLf
      Source = Regex.Replace(Source, "End Class", strScript & vbCrLf & "End Class")
    End If
    ' append script
    Dim strPatt As String = "(" & Regex.Escape(xsig.AttributeSig) & ".+?)End Sub"
    Source = Regex.Replace(Source, strPatt, "$1" & aScript & vbCrLf & "    End Sub", RegexOptions.Singleline)
  End Sub

  Function VBSafeString(ByVal strin As String) As String
    Dim strOut As String = Regex.Replace(strin, """", """""")
    strOut = Regex.Replace(strOut, "(\r?\n)+", " ", RegexOptions.Singleline)
    Return strOut
  End Function

  Private Sub BuildValidationCallVB(ByRef xBuilder As ExpBuilder.VBBuilder, ByVal xrule As MFValidationRule, ByRef xexp As TalroVel.MiForms.Validation.Expression, ByVal strIndent As String, ByVal xsb As StringBuilder)
    Dim strShortDesc As String = VBSafeString(xrule.ShortDescription)
    Dim strLongDesc As String = VBSafeString(xrule.LongDescription)

    xsb.Append(strIndent & "Me.ValidationRule(""" & xrule.ID & """, bRes, """ & strShortDesc & """, """ & strLongDesc & """, ")

    xsb.Append("New String() {""")
    Dim aReleventFields() As String = xrule.RelevantFields
    xsb.Append(String.Join(""",""", aReleventFields))
    xsb.Append("""}, ")
    xsb.Append(xrule.Critical.ToString & ", ")
    xsb.Append(xrule.HighlightFields.ToString & ", ")
    xsb.Append("System.Drawing.Color.FromArgb(" & xrule.HighlightColorInt & ")")
    xsb.Append(")" & vbCrLf)
  End Sub

  Function JSSafeString(ByVal strin As String) As String
    Dim strOut As String = Regex.Replace(strin, """", "\""")
    strOut = Regex.Replace(strOut, "(\r?\n)+", " ", RegexOptions.Singleline)
    Return strOut
  End Function

  Private Sub BuildValidationCallJS(ByRef xBuilder As ExpBuilder.JSBuilder, ByVal xrule As MFValidationRule, ByRef xexp As TalroVel.MiForms.Validation.Expression, ByVal strIndent As String, ByVal xsb As StringBuilder)
    Dim strShortDesc As String = JSSafeString(xrule.ShortDescription)
    Dim strLongDesc As String = JSSafeString(xrule.LongDescription)
    Dim aReleventFields As String = "["
    For Each fieldName As String In xrule.RelevantFields
      aReleventFields &= "'" & fieldName & "',"
    Next
    aReleventFields = aReleventFields.Substring(0, aReleventFields.Length - 1)
    aReleventFields &= "]"
    Dim xClr As Color = Color.FromArgb(xrule.HighlightColorInt)
    xsb.Append(strIndent & "_Form.handleRule('" & xrule.ID & "', bRes, " & xrule.Critical.ToString.ToLower & ", """ & strShortDesc & """, """ & strLongDesc & """, " _
      & xrule.HighlightFields.ToString.ToLower & ", ""rgba(" & xClr.R & "," & xClr.G & "," & xClr.B & ", 0.5)"", " & aReleventFields & ");" & vbCrLf)
  End Sub

  Private Sub BuildExpressionScriptVB(ByRef xBuilder As ExpBuilder.VBBuilder, ByVal xrule As MFValidationRule, ByRef xexp As TalroVel.MiForms.Validation.Expression, ByVal strIndent As String, ByVal xsb As StringBuilder)
    Dim strExpr As String = xBuilder.BuildVBForExpression(xexp)
    strExpr = Regex.Replace(strExpr, "\r\n", vbCrLf & strIndent, RegexOptions.Singleline)
    If xexp.IsAssignment Then
      xsb.Append(strIndent & strExpr & vbCrLf)
    Else
      xsb.Append(strIndent & "bRes = " & strExpr & vbCrLf)
    End If
  End Sub
  Private Sub BuildExpressionScriptJS(ByRef xBuilder As ExpBuilder.JSBuilder, ByVal xrule As MFValidationRule, ByRef xexp As TalroVel.MiForms.Validation.Expression, ByVal strIndent As String, ByVal xsb As StringBuilder)
    Dim strExpr As String = xBuilder.BuildJSForExpression(xexp)
    strExpr = Regex.Replace(strExpr, "\r\n", vbCrLf & strIndent, RegexOptions.Singleline)
    If xexp.IsAssignment Then
      strExpr = strExpr.Replace("getValue", "setValue")
      strExpr = strExpr.Replace(") = ", ",")
      strExpr &= ");"
      xsb.Append(strIndent & strExpr & vbCrLf)
    Else
      xsb.Append(strIndent & "bRes = " & strExpr & ";" & vbCrLf)
    End If
  End Sub

  Sub BuildRuleScriptVB(ByRef xBuilder As ExpBuilder.VBBuilder, ByVal xrule As MFValidationRule, ByVal strIndent As String, ByVal xsb As StringBuilder, ByVal allRules As ArrayList)
    xsb.Append(vbCrLf)

    Dim baseIndent As String = strIndent
    Dim bailOutIndent As String
    bailOutIndent = strIndent

    xsb.Append(strIndent & "If e.ForceAllValidations = True")

    ' changing current validation rule to skip if script runs as the result of non-relevant field changing
    Dim relevantFields As List(Of String) = New List(Of String)
    For Each fld In xrule.RelevantFields 'add initial rules relevent fields
      If Not (relevantFields.Contains(fld)) Then
        relevantFields.Add(fld)
      End If
      For Each rule As MFValidationRule In allRules 'add related rules fields
        If (Not (rule Is xrule)) AndAlso rule.Enabled AndAlso rule.RelevantFields.Contains(fld) Then
          For Each current In rule.RelevantFields
            If Not (relevantFields.Contains(current)) Then
              relevantFields.Add(current)
            End If
          Next
        End If
      Next
    Next

    For Each fld In relevantFields
      xsb.Append(" OrElse e.Control is _" & fld)
    Next
    xsb.Append(" Then" & vbCrLf)

    strIndent &= "    "
    baseIndent &= "    "

    If xrule.RuleType = MFValidationRule.RuleTypeEnum.If Or xrule.RuleType = MFValidationRule.RuleTypeEnum.IfElse Then
      Dim strExpr As String = xBuilder.BuildVBForExpression(xrule.IfExp)
      strExpr = Regex.Replace(strExpr, "\r\n", vbCrLf & strIndent, RegexOptions.Singleline)
      If xrule.ContainsComparison Then
        xsb.Append(strIndent & "bRes = True" & vbCrLf)
      End If
      xsb.Append(strIndent & "If (" & strExpr & ") Then" & vbCrLf)
      strIndent &= "    "
    End If

    BuildExpressionScriptVB(xBuilder, xrule, xrule.Exp, strIndent, xsb)

    strIndent = baseIndent
    If xrule.RuleType = MFValidationRule.RuleTypeEnum.If Then
      xsb.Append(strIndent & "End If" & vbCrLf)
    ElseIf xrule.RuleType = MFValidationRule.RuleTypeEnum.IfElse Then
      xsb.Append(strIndent & "Else" & vbCrLf)
      strIndent &= "    "
      BuildExpressionScriptVB(xBuilder, xrule, xrule.ElseExp, strIndent, xsb)
      strIndent = baseIndent
      xsb.Append(strIndent & "End If" & vbCrLf)
    End If

    If xrule.ContainsComparison Then
      BuildValidationCallVB(xBuilder, xrule, xrule.Exp, strIndent, xsb)
    End If
    xsb.Append(bailOutIndent & "End If" & vbCrLf)
  End Sub

  Sub BuildRuleScriptJS(ByRef xBuilder As ExpBuilder.JSBuilder, ByVal xrule As MFValidationRule, ByVal strIndent As String, ByVal xsb As StringBuilder, ByVal allRules As ArrayList)
    xsb.Append(vbCrLf)

    Dim baseIndent As String = strIndent
    Dim bailOutIndent As String
    bailOutIndent = strIndent

    strIndent &= "    "
    baseIndent &= "    "

    xsb.Append(strIndent & "if (typeof triggeringField == 'undefined'")
    'changing current validation rule to skip if script runs as the result of non-relevant field changing
    Dim relevantFields As List(Of String) = New List(Of String)
    For Each fld In xrule.RelevantFields 'add initial rules relevent fields
      If Not (relevantFields.Contains(fld)) Then
        relevantFields.Add(fld)
      End If
      For Each rule As MFValidationRule In allRules 'add related rules fields
        If (Not (rule Is xrule)) AndAlso rule.Enabled AndAlso rule.RelevantFields.Contains(fld) Then
          For Each current In rule.RelevantFields
            If Not (relevantFields.Contains(current)) Then
              relevantFields.Add(current)
            End If
          Next
        End If
      Next
    Next

    For Each fld In relevantFields
      xsb.Append(" || triggeringField == '" & fld & "'")
    Next
    xsb.Append(")")

    xsb.Append(" {")
    xsb.AppendLine()

    If xrule.RuleType = MFValidationRule.RuleTypeEnum.If Or xrule.RuleType = MFValidationRule.RuleTypeEnum.IfElse Then
      Dim strExpr As String = xBuilder.BuildJSForExpression(xrule.IfExp)
      strExpr = Regex.Replace(strExpr, "\r\n", vbCrLf & strIndent, RegexOptions.Singleline)
      If xrule.ContainsComparison Then
        xsb.Append(strIndent & "bRes = true;" & vbCrLf)
      End If
      xsb.Append(strIndent & "if (" & strExpr & ") {" & vbCrLf)
      strIndent &= "    "
    End If

    BuildExpressionScriptJS(xBuilder, xrule, xrule.Exp, strIndent, xsb)

    strIndent = baseIndent
    If xrule.RuleType = MFValidationRule.RuleTypeEnum.If Then
      xsb.Append(strIndent & "}" & vbCrLf)
    ElseIf xrule.RuleType = MFValidationRule.RuleTypeEnum.IfElse Then
      xsb.Append(strIndent & "} else {" & vbCrLf)
      strIndent &= "    "
      BuildExpressionScriptJS(xBuilder, xrule, xrule.ElseExp, strIndent, xsb)
      strIndent = baseIndent
      xsb.Append(strIndent & "}" & vbCrLf)
    End If

    If xrule.ContainsComparison Then
      BuildValidationCallJS(xBuilder, xrule, xrule.Exp, strIndent, xsb)
    End If
    xsb.Append(strIndent & "}")
    xsb.AppendLine()

  End Sub

  Sub BuildAutoValidateScriptVB(ByRef xform As MFForm)
    AutoScript = ""
    Dim xBuilder As New ExpBuilder.VBBuilder
    Dim sb As StringBuilder = New StringBuilder
    Dim strIndent As String = "        "

    Dim hasAssignmentRules As Boolean = False
    Dim counter As Integer = 1
    For Each rule As MFValidationRule In xform.ValidationRules
      rule.ID = "VR" & counter
      counter += 1
    Next

    'First handle the normal rules
    For Each xrule As MFValidationRule In xform.ValidationRules
      If xrule.Enabled Then

        If xrule.ContainsAssignment Then
          'Set a boolean to flag the add of the assignment rules at the end
          hasAssignmentRules = True
        Else
          BuildRuleScriptVB(xBuilder, xrule, strIndent, sb, xform.ValidationRules)
        End If
      End If
    Next

    ' Now handle the assignment rules
    If hasAssignmentRules Then
      sb.Append(vbCrLf)

      ' Add a skipIfAssignments check
      ' if the form's current evaluate is triggered as a result of a FormControl's setValue();
      ' we do not need to execute the Assignment based validation rules.
      sb.Append(strIndent & "If (Not _bSkipAssignments) Then" & vbCrLf)
      strIndent = "            "

      sb.Append(strIndent & "_bSkipAssignments = True" & vbCrLf)
      For Each xrule As MFValidationRule In xform.ValidationRules
        If xrule.Enabled Then
          If xrule.ContainsAssignment Then
            BuildRuleScriptVB(xBuilder, xrule, strIndent, sb, xform.ValidationRules)
          End If
        End If
      Next

      sb.Append(vbCrLf & strIndent & "_bSkipAssignments = False" & vbCrLf)
      strIndent = "        "
      sb.Append(strIndent & "End If" & vbCrLf)
    End If


    If sb.Length > 0 Then
      sb.Insert(0, "    Private _bSkipAssignments as Boolean = False" & vbCrLf & _
        "    Public Sub AutoValidate(ByVal e as OnAutoValidateEventArgs)" & vbCrLf & _
        "        Dim bRes as Boolean" & vbCrLf & _
        "        If _bSkipAssignments = false Then" & vbCrLf & _
        "          _HighlightTable.Clear()" & vbCrLf & _
        "        End If" & vbCrLf)
      sb.Append(vbCrLf)
      sb.Append("        If _bSkipAssignments = False Then" & vbCrLf)
      sb.Append("          For Each entry as System.Collections.DictionaryEntry in _HighlightTable" & vbCrLf)
      sb.Append("              Dim htArray as System.Collections.Arraylist = entry.Value" & vbCrLf)
      sb.Append("              Dim bHighlight as Boolean = false" & vbCrLf)
      sb.Append("              Dim xColor as System.Drawing.Color" & vbCrLf)
      sb.Append("              Dim xRectColor as System.Drawing.Color" & vbCrLf)
      sb.Append("              Dim xctl as FormControl = entry.Key" & vbCrLf)
      sb.Append("              For Each highlightEntry as HighlightTableEntry in htArray" & vbCrLf)
      sb.Append("                If (highlightEntry.Highlight = true) Then" & vbCrLf)
      sb.Append("                  bHighlight = true" & vbCrLf)
      sb.Append("                  xColor = highlightEntry.HighlightColor" & vbCrLf)
      sb.Append("                  xRectColor = highlightEntry.HighlightRectangleColor" & vbCrLf)
      sb.Append("                End If" & vbCrLf)
      sb.Append("              Next" & vbCrLf)
      sb.Append("              If bHighlight = True Then" & vbCrLf)
      sb.Append("                xctl.HighlightColor = xColor" & vbCrLf)
      sb.Append("                xctl.HighlightRectangleColor = xRectColor" & vbCrLf)
      sb.Append("                xctl.Highlight = True" & vbCrLf)
      sb.Append("              Else" & vbCrLf)
      sb.Append("                xctl.Highlight = False" & vbCrLf)
      sb.Append("              End If" & vbCrLf)
      sb.Append("          Next" & vbCrLf)
      sb.Append("        End If" & vbCrLf)
      sb.Append("    End Sub" & vbCrLf)
    End If
    AutoValidateScript = sb.ToString
  End Sub

  Sub BuildAutoValidateScriptJS(ByRef xform As MFForm)
    AutoScript = ""
    Dim xBuilder As New ExpBuilder.JSBuilder
    Dim sb As StringBuilder = New StringBuilder
    Dim strIndent As String = "    "

    Dim hasAssignmentRules As Boolean = False

    Dim counter As Integer = 1
    For Each rule As MFValidationRule In xform.ValidationRules
      rule.ID = "VR" & counter
      counter += 1
    Next

    sb.Append("    function MFAutoValidate(triggeringField) {" & vbCrLf)
    ' Decl bRes variable
    sb.Append("        var bRes;" & vbCrLf)

    For Each xrule As MFValidationRule In xform.ValidationRules
      If xrule.Enabled Then

        If xrule.ContainsAssignment Then
          BuildRuleScriptJS(xBuilder, xrule, strIndent, sb, xform.ValidationRules)
        Else
          BuildRuleScriptJS(xBuilder, xrule, strIndent, sb, xform.ValidationRules)
        End If
      End If
    Next
    sb.Append("    }" & vbCrLf)

    m_strSource = Regex.Replace(m_strSource, JS_AUTO_GEN_WRAPPER, "// Region auto validation" & Environment.NewLine & sb.ToString & _
                                "  // End Region", RegexOptions.Singleline)

  End Sub

  Sub BuildMCAScript(ByRef xform As MFForm)
    Dim dp As DataPalette = Nothing
    For Each dpal As DataPalette In xform.DataPalettes
      If TypeOf dpal Is MCADataPalette Then dp = dpal
    Next
    Dim sb As New StringBuilder
    If dp IsNot Nothing Then
      Dim found As Boolean = False
      Dim barcodeScanner, rfidScanner, camera As DataPaletteItem
      barcodeScanner = Nothing
      rfidScanner = Nothing
      camera = Nothing
      'Scan the datapalette for any button mappings
      For Each item As DataPaletteItem In dp.Pages(0).Items
        If item.FormControlID <> 0 Then
          If item.Name = "Barcode Scanner" Then
            found = True
            barcodeScanner = item
          ElseIf item.Name = "RFID Scanner" Then
            found = True
            rfidScanner = item
          ElseIf item.Name = "Camera" Then
            found = True
            camera = item
          End If
        End If
      Next
      If found = True Then
        sb.AppendLine("    Dim tabletButtons As Intel.Healthcare.Device.Buttons")
        If barcodeScanner IsNot Nothing Then
          sb.AppendLine("    Dim barcodeEH As EventHandler(Of Intel.Healthcare.Device.BarcodeEventArgs)")
        End If
        If rfidScanner IsNot Nothing Then
          sb.AppendLine("    Dim rfidEH As EventHandler(Of Intel.Healthcare.Device.RfidEventArgs)")
        End If
        If camera IsNot Nothing Then
          sb.AppendLine("    Dim cameraEH As EventHandler(Of Intel.Healthcare.Device.CameraEventArgs)")
        End If
        sb.AppendLine("    Public Sub MCA_Init()")
        sb.AppendLine("      tabletButtons = New Intel.Healthcare.Device.Buttons(System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle)")
        If barcodeScanner IsNot Nothing Then
          sb.AppendLine("      barcodeEH = New EventHandler(Of Intel.Healthcare.Device.BarcodeEventArgs)(AddressOf MCA_BarcodeScanned)")
          sb.AppendLine("      AddHandler tabletButtons.BarcodesScanned, barcodeEH")
        End If
        If rfidScanner IsNot Nothing Then
          sb.AppendLine("      rfidEH = New EventHandler(Of Intel.Healthcare.Device.RfidEventArgs)(AddressOf MCA_RFIDScanned)")
          sb.AppendLine("      AddHandler tabletButtons.RfidTagsScanned, rfidEH")
        End If
        If camera IsNot Nothing Then
          sb.AppendLine("      cameraEH = New EventHandler(Of Intel.Healthcare.Device.CameraEventArgs)(AddressOf MCA_PictureTaken)")
          sb.AppendLine("      AddHandler tabletButtons.FramesCaptured, cameraEH")
        End If
        sb.AppendLine("    End Sub")
        sb.AppendLine("")
        sb.AppendLine("    Public Sub MCA_UnInit()")
        If barcodeScanner IsNot Nothing Then
          sb.AppendLine("      RemoveHandler tabletButtons.BarcodesScanned, barcodeEH")
        End If
        If rfidScanner IsNot Nothing Then
          sb.AppendLine("      RemoveHandler tabletButtons.RfidTagsScanned, rfidEH")
        End If
        If camera IsNot Nothing Then
          sb.AppendLine("      RemoveHandler tabletButtons.FramesCaptured, cameraEH")
        End If
        sb.AppendLine("    End Sub")
        sb.AppendLine("")
      End If

      If barcodeScanner IsNot Nothing Then
        sb.AppendLine("    Private Sub MCA_BarcodeScanned(ByVal sender As Object, ByVal e As Intel.Healthcare.Device.BarcodeEventArgs)")
        sb.AppendLine("      Try")
        sb.AppendLine("        Dim barcode As Intel.Healthcare.Barcode")
        sb.AppendLine("        dim tagData as String = """"")
        sb.AppendLine("        barcode = e.BarcodeReader.Barcodes(0)")
        sb.AppendLine("        tagData = barcode.Value")
        sb.AppendLine("        e.BarcodeReader.ReleaseDevice()")
        sb.AppendLine("        _" & xform.GetFormControlByID(barcodeScanner.FormControlID).Name & ".Value = tagData")
        sb.AppendLine("      Catch")
        sb.AppendLine("      End Try")
        sb.AppendLine("    End Sub")
        sb.AppendLine("")
      End If
      If rfidScanner IsNot Nothing Then
        sb.AppendLine("    Private Sub MCA_RFIDScanned(ByVal sender As Object, ByVal e As Intel.Healthcare.Device.RfidEventArgs)")
        sb.AppendLine("      Try")
        sb.AppendLine("        Dim rfid As Intel.Healthcare.RfidTag")
        sb.AppendLine("        rfid = e.RfidReader.RfidTags(0)")
        sb.AppendLine("        Dim tagData As String = """"")
        sb.AppendLine("        Dim count As Integer")
        sb.AppendLine("        For count = 0 To rfid.Data.Length - 1")
        sb.AppendLine("          If (rfid.Data(count) >= 32) Then")
        sb.AppendLine("            tagData &= Chr(rfid.Data(count))")
        sb.AppendLine("          End If")
        sb.AppendLine("        Next")
        sb.AppendLine("        e.RfidReader.ReleaseDevice()")
        sb.AppendLine("        _" & xform.GetFormControlByID(rfidScanner.FormControlID).Name & ".Value = tagData")
        sb.AppendLine("      Catch")
        sb.AppendLine("      End Try")
        sb.AppendLine("    End Sub")
        sb.AppendLine("")
      End If
      If camera IsNot Nothing Then
        sb.AppendLine("    Private Sub MCA_PictureTaken(ByVal sender As Object, ByVal e As Intel.Healthcare.Device.CameraEventArgs)")
        sb.AppendLine("      Try")
        sb.AppendLine("        Dim frame As Intel.Healthcare.Frame = e.Camera.Frames(e.Camera.Frames.Count - 1)")
        sb.AppendLine("        Dim tmp As String = System.IO.Path.GetTempFileName()")
        sb.AppendLine("        Dim fn As String = tmp + "".png""")
        sb.AppendLine("        frame.Image.Save(fn)")
        sb.AppendLine("        e.Camera.ReleaseDevice()")
        sb.AppendLine("        _" & xform.GetFormControlByID(camera.FormControlID).Name & ".SetImage(fn)")
        sb.AppendLine("        System.IO.File.Delete(fn)")
        sb.AppendLine("        System.IO.File.Delete(tmp)")
        sb.AppendLine("      Catch")
        sb.AppendLine("      End Try")
        sb.AppendLine("    End Sub")
      End If
    End If
    MCAScript = sb.ToString
  End Sub

  Sub BuildAutoScript(ByRef xform As MFForm)
    Dim sb As StringBuilder = New StringBuilder
    For Each xpage As MFFormPage In xform.Pages
      For Each xctl As MFFormControl In xpage.ControlList

        sb.Append(xctl.BuildAutoScript)
      Next
    Next
    If sb.Length > 0 Then
      sb.Insert(0, "    Public Sub AutoValidate(ByVal e as OnAutoValidateEventArgs)" & vbCrLf)
      sb.Append("    End Sub" & vbCrLf)
    End If
    AutoScript = sb.ToString
  End Sub

  Sub UpdateAutoScript(ByVal xform As MFForm)
    If m_bJS Then
      BuildAutoValidateScriptJS(xform)
    Else
      UpdateInstanceVariables(xform)
      BuildAutoScript(xform)
      BuildAutoValidateScriptVB(xform)
      BuildMCAScript(xform)
    End If
  End Sub


  Sub UpdateInstanceVariables(ByRef xform As MFForm)
    ' Build the region header
    Dim sb As StringBuilder = New StringBuilder
    sb.Append("#Region ""MF_Form_Control_Instance_Variables""")
    sb.Append(vbCrLf)
    sb.Append(vbCrLf)
    sb.Append("' Note: Do not edit code in this region as it is auto generated by the Designer. Any changes")
    sb.Append(vbCrLf)
    sb.Append("' made to code here will be overwritten.")
    sb.Append(vbCrLf)
    sb.Append(vbCrLf)

    ' Then add existing instance variables
    For Each xpage As MFFormPage In xform.Pages
      For Each xctl As MFFormControl In xpage.ControlList
        If xctl.ShapeType = MFForm.ShapeType.CheckboxGroup Then
          Dim cg As MFCheckboxGroup = xctl
          sb.Append("    <MiControl(""" & xctl.Name & """)> _")
          sb.Append(vbCrLf)
          sb.Append("    Public _")
          sb.Append(xctl.Name)
          sb.Append(" As ")
          sb.Append(xctl.RuntimeTypeName)
          sb.Append(vbCrLf)
          If cg.Mutex = False Then
            For Each ref As MFCheckbox In cg.Checkboxes
              sb.Append("    <MiControl(""")
              sb.Append(ref.Name)
              sb.Append(""")> _")
              sb.Append(vbCrLf)
              sb.Append("    Public _")
              sb.Append(ref.Name)
              sb.Append(" As TalroVel.MiForms.")
              sb.Append(ref.RuntimeTypeName)
              sb.Append(vbCrLf)
            Next
          End If
        Else

          sb.Append("    <MiControl(""")
          sb.Append(xctl.Name)
          sb.Append(""")> _")
          sb.Append(vbCrLf)
          sb.Append("    Public _")
          sb.Append(xctl.Name)
          sb.Append(" As ")
          sb.Append(xctl.RuntimeTypeName)
          sb.Append(vbCrLf)
        End If
      Next
    Next

    sb.Append("#End Region")

    ' Then replace instance variable region with new variables
    m_strSource = Regex.Replace(m_strSource.ToString, "#Region ""?MF_Form_Control_Instance_Variables.+?#End Region", sb.ToString, RegexOptions.Singleline)

  End Sub

  Sub WriteXML(ByVal form As MFForm, ByVal xfile As XmlTextWriter)
    If m_bWindowsMobile Then
      xfile.WriteStartElement("SCRIPT_WM")
      For Each refActRef As MFScriptReference In m_aryReferences
        refActRef.WriteXML(xfile)
      Next
      Dim strTempScriptFile As String = ""
      If Not Compile(form, strTempScriptFile, False) Then Throw New Exception("Script compilation failed")
      Dim xinfo As FileInfo = New FileInfo(strTempScriptFile)
      Dim bBin(xinfo.Length - 1) As Byte
      Dim xfs As FileStream = IO.File.OpenRead(strTempScriptFile)
      xfs.Read(bBin, 0, bBin.Length)
      xfs.Close()
      IO.File.Delete(strTempScriptFile)
      Dim strBin As String
      strBin = Convert.ToBase64String(bBin)
      xfile.WriteString(strBin)
    ElseIf m_bJS Then
      xfile.WriteStartElement("SCRIPT_JS")
      xfile.WriteString(m_strSource)
    Else
      xfile.WriteStartElement("SCRIPT")
      xfile.WriteAttributeString("LANGUAGE", "VB")
      xfile.WriteAttributeString("COMPILER_OPTIONS", _strCompilerOptions)
      xfile.WriteAttributeString("PRIVATE_BIN_PATH", Me.PrivateBinPath)
      If form.PrecompileScript Then
        xfile.WriteAttributeString("COMPILED", "YES")
      Else
        xfile.WriteAttributeString("COMPILED", "NO")
      End If
      For Each refActRef As MFScriptReference In m_aryReferences
        refActRef.WriteXML(xfile)
      Next
      If form.PrecompileScript Then
        Dim strTempScriptFile As String = ""
        If Not Compile(form, strTempScriptFile, False) Then Throw New Exception("Script compilation failed")
        Dim xinfo As FileInfo = New FileInfo(strTempScriptFile)
        Dim bBin(xinfo.Length - 1) As Byte
        Dim xfs As FileStream = IO.File.OpenRead(strTempScriptFile)
        xfs.Read(bBin, 0, bBin.Length)
        xfs.Close()
        IO.File.Delete(strTempScriptFile)
        Dim strBin As String
        strBin = Convert.ToBase64String(bBin)
        xfile.WriteString(strBin)
      Else
        xfile.WriteString(m_strSource)
      End If
    End If
    xfile.WriteEndElement()
  End Sub

  Sub SyncFormID(ByVal strOldID As String, ByVal strNewID As String)
    Source = Regex.Replace(Source, "FormBehavior_" & strOldID, "FormBehavior_" & strNewID, RegexOptions.Singleline)
  End Sub

  Protected Function GetScriptSkeleton() As String
    Dim xasm As [Assembly] = [Assembly].GetExecutingAssembly()
    If m_bWindowsMobile Then
      Dim str As String
      Dim strret As String
      Dim bytSkeletonWM() As Byte

      Dim xstr As Stream = xasm.GetManifestResourceStream("LorveVel.ScriptClassSkeletonWM.txt")
      ReDim bytSkeletonWM(xstr.Length - 1)
      xstr.Read(bytSkeletonWM, 0, xstr.Length)
      xstr.Close()
      Dim aEncoding As New System.Text.ASCIIEncoding
      str = aEncoding.GetString(bytSkeletonWM)

      strret = str
      Return strret
    ElseIf m_bJS Then
      Return GetNewestJSSkeleton()
    End If

    Dim strSkeleton As String
    Dim strResult As String
    Dim bytSkeleton() As Byte

    Dim xstrSkeleton As Stream = xasm.GetManifestResourceStream("LorveVel.ScriptClassSkeleton.txt")
    ReDim bytSkeleton(xstrSkeleton.Length - 1)
    xstrSkeleton.Read(bytSkeleton, 0, xstrSkeleton.Length)
    xstrSkeleton.Close()
    Dim xAsciiEncoding As New System.Text.ASCIIEncoding
    strSkeleton = xAsciiEncoding.GetString(bytSkeleton)

    strResult = strSkeleton
    Return strResult
  End Function

  Public Shared Function GetNewestJSSkeleton() As String
    Dim strret_ As String = My.Resources.ScriptClassSkeletonJSHeader & _
                    My.Resources.ScriptClassSkeletonJSFooter
    Return strret_
  End Function

  Public Shared Function GetLegacyJSSkeleton() As String
    Dim strret_ As String = My.Resources.ScriptClassSkeletonJS_legacy
    Return strret_
  End Function

  Public Sub InitializeSource(ByVal strFormID As String)
    Dim str As String = GetScriptSkeleton()
    str = Regex.Replace(str, "FORMID", strFormID)
    Source = str
  End Sub

  Public Shared Function GetWMSystemDir() As String
    Dim xregkey As RegistryKey = Registry.LocalMachine
    Try
      xregkey = xregkey.OpenSubKey("SOFTWARE\Microsoft\.NETCompactFramework\v3.5.0.0\InstallRoot")
      If xregkey Is Nothing Then
        Return ""
      End If
      Dim strDir As String = xregkey.GetValue("")
      strDir = Path.Combine(strDir, "WindowsCE")
      Return strDir
    Catch ex As Exception
      Return ""
    Finally
      If xregkey IsNot Nothing Then
        xregkey.Close()
      End If
    End Try
  End Function

  Sub InitializeCompilerOptions()
    If m_bWindowsMobile Then
      _strCompilerOptions = " /filealign:512 /nostdlib /netcf /define:""_MyType=""Windows"",PLATFORM=""AnyCPU"",PocketPC=TRUE"" /sdkpath:"""
      _strCompilerOptions &= "${WM_SYSTEM_DIR}"
      _strCompilerOptions &= """"
    End If
  End Sub

  Sub InitializeReferences()
    If m_aryReferences.Count > 0 Then
      Exit Sub
    End If

    If m_bWindowsMobile = False Then
      Dim xref As MFScriptReference
      xref = New MFScriptReference
      xref.AssemblyName = "System"
      xref.DLLName = xref.AssemblyName & ".dll"
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "System.Data"
      xref.DLLName = xref.AssemblyName & ".dll"
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "System.Drawing"
      xref.DLLName = xref.AssemblyName & ".dll"
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "System.Windows.Forms"
      xref.DLLName = xref.AssemblyName & ".dll"
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "System.Xml"
      xref.DLLName = xref.AssemblyName & ".dll"
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "mscorlib"
      xref.DLLName = xref.AssemblyName & ".dll"
      AddReference(xref)
    Else
      Dim strSystemDir As String = GetWMSystemDir()
      Dim xref As MFScriptReference
      xref = New MFScriptReference
      xref.AssemblyName = "System"
      xref.DLLName = Path.Combine("${WM_SYSTEM_DIR}", "System.dll")
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "System.Data"
      xref.DLLName = Path.Combine("${WM_SYSTEM_DIR}", "System.Data.dll")
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "System.Drawing"
      xref.DLLName = Path.Combine("${WM_SYSTEM_DIR}", "System.Drawing.dll")
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "System.Windows.Forms"
      xref.DLLName = Path.Combine("${WM_SYSTEM_DIR}", "System.Windows.Forms.dll")
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "System.Xml"
      xref.DLLName = Path.Combine("${WM_SYSTEM_DIR}", "System.Xml.dll")
      AddReference(xref)

      xref = New MFScriptReference
      xref.AssemblyName = "mscorlib"
      xref.DLLName = Path.Combine("${WM_SYSTEM_DIR}", "mscorlib.dll")
      AddReference(xref)
    End If
  End Sub

  Function Compile(ByVal xform As MFForm, ByRef strFile As String, Optional ByVal bDelete As Boolean = True) As Boolean
    For Each r As MFScriptReference In References
      r.UpdateFromFullPath()
    Next
    Dim bResult As Boolean = False
    Dim strUniqueDirectory As String = IO.Path.Combine(Path.GetTempPath(), "MFD")
    strUniqueDirectory = IO.Path.Combine(strUniqueDirectory, "MFDS_" & Guid.NewGuid.ToString)
    Dim strExecPath As String = Application.ExecutablePath
    strExecPath = Path.GetDirectoryName(strExecPath)

    ' Create directory
    Try
      If Not Directory.Exists(strUniqueDirectory) Then
        Directory.CreateDirectory(strUniqueDirectory)
      End If
    Catch ex As Exception
      Globals.LogLine("Failed to create " & strUniqueDirectory & ": " & ex.Message)
      Return False
    End Try

    ' Create new script engine and run
    Dim xengine As New ScriptEngine("VB", True)
    xengine.cAssemblyNamespace = ""
    xengine.cClassName = "FormBehavior_" & xform.FormID
    xengine.CreateAppDomain("MFD", xform.Name, strExecPath, strUniqueDirectory, PrivateBinPath)

    ' ---------------------------------------------------------------
    ' ---------------------------------------------------------------
    ' Compile the source
    ' ---------------------------------------------------------------
    ' ---------------------------------------------------------------
    Dim strCurrentDir As String = Directory.GetCurrentDirectory
    Try
      AddAssemblies(xengine, strUniqueDirectory, strExecPath)

      Directory.SetCurrentDirectory(strUniqueDirectory)
      bResult = xengine.CompileAssembly(Source, CompilerOptions, PrivateBinPath)
    Catch ex As Exception
      Globals.LogLine("Failed to compile script: " & ex.Message)
      Return False
    Finally
      Directory.SetCurrentDirectory(strCurrentDir)
      If bResult Then
        strFile = Path.Combine(strUniqueDirectory, xengine.Results.CompiledAssembly.FullName.Split(","c)(0))
        strFile &= ".dll"
      Else
        strFile = ""
      End If

      xengine.UnloadAppDomain()
      xengine.Release()
      xengine = Nothing

      For Each strTempFile As String In Directory.GetFiles(strUniqueDirectory)
        If bDelete Or Not (strTempFile = strFile) Then
          File.Delete(strTempFile)
        End If
      Next
      If bDelete Then
        Directory.Delete(strUniqueDirectory)
      End If
    End Try

    Return bResult
  End Function

  Private Sub AddAssemblies(ByVal xengine As ScriptEngine, ByVal strAssemblyPath As String, ByVal strAppPath As String)
    ' Assembly added
    If m_bWindowsMobile Then
      xengine.AddAssembly(strAppPath & "\TalroVel.MiForms.MiFormsComponentWM.dll")
    Else
      xengine.AddAssembly(strAppPath & "\TalroVel.MiForms.MiFormsComponent.dll")
    End If

    xengine.AddAssembly(strAppPath & "\TalroVel.MiApp.Server.ServerInterface.dll")

    ' Add references
    For Each refActRef As MFScriptReference In m_aryReferences
      If refActRef.DLLName <> "" Then
        If refActRef.DLL Is Nothing Then
          Try
            xengine.AddAssembly(refActRef.DLLName)
          Catch ex As Exception
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_LoadReference"), refActRef.DLLName) & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
            Exit Sub
          End Try
        Else
          Dim bLoaded As Boolean = False
          Dim strRefDLL As String = strAssemblyPath & "\" & refActRef.DLLName
          Try
            Dim xfilestream As FileStream = New FileStream(strRefDLL, FileMode.OpenOrCreate, FileAccess.Write)
            Globals.LogLine("Writing " & refActRef.AssemblyName & " to " & strRefDLL)
            xfilestream.Write(refActRef.DLL, 0, refActRef.DLL.Length)
            xfilestream.Close()
            bLoaded = True
          Catch ex As Exception
            Globals.LogLine("Failed to write to " & strRefDLL & ": " & ex.Message)
          End Try
          Try
            xengine.AddAssembly(strRefDLL)
          Catch ex As Exception
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_LoadReference"), refActRef.DLLName) & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
            Exit Sub
          End Try
        End If
      End If
    Next
  End Sub

  Dim m_hshHandledEvents As New Hashtable
  Sub CheckForHandlers(Optional ByVal strSource As String = "")
    Dim matchArray As MatchCollection
    If strSource = "" Then
      matchArray = Regex.Matches(Source, "^\s*?(<MiCode.+?>)", RegexOptions.Singleline Or RegexOptions.Multiline)
    Else
      matchArray = Regex.Matches(strSource, "^\s*?(<MiCode.+?>)", RegexOptions.Singleline Or RegexOptions.Multiline)
    End If
    m_hshHandledEvents.Clear()
    For Each xmatch As Match In matchArray
      For lngIdx As Integer = 1 To xmatch.Groups.Count - 1
        Try
          m_hshHandledEvents.Add(xmatch.Groups(lngIdx).Value, 1)
        Catch ex As Exception
          ' Don't really care if we fail to add (it means that the event was added already)
        End Try
      Next
    Next
  End Sub
  Function HasHandler(ByVal strAttributeSig As String) As Boolean
    Return m_hshHandledEvents.Contains(strAttributeSig)
  End Function

End Class
