' Stand-in for the outside library TalroVel.MiForms.Validation, which can't be had here.
' The validation-rule model: rules of up to three expressions, each a list of sub-expressions on form fields.
' Classes are [Serializable] with public fields, so XmlSerializer, BinaryFormatter and DataContractJsonSerializer all take them.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

Namespace TalroVel.MiForms.Validation

  Public Enum ComparisonContextEnum
    StringContext
    NumericContext
    DateContext
    InkContext
    ImageContext
    FileContext
    RecordingContext
  End Enum

  Public Enum ComparisonEnum
    eq
    neq
    lt
    lte
    gt
    gte
    contains
    assign
  End Enum

  Public Enum ConjunctionEnum
    AndOp
    OrOp
  End Enum

  ' One form field with its script accessors: *Script for the VB script, *Calc for the JavaScript one.
  <Serializable>
  Public Class Field
    Public Name, ValueScript, ValueCalc, NumericScript, NumericCalc As String
    Public CanSummarize As Boolean
    Public DateScript, DateCalc As String
    Public IsDate As Boolean
    Public InkScript, InkCalc, ImageScript, ImageCalc, FileScript, FileCalc, RecordingsScript, RecordingsCalc, Label As String
    Public IsInternalField As Boolean

    Public Sub New()
    End Sub

    Public Sub New(name As String, valueScript As String, valueCalc As String, numericScript As String, numericCalc As String,
                   canSummarize As Boolean, dateScript As String, dateCalc As String, isDate As Boolean,
                   inkScript As String, inkCalc As String, imageScript As String, imageCalc As String,
                   fileScript As String, fileCalc As String, recordingsScript As String, recordingsCalc As String, label As String)
      Me.Name = name : Me.ValueScript = valueScript : Me.ValueCalc = valueCalc
      Me.NumericScript = numericScript : Me.NumericCalc = numericCalc : Me.CanSummarize = canSummarize
      Me.DateScript = dateScript : Me.DateCalc = dateCalc : Me.IsDate = isDate
      Me.InkScript = inkScript : Me.InkCalc = inkCalc : Me.ImageScript = imageScript : Me.ImageCalc = imageCalc
      Me.FileScript = fileScript : Me.FileCalc = fileCalc : Me.RecordingsScript = recordingsScript : Me.RecordingsCalc = recordingsCalc
      Me.Label = label
    End Sub

    ' The VB (script) or JavaScript (calc) accessor for a context; "" when the field has none.
    Public Function Accessor(ctx As ComparisonContextEnum, js As Boolean) As String
      Dim a As String
      Select Case ctx
        Case ComparisonContextEnum.NumericContext : a = If(js, NumericCalc, NumericScript)
        Case ComparisonContextEnum.DateContext : a = If(js, DateCalc, DateScript)
        Case ComparisonContextEnum.InkContext : a = If(js, InkCalc, InkScript)
        Case ComparisonContextEnum.ImageContext : a = If(js, ImageCalc, ImageScript)
        Case ComparisonContextEnum.FileContext : a = If(js, FileCalc, FileScript)
        Case ComparisonContextEnum.RecordingContext : a = If(js, RecordingsCalc, RecordingsScript)
        Case Else : a = If(js, ValueCalc, ValueScript)
      End Select
      Return If(a, "")
    End Function

    Public Overrides Function ToString() As String
      Return If(String.IsNullOrEmpty(Label), Name, Label)
    End Function
  End Class

  <Serializable>
  Public Class ComparisonOperator
    Public ComparisonContext As ComparisonContextEnum
    Public Comparison As ComparisonEnum
    Public [Not] As Boolean
    Public HasRHS As Boolean = True

    Public Sub New()
    End Sub

    Public Sub New(ctx As ComparisonContextEnum, cmp As ComparisonEnum, bNot As Boolean, bRHS As Boolean)
      ComparisonContext = ctx : Comparison = cmp : [Not] = bNot : HasRHS = bRHS
    End Sub

    Public ReadOnly Property IsPresenceTest As Boolean
      Get
        Return ComparisonContext >= ComparisonContextEnum.InkContext
      End Get
    End Property

    Public Function SameAs(o As ComparisonOperator) As Boolean
      Return o IsNot Nothing AndAlso o.ComparisonContext = ComparisonContext AndAlso o.Comparison = Comparison AndAlso o.Not = [Not] AndAlso o.HasRHS = HasRHS
    End Function

    Public Overrides Function ToString() As String
      If Not HasRHS Then
        Dim empty As Boolean = (Comparison = ComparisonEnum.eq) Xor [Not]
        If Not IsPresenceTest Then Return If(empty, "is empty", "is not empty")
        Return If(empty, "has no ", "has ") & ComparisonContext.ToString().Replace("Context", "").ToLower()
      End If
      Dim s = {"=", "<>", "<", "<=", ">", ">=", "contains", "is set to"}(Comparison)
      If [Not] Then s = "not " & s
      If ComparisonContext = ComparisonContextEnum.NumericContext Then s &= " (number)"
      If ComparisonContext = ComparisonContextEnum.DateContext Then s &= " (date)"
      Return s
    End Function
  End Class

  ' One operand of a right-hand side, joined to the one before by Operator ("" for the first).
  <Serializable>
  Public Class OpTuple
    Public [Operator] As String = ""
    Public IsField As Boolean
    Public Field As Field
    Public Value As String = ""

    Public Overrides Function ToString() As String
      If IsField Then Return "[" & Field.Name & "]"
      Return Value
    End Function
  End Class

  <Serializable>
  Public Class NumericOpTuple
    Inherits OpTuple
  End Class

  <Serializable>
  Public Class StringOpTuple
    Inherits OpTuple
    Public Overrides Function ToString() As String
      If IsField Then Return MyBase.ToString()
      Return """" & Value & """"
    End Function
  End Class

  ' A date operand: the first is a date (yyyy-MM-dd or a date field), later ones are day counts added or taken away.
  <Serializable>
  Public Class DateOpTuple
    Inherits OpTuple
  End Class

  <Serializable>
  Public Class RHSExpression
    <XmlArrayItem(GetType(NumericOpTuple)), XmlArrayItem(GetType(StringOpTuple)), XmlArrayItem(GetType(DateOpTuple)), XmlArrayItem(GetType(OpTuple))>
    Public Operands As New ArrayList()

    Public Overrides Function ToString() As String
      Dim s As String = ""
      For Each o As OpTuple In Operands
        s &= If(s = "", "", " " & o.Operator & " ") & o.ToString()
      Next
      ' A lone string constant shows bare unless it could be read back as something else.
      If Operands.Count = 1 AndAlso TypeOf Operands(0) Is StringOpTuple AndAlso Not DirectCast(Operands(0), OpTuple).IsField Then
        Dim v As String = DirectCast(Operands(0), OpTuple).Value
        If v.IndexOfAny("[""".ToCharArray()) < 0 AndAlso v.Trim() = v AndAlso v <> "" Then s = v
      End If
      Return s
    End Function
  End Class

  <Serializable>
  Public Class NumericRHSExpression
    Inherits RHSExpression
  End Class

  <Serializable>
  Public Class StringRHSExpression
    Inherits RHSExpression
  End Class

  <Serializable>
  Public Class DateRHSExpression
    Inherits RHSExpression
  End Class

  <Serializable>
  Public Class SubExp
    Public Conjunction As ConjunctionEnum ' joins this sub-expression to the one before
    Public Field As Field
    Public CompOp As New ComparisonOperator()
    Public StringRHSExpression As New StringRHSExpression()
    Public NumericRHSExpression As New NumericRHSExpression()
    Public DateRHSExpression As New DateRHSExpression()

    <XmlIgnore>
    Public ReadOnly Property RHS As RHSExpression
      Get
        Select Case CompOp.ComparisonContext
          Case ComparisonContextEnum.NumericContext : Return NumericRHSExpression
          Case ComparisonContextEnum.DateContext : Return DateRHSExpression
          Case Else : Return StringRHSExpression
        End Select
      End Get
    End Property

    Public Sub GetRelevantFields(names As Hashtable)
      If Field IsNot Nothing AndAlso Not Field.IsInternalField Then names(Field.Name) = True
      If Not CompOp.HasRHS Then Return
      For Each o As OpTuple In RHS.Operands
        If o.IsField AndAlso o.Field IsNot Nothing AndAlso Not o.Field.IsInternalField Then names(o.Field.Name) = True
      Next
    End Sub

    Public Sub ReplaceField(strOld As String, xField As Field)
      If Field IsNot Nothing AndAlso Field.Name = strOld Then Field = xField
      For Each r As RHSExpression In {StringRHSExpression, NumericRHSExpression, DateRHSExpression}
        For Each o As OpTuple In r.Operands
          If o.IsField AndAlso o.Field IsNot Nothing AndAlso o.Field.Name = strOld Then o.Field = xField
        Next
      Next
    End Sub

    Public Overrides Function ToString() As String
      Return "[" & If(Field Is Nothing, "?", Field.Name) & "] " & CompOp.ToString() & If(CompOp.HasRHS, " " & RHS.ToString(), "")
    End Function
  End Class

  <Serializable>
  Public Class Expression
    <XmlArrayItem(GetType(SubExp))>
    Public SubExps As New ArrayList()

    ' An assignment expression sets fields; otherwise it is a condition.
    Public ReadOnly Property IsAssignment As Boolean
      Get
        For Each se As SubExp In SubExps
          If se.CompOp.Comparison = ComparisonEnum.assign Then Return True
        Next
        Return False
      End Get
    End Property

    Public Sub GetRelevantFields(names As Hashtable)
      For Each se As SubExp In SubExps
        se.GetRelevantFields(names)
      Next
    End Sub

    Public Sub ReplaceField(strOld As String, xField As Field)
      For Each se As SubExp In SubExps
        se.ReplaceField(strOld, xField)
      Next
    End Sub

    Public Overrides Function ToString() As String
      Dim s As String = ""
      For i As Integer = 0 To SubExps.Count - 1
        Dim se As SubExp = DirectCast(SubExps(i), SubExp)
        If i > 0 Then s &= If(se.Conjunction = ConjunctionEnum.OrOp, " Or ", " And ")
        s &= se.ToString()
      Next
      Return s
    End Function
  End Class

  <Serializable>
  Public Class ValidationRule
    ' Two naming families for the same three kinds; the synonyms are left out of XML so each value has one name there.
    Public Enum RuleTypeEnum
      Simple = 0
      IfThen = 1
      <XmlIgnore> [If] = 1
      IfThenElse = 2
      <XmlIgnore> IfElse = 2
      <XmlIgnore> ElseType = 2
    End Enum

    Public ID As String = ""
    Public Enabled As Boolean = True
    Public Critical As Boolean
    Public HighlightFields As Boolean = True
    Public HighlightColorInt As Integer = System.Drawing.Color.Red.ToArgb()
    Public ShortDescription As String = ""
    Public LongDescription As String = ""
    Public RuleType As RuleTypeEnum
    ' Exp is the body: the whole rule when Simple, the Then part otherwise (ThenExp is the same expression).
    Public Exp As New Expression()
    Public IfExp As Expression
    Public ElseExp As Expression

    <XmlIgnore>
    Public Property ThenExp As Expression
      Get
        Return Exp
      End Get
      Set(value As Expression)
        Exp = value
      End Set
    End Property

    ' The expressions the rule type uses, If part first.
    Private Function UsedExps() As List(Of Expression)
      Dim l As New List(Of Expression)()
      If RuleType <> RuleTypeEnum.Simple Then l.Add(IfExp)
      l.Add(Exp)
      If RuleType = RuleTypeEnum.IfThenElse Then l.Add(ElseExp)
      l.RemoveAll(Function(x) x Is Nothing)
      Return l
    End Function

    <XmlIgnore>
    Public ReadOnly Property RelevantFields As String()
      Get
        Dim names As New List(Of String)()
        For Each x In UsedExps()
          For Each se As SubExp In x.SubExps
            Dim one As New Hashtable()
            se.GetRelevantFields(one)
            For Each n As String In one.Keys
              If Not names.Contains(n) Then names.Add(n)
            Next
          Next
        Next
        Return names.ToArray()
      End Get
    End Property

    ' True when the Then or Else body checks something (and so reports a validation result).
    Public ReadOnly Property ContainsComparison As Boolean
      Get
        Return BodyHas(False)
      End Get
    End Property

    Public ReadOnly Property ContainsAssignment As Boolean
      Get
        Return BodyHas(True)
      End Get
    End Property

    Private Function BodyHas(assignment As Boolean) As Boolean
      For Each x In {Exp, If(RuleType = RuleTypeEnum.IfThenElse, ElseExp, Nothing)}
        If x IsNot Nothing AndAlso x.SubExps.Count > 0 AndAlso x.IsAssignment = assignment Then Return True
      Next
      Return False
    End Function

    Public Sub ReplaceField(strOld As String, xField As Field)
      For Each x In {Exp, IfExp, ElseExp}
        If x IsNot Nothing Then x.ReplaceField(strOld, xField)
      Next
    End Sub

    ' A deep copy of the same runtime type.
    Public Shared Function Clone(rule As ValidationRule) As ValidationRule
      Dim bf As New BinaryFormatter()
      Using ms As New MemoryStream()
        bf.Serialize(ms, rule)
        ms.Position = 0
        Return DirectCast(bf.Deserialize(ms), ValidationRule)
      End Using
    End Function

    ' Types a serializer must know besides ValidationRule: the expression parts and the loaded subclasses of ValidationRule.
    Public Shared Function GetExtraTypes() As List(Of Type)
      Dim l As New List(Of Type) From {GetType(Expression), GetType(SubExp), GetType(Field), GetType(ComparisonOperator),
        GetType(RHSExpression), GetType(NumericRHSExpression), GetType(StringRHSExpression), GetType(DateRHSExpression),
        GetType(OpTuple), GetType(NumericOpTuple), GetType(StringOpTuple), GetType(DateOpTuple), GetType(ArrayList)}
      For Each a In AppDomain.CurrentDomain.GetAssemblies()
        If a.IsDynamic Then Continue For
        Dim ts As Type()
        Try
          ts = a.GetTypes()
        Catch ex As Reflection.ReflectionTypeLoadException ' e.g. the designer's WPF window under Mono: the rest still counts
          ts = ex.Types
        End Try
        For Each t In ts
          If t IsNot Nothing AndAlso t.IsSubclassOf(GetType(ValidationRule)) Then l.Add(t)
        Next
      Next
      Return l
    End Function

    Public Overrides Function ToString() As String
      Return ShortDescription
    End Function
  End Class
End Namespace
