' Stand-in for the outside library TalroVel.MiForms (BizRules), which can't be had here.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace TalroVel.MiForms.BizRules

    ' A 4.x business rule; Type is the MFBusinessRule.BusinessRuleType name.
    Public Class BusinessRuleSpec
        Public Property Expression As String = ""
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property ResultField As String = ""
        Public Property SourceField As String = ""
        Public Property Type As String = ""
        Public Property IsNonCritical As Boolean
    End Class

    ' Turns 4.x rules into form script lines. Rule expressions name fields in square brackets
    ' ([Age] >= 18) and may use C-style operators (==, !=, &&, ||, !), which become VB ones.
    '   Validation:     Me.Validate(name, CBool(expr), description, description, fields, critical)
    '   Assignment:     _Result.Value = CStr(expr)
    '   TextAssignment: If CBool(expr) Then _Result.Value = _Source.Value
    '   Action:         the expression as a statement
    Public Class BizRuleToVbScriptConverter

        Public Sub AppendControlAfterSetDataScript(sb As StringBuilder, rules As ArrayList)
            AppendRules(sb, rules)
        End Sub

        Public Sub AppendFormOnValidationScript(sb As StringBuilder, rules As ArrayList)
            AppendRules(sb, rules)
        End Sub

        Private Shared Sub AppendRules(sb As StringBuilder, rules As ArrayList)
            Const Indent As String = "        "
            For Each r As BusinessRuleSpec In rules
                Dim expr As String = ToVb(r.Expression)
                sb.Append(Indent & "' Business rule: " & OneLine(r.Name) & vbCrLf)
                Select Case r.Type
                    Case "Validation"
                        Dim fields As New List(Of String)
                        For Each m As Match In Regex.Matches(r.Expression, "\[([^\]]+)\]")
                            If Not fields.Contains(m.Groups(1).Value) Then fields.Add(m.Groups(1).Value)
                        Next
                        Dim d As String = Quote(r.Description)
                        sb.Append(Indent & "Me.Validate(" & Quote(r.Name) & ", CBool(" & expr & "), " & d & ", " & d & ", " & Quote(String.Join(",", fields)) & ", " & (Not r.IsNonCritical).ToString() & ")" & vbCrLf)
                    Case "Assignment"
                        sb.Append(Indent & "_" & r.ResultField & ".Value = CStr(" & expr & ")" & vbCrLf)
                    Case "TextAssignment"
                        sb.Append(Indent & "If CBool(" & expr & ") Then _" & r.ResultField & ".Value = _" & r.SourceField & ".Value" & vbCrLf)
                    Case "Action"
                        sb.Append(Indent & expr & vbCrLf)
                    Case Else
                        sb.Append(Indent & "' (" & OneLine(r.Type) & " rules are not converted) " & OneLine(r.Expression) & vbCrLf)
                End Select
            Next
        End Sub

        ' Rewrites the parts of the expression outside string literals.
        Private Shared Function ToVb(expr As String) As String
            Dim parts() As String = OneLine(expr).Split(""""c)
            For i As Integer = 0 To parts.Length - 1 Step 2
                Dim p As String = Regex.Replace(parts(i), "\[([^\]]+)\]", "_$1.Value")
                p = p.Replace("==", "=").Replace("!=", "<>").Replace("&&", " AndAlso ").Replace("||", " OrElse ")
                parts(i) = Regex.Replace(p, "!", " Not ")
            Next
            Return String.Join("""", parts).Trim()
        End Function

        Private Shared Function OneLine(s As String) As String
            Return Regex.Replace(If(s, ""), "\s*(\r?\n)+\s*", " ")
        End Function

        Private Shared Function Quote(s As String) As String
            Return """" & OneLine(s).Replace("""", """""") & """"
        End Function
    End Class

End Namespace
