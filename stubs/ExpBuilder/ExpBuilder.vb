' Stand-in for the outside library ExpBuilder, which can't be had here.
' The expression editor control and the VB/JavaScript code generators for validation rules.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports TalroVel.MiForms.Validation

Namespace ExpBuilder

  ' Edits one expression: rows of field, comparison and value, joined by And/Or.
  ' Values: [Field] names a field, "text" a string, numbers, dates as yyyy-MM-dd; operators need spaces around them
  ' (numbers + - * /, text &, a date + or - a number of days).
  Public Class ExpBuilder
    Inherits UserControl

    Private Class Row
      Public Conj As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 55}
      Public Fld As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 170}
      Public Cmp As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 150}
      Public Val As New TextBox With {.Width = 200}
      Public Del As New Button With {.Text = "X", .Width = 30, .Height = 23}
      Public ReadOnly Property All As Control()
        Get
          Return {Conj, Fld, Cmp, Val, Del}
        End Get
      End Property
    End Class

    Private ReadOnly _fields As ArrayList
    Private ReadOnly _rows As New List(Of Row)()
    Private ReadOnly _btnAdd As New Button With {.Text = "Add condition", .Width = 110}
    Public Property ThenMode As Boolean
    Public Property AllowAssignment As Boolean = True

    Public Sub New()
      Me.New(New ArrayList())
    End Sub

    Public Sub New(fields As ArrayList)
      _fields = fields
      AddHandler _btnAdd.Click, Sub() AddSubExpPanel(Nothing)
      Controls.Add(_btnAdd)
      LayoutRows()
    End Sub

    Public Sub ClearExpression()
      For Each r In _rows.ToArray()
        RemoveRow(r)
      Next
    End Sub

    Public Sub LoadExpression(x As Expression)
      ClearExpression()
      If x IsNot Nothing Then
        For Each se As SubExp In x.SubExps
          AddSubExpPanel(se)
        Next
      End If
      If _rows.Count = 0 Then AddSubExpPanel(Nothing)
    End Sub

    Public Sub AddSubExpPanel(se As SubExp)
      Dim r As New Row()
      r.Conj.Items.AddRange({"And", "Or"})
      r.Conj.SelectedIndex = 0
      r.Fld.Items.AddRange(_fields.ToArray())
      AddHandler r.Fld.SelectedIndexChanged, Sub() FillComparisons(r)
      AddHandler r.Cmp.SelectedIndexChanged, Sub() r.Val.Enabled = r.Cmp.SelectedItem IsNot Nothing AndAlso DirectCast(r.Cmp.SelectedItem, ComparisonOperator).HasRHS
      AddHandler r.Del.Click, Sub() RemoveRow(r)
      If se IsNot Nothing Then
        If se.Conjunction = ConjunctionEnum.OrOp Then r.Conj.SelectedIndex = 1
        If se.Field IsNot Nothing Then
          Dim f As Object = FindField(se.Field.Name)
          If f Is Nothing Then f = se.Field : r.Fld.Items.Add(f)
          r.Fld.SelectedItem = f
        End If
        For Each op As ComparisonOperator In r.Cmp.Items
          If op.SameAs(se.CompOp) Then r.Cmp.SelectedItem = op
        Next
        If r.Cmp.SelectedItem Is Nothing Then r.Cmp.SelectedIndex = r.Cmp.Items.Add(se.CompOp)
        If se.CompOp.HasRHS Then r.Val.Text = se.RHS.ToString()
      End If
      _rows.Add(r)
      Controls.AddRange(r.All)
      LayoutRows()
    End Sub

    Private Sub RemoveRow(r As Row)
      For Each c In r.All
        Controls.Remove(c)
        c.Dispose()
      Next
      _rows.Remove(r)
      LayoutRows()
    End Sub

    Private Sub LayoutRows()
      Dim p As Point = AutoScrollPosition
      Dim y As Integer = 4 + p.Y
      For i As Integer = 0 To _rows.Count - 1
        Dim x As Integer = 4 + p.X
        _rows(i).Conj.Visible = i > 0
        For Each c In _rows(i).All
          c.Location = New Point(x, y)
          x += c.Width + 5
        Next
        y += 28
      Next
      _btnAdd.Location = New Point(64 + p.X, y)
    End Sub

    Private Function FindField(name As String) As Field
      For Each f As Field In _fields
        If f.Name = name Then Return f
      Next
      Return Nothing
    End Function

    ' The comparisons a field offers, by the accessors it has.
    Private Sub FillComparisons(r As Row)
      r.Cmp.Items.Clear()
      Dim f = TryCast(r.Fld.SelectedItem, Field)
      If f Is Nothing Then Return
      Dim S = ComparisonContextEnum.StringContext
      Dim l As New List(Of ComparisonOperator) From {
        New ComparisonOperator(S, ComparisonEnum.eq, False, False), New ComparisonOperator(S, ComparisonEnum.eq, True, False),
        New ComparisonOperator(S, ComparisonEnum.eq, False, True), New ComparisonOperator(S, ComparisonEnum.neq, False, True),
        New ComparisonOperator(S, ComparisonEnum.contains, False, True), New ComparisonOperator(S, ComparisonEnum.contains, True, True)}
      Dim assignable As New List(Of ComparisonContextEnum) From {S}
      For Each ctx In {ComparisonContextEnum.NumericContext, ComparisonContextEnum.DateContext}
        If Has(f, ctx) Then
          assignable.Add(ctx)
          For c As Integer = ComparisonEnum.eq To ComparisonEnum.gte
            l.Add(New ComparisonOperator(ctx, CType(c, ComparisonEnum), False, True))
          Next
        End If
      Next
      For ctx As Integer = ComparisonContextEnum.InkContext To ComparisonContextEnum.RecordingContext
        If Has(f, CType(ctx, ComparisonContextEnum)) Then
          l.Add(New ComparisonOperator(CType(ctx, ComparisonContextEnum), ComparisonEnum.neq, False, False))
          l.Add(New ComparisonOperator(CType(ctx, ComparisonContextEnum), ComparisonEnum.eq, False, False))
        End If
      Next
      If ThenMode AndAlso AllowAssignment Then
        For Each ctx In assignable
          l.Add(New ComparisonOperator(ctx, ComparisonEnum.assign, False, True))
        Next
      End If
      r.Cmp.Items.AddRange(l.ToArray())
    End Sub

    Private Shared Function Has(f As Field, ctx As ComparisonContextEnum) As Boolean
      Return f.Accessor(ctx, False) <> "" OrElse f.Accessor(ctx, True) <> ""
    End Function

    ' Reads a value box into operands; Nothing when it does not parse.
    Private Function ParseRHS(ctx As ComparisonContextEnum, text As String) As ArrayList
      text = text.Trim()
      If text = "" Then Return Nothing
      Dim parts As String() = If(ctx = ComparisonContextEnum.StringContext AndAlso text.IndexOfAny("[""".ToCharArray()) < 0,
        {text}, Regex.Split(text, "\s+([-+*/&])\s+"))
      Dim ops As String = If(ctx = ComparisonContextEnum.NumericContext, "+-*/", If(ctx = ComparisonContextEnum.DateContext, "+-", "&+"))
      Dim l As New ArrayList()
      For i As Integer = 0 To parts.Length - 1 Step 2
        Dim o As OpTuple = If(ctx = ComparisonContextEnum.NumericContext, New NumericOpTuple(),
          If(ctx = ComparisonContextEnum.DateContext, CType(New DateOpTuple(), OpTuple), New StringOpTuple()))
        If i > 0 Then
          o.Operator = parts(i - 1)
          If Not ops.Contains(o.Operator) Then Return Nothing
        End If
        Dim p As String = parts(i).Trim()
        ' After the first date operand, operands are day counts.
        Dim want As ComparisonContextEnum = If(ctx = ComparisonContextEnum.DateContext AndAlso i > 0, ComparisonContextEnum.NumericContext, ctx)
        Dim d As Double, dt As Date
        If p.StartsWith("[") AndAlso p.EndsWith("]") Then
          o.IsField = True
          o.Field = FindField(p.Substring(1, p.Length - 2))
          If o.Field Is Nothing OrElse Not Has(o.Field, want) Then Return Nothing
        ElseIf want = ComparisonContextEnum.NumericContext Then
          If Not Double.TryParse(p, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return Nothing
          o.Value = d.ToString("R", CultureInfo.InvariantCulture)
        ElseIf want = ComparisonContextEnum.DateContext Then
          If Not Date.TryParseExact(p, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then Return Nothing
          o.Value = p
        Else
          o.Value = If(p.Length >= 2 AndAlso p.StartsWith("""") AndAlso p.EndsWith(""""), p.Substring(1, p.Length - 2), p)
        End If
        l.Add(o)
      Next
      Return l
    End Function

    ' Every row complete and readable, and either all conditions or all assignments.
    Public ReadOnly Property IsValid As Boolean
      Get
        If _rows.Count = 0 Then Return False
        Dim assigns As Integer = 0
        For Each r In _rows
          Dim op = TryCast(r.Cmp.SelectedItem, ComparisonOperator)
          If r.Fld.SelectedItem Is Nothing OrElse op Is Nothing Then Return False
          If op.HasRHS AndAlso ParseRHS(op.ComparisonContext, r.Val.Text) Is Nothing Then Return False
          If op.Comparison = ComparisonEnum.assign Then
            If Not (ThenMode AndAlso AllowAssignment) Then Return False
            assigns += 1
          End If
        Next
        Return assigns = 0 OrElse assigns = _rows.Count
      End Get
    End Property

    Public Function GetExpression() As Expression
      Dim x As New Expression()
      For Each r In _rows
        Dim op = TryCast(r.Cmp.SelectedItem, ComparisonOperator)
        If r.Fld.SelectedItem Is Nothing OrElse op Is Nothing Then Continue For
        Dim se As New SubExp With {.Field = DirectCast(r.Fld.SelectedItem, Field),
          .Conjunction = If(r.Conj.SelectedIndex = 1, ConjunctionEnum.OrOp, ConjunctionEnum.AndOp),
          .CompOp = New ComparisonOperator(op.ComparisonContext, op.Comparison, op.Not, op.HasRHS)}
        If op.HasRHS Then
          Dim ops = ParseRHS(op.ComparisonContext, r.Val.Text)
          If ops IsNot Nothing Then se.RHS.Operands.AddRange(ops)
        End If
        x.SubExps.Add(se)
      Next
      Return x
    End Function
  End Class

  ' Turns an expression into script text: a condition, or assignment statements one per line.
  Public MustInherit Class ScriptBuilder
    Private ReadOnly js As Boolean

    Protected Sub New(bJS As Boolean)
      js = bJS
    End Sub

    Protected Function Build(x As Expression) As String
      If x Is Nothing OrElse x.SubExps.Count = 0 Then Return If(js, "true", "True")
      Dim s As String = ""
      If x.IsAssignment Then
        For Each se As SubExp In x.SubExps
          ' MFScript turns the JS "_Form.getValue('X') = v" into "_Form.setValue('X',v);" and ends only the last line.
          If s <> "" Then s &= If(js, ");", "") & vbCrLf
          s &= Assign(se)
        Next
        Return s
      End If
      For Each se As SubExp In x.SubExps
        If s <> "" Then s &= If(se.Conjunction = ConjunctionEnum.OrOp, If(js, " || ", " OrElse "), If(js, " && ", " AndAlso "))
        s &= "(" & Condition(se) & ")"
      Next
      Return s
    End Function

    Private Function Acc(f As Field, ctx As ComparisonContextEnum) As String
      Dim a As String = f.Accessor(ctx, js)
      Return If(a = "", f.Accessor(ComparisonContextEnum.StringContext, js), a)
    End Function

    Private Function NotOf(c As String) As String
      Return If(js, "!(", "Not (") & c & ")"
    End Function

    Private Function DateOf(a As String) As String
      Return If(js, "new Date(" & a & ").setHours(0, 0, 0, 0)", "(" & a & ").Date")
    End Function

    Private Function Condition(se As SubExp) As String
      Dim op As ComparisonOperator = se.CompOp
      Dim ctx = op.ComparisonContext
      Dim c As String
      Dim empty As Boolean = (op.Comparison = ComparisonEnum.eq) Xor op.Not ' for the tests without a right-hand side
      If op.IsPresenceTest Then
        c = Acc(se.Field, ctx)
        Return If(empty, NotOf(c), c)
      ElseIf Not op.HasRHS Then
        Dim a As String = Acc(se.Field, ComparisonContextEnum.StringContext)
        Return If(js, If(empty, "!(" & a & ")", "!!(" & a & ")"), a & If(empty, " = """"", " <> """""))
      Else
        Dim lhs As String = Acc(se.Field, ctx)
        If ctx = ComparisonContextEnum.DateContext Then lhs = DateOf(lhs)
        Dim rhs As String = RhsText(se.RHS, ctx, False)
        If op.Comparison = ComparisonEnum.contains Then
          c = If(js, "String(" & lhs & ").indexOf(" & rhs & ") >= 0", "CStr(" & lhs & ").Contains(" & rhs & ")")
        Else
          c = lhs & " " & If(js, {"==", "!=", "<", "<=", ">", ">="}, {"=", "<>", "<", "<=", ">", ">="})(op.Comparison) & " " & rhs
        End If
      End If
      Return If(op.Not, NotOf(c), c)
    End Function

    Private Function Assign(se As SubExp) As String
      Dim ctx = se.CompOp.ComparisonContext
      Dim rhs As String = RhsText(se.RHS, ctx, True)
      If js Then
        If ctx = ComparisonContextEnum.DateContext Then rhs = "new Date(" & rhs & ")"
        Return se.Field.ValueCalc & " = " & rhs
      End If
      Return se.Field.ValueScript & " = " & If(ctx = ComparisonContextEnum.StringContext, rhs, "CStr(" & rhs & ")")
    End Function

    Private Function RhsText(r As RHSExpression, ctx As ComparisonContextEnum, assigning As Boolean) As String
      Dim s As String = ""
      For Each o As OpTuple In r.Operands
        If ctx = ComparisonContextEnum.DateContext AndAlso s <> "" Then ' a day count
          Dim n As String = If(o.IsField, Acc(o.Field, ComparisonContextEnum.NumericContext), o.Value)
          s = If(js, s & " " & o.Operator & " (" & n & ") * 86400000", "(" & s & ").AddDays(" & If(o.Operator = "-", "-", "") & "(" & n & "))")
          Continue For
        End If
        Dim v As String
        If o.IsField Then
          v = Acc(o.Field, ctx)
          If ctx = ComparisonContextEnum.DateContext Then v = DateOf(v)
          ' Keeps MFScript's getValue -> setValue rewrite of a JS assignment off the right-hand side.
          If js AndAlso assigning Then v = v.Replace(".getValue(", "['get' + 'Value'](")
        ElseIf ctx = ComparisonContextEnum.NumericContext Then
          v = o.Value
        ElseIf ctx = ComparisonContextEnum.DateContext Then
          Dim d As Date = Date.ParseExact(o.Value, "yyyy-MM-dd", CultureInfo.InvariantCulture)
          v = If(js, "new Date(" & d.Year & ", " & (d.Month - 1) & ", " & d.Day & ").getTime()", "New Date(" & d.Year & ", " & d.Month & ", " & d.Day & ")")
        Else
          v = If(js, """" & o.Value.Replace("\", "\\").Replace("""", "\""") & """", """" & o.Value.Replace("""", """""") & """")
        End If
        If s = "" Then
          s = v
        Else
          s &= " " & If(ctx = ComparisonContextEnum.StringContext, If(js, "+", "&"), o.Operator) & " " & v
        End If
      Next
      Return s
    End Function
  End Class

  Public Class VBBuilder
    Inherits ScriptBuilder
    Public Sub New()
      MyBase.New(False)
    End Sub
    Public Function BuildVBForExpression(x As Expression) As String
      Return Build(x)
    End Function
  End Class

  Public Class JSBuilder
    Inherits ScriptBuilder
    Public Sub New()
      MyBase.New(True)
    End Sub
    Public Function BuildJSForExpression(x As Expression) As String
      Return Build(x)
    End Function
  End Class
End Namespace
