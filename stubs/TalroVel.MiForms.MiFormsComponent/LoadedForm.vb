' Stand-in for the open-form state, script host and datapaths of TalroVel.MiForms.MiFormsComponent, which can't be had here.
Imports System.IO
Imports System.Reflection

Namespace TalroVel.MiForms
    ' A form opened in the component: current page, values, validation errors, script instance and script log.
    Public Class LoadedForm
        Public ReadOnly Form As Form, Validator As New Validator
        Public CurrentPage As Integer = 1, Script As Object, Verbose As Boolean
        Private ReadOnly m_xLog As New Text.StringBuilder
        Public Event Changed As EventHandler

        Public Sub New(ByVal xForm As Form)
            Form = xForm
        End Sub

        Public ReadOnly Property ScriptLog() As String
            Get
                Return m_xLog.ToString()
            End Get
        End Property

        Public Sub Log(ByVal strLine As String)
            m_xLog.AppendLine(DateTime.Now.ToString("HH:mm:ss") & "  " & strLine)
        End Sub

        Public Function GetControl(ByVal strName As String) As FormControl
            Return Form.GetControl(strName)
        End Function

        ' Loads the script class FormBehavior_<FormID> from the given assembly, else from the template's compiled script.
        Friend Sub LoadScript(ByVal strAssembly As String, ByVal strNamespace As String)
            Dim xAsm As [Assembly]
            Try
                If strAssembly <> "" Then
                    xAsm = [Assembly].LoadFrom(strAssembly)
                ElseIf Form.ScriptAssembly IsNot Nothing Then
                    xAsm = [Assembly].Load(Form.ScriptAssembly)
                ElseIf Form.ScriptSource <> "" Then
                    xAsm = CompileScript()
                    If xAsm Is Nothing Then Return
                Else
                    Log("The form has no script")
                    Return
                End If
            Catch ex As Exception
                Log("Could not load the script assembly " & strAssembly & ": " & ex.Message)
                Return
            End Try
            Dim strClass = "FormBehavior_" & Form.FormID
            Dim xType = xAsm.GetType(If(strNamespace <> "", strNamespace & ".", "") & strClass)
            If xType Is Nothing Then xType = xAsm.GetTypes().FirstOrDefault(Function(t) t.Name = strClass)
            If xType Is Nothing Then
                Log("No class " & strClass & " in " & xAsm.GetName().Name)
                Return
            End If
            Script = Activator.CreateInstance(xType)
            If TypeOf Script Is FormScript Then CType(Script, FormScript).Form = Me
            For Each xField In xType.GetFields()
                For Each xAttr As MiControlAttribute In xField.GetCustomAttributes(GetType(MiControlAttribute), True)
                    Dim xCtl = GetControl(xAttr.Name)
                    If xCtl IsNot Nothing AndAlso xField.FieldType.IsInstanceOfType(xCtl) Then xField.SetValue(Script, xCtl) Else Log("Script field " & xField.Name & " has no matching control " & xAttr.Name)
                Next
            Next
            Log("Script class " & xType.FullName & " loaded")
        End Sub

        ' Compiles the template's script source with its references (embedded ones are written to a temporary folder).
        Private Function CompileScript() As [Assembly]
            Dim strDir = Path.Combine(Path.GetTempPath(), "MFR_" & Guid.NewGuid().ToString("N")), strCurrent = Directory.GetCurrentDirectory()
            Directory.CreateDirectory(strDir)
            Dim xEngine As New Scripting.ScriptEngine("VB", True) With {.cClassName = "FormBehavior_" & Form.FormID}
            xEngine.CreateAppDomain("MFR", Form.Name, AppDomain.CurrentDomain.BaseDirectory, strDir, "")
            xEngine.AddAssembly(GetType(Form).Assembly.Location)
            For Each xRef In Form.ScriptReferences
                If xRef.Value IsNot Nothing Then File.WriteAllBytes(Path.Combine(strDir, Path.GetFileName(xRef.Key)), xRef.Value)
                xEngine.AddAssembly(xRef.Key)
            Next
            Try
                Directory.SetCurrentDirectory(strDir)
                If xEngine.CompileAssembly(Form.ScriptSource, Form.ScriptOptions, "") Then Log("Script compiled") : Return xEngine.Results.CompiledAssembly
                For Each xErr As CodeDom.Compiler.CompilerError In xEngine.Results.Errors
                    If Not xErr.IsWarning Then Log("Script line " & xErr.Line & ": " & xErr.ErrorText)
                Next
                Return Nothing
            Finally
                Directory.SetCurrentDirectory(strCurrent)
            End Try
        End Function

        ' Calls the script's handlers of an event (a page or control event names its page or control).
        Public Function RaiseScriptEvent(ByVal xType As [Enum], ByVal strName As String, ByVal e As ScriptEventArgs) As ScriptEventArgs
            e.Form = Me
            If Script Is Nothing Then Return e
            For Each xMethod In Script.GetType().GetMethods()
                For Each xAttr As MiCodeAttribute In xMethod.GetCustomAttributes(GetType(MiCodeAttribute), True)
                    If Not xAttr.EventType.Equals(xType) OrElse (strName IsNot Nothing AndAlso xAttr.Name <> strName) Then Continue For
                    If Verbose Then Log("Event " & xType.ToString() & ": " & xMethod.Name)
                    Try
                        xMethod.Invoke(Script, {e})
                    Catch ex As TargetInvocationException
                        Log("Script error in " & xMethod.Name & ": " & ex.InnerException.Message)
                    End Try
                Next
            Next
            Return e
        End Function

        ' Sets a field's value as data entry does: the set-data events, then the auto validation.
        Public Sub SetValue(ByVal xCtl As FormControl, ByVal strValue As String)
            xCtl.Value = strValue
            If Verbose Then Log(xCtl.Name & " = " & strValue)
            RaiseScriptEvent(ControlScriptEventType.AfterSetData, xCtl.Name, New AfterSetDataEventArgs With {.Control = xCtl})
            RaiseScriptEvent(FormScriptEventType.AfterSetData, Nothing, New AfterSetDataEventArgs With {.Control = xCtl})
            AutoValidate(xCtl)
        End Sub

        Public Sub AutoValidate(ByVal xCtl As FormControl)
            RaiseScriptEvent(FormScriptEventType.OnAutoValidate, Nothing, New OnAutoValidateEventArgs With {.Control = xCtl, .ForceAllValidations = xCtl Is Nothing})
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ' Records the outcome of a validation check; a change raises ValidationRuleViolated or ValidationRuleSatisfied.
        Public Sub SetValidation(ByVal strID As String, ByVal bOK As Boolean, ByVal strShort As String, ByVal strLong As String, ByVal aFields As String(), ByVal bCritical As Boolean)
            Dim xOld = Validator.Find(strID)
            If xOld IsNot Nothing Then Validator.ValidationErrors.Remove(xOld)
            Dim xErr As New ValidationError With {.ID = strID, .DescriptionShort = strShort, .DescriptionLong = strLong, .RelevantFields = aFields, .Critical = bCritical}
            If Not bOK Then Validator.ValidationErrors.Add(xErr)
            If (xOld Is Nothing) = bOK Then Return
            Log("Validation " & strID & If(bOK, " satisfied", " violated: " & strShort))
            If bOK Then RaiseScriptEvent(FormScriptEventType.ValidationRuleSatisfied, Nothing, New ValidationRuleSatisfiedEventArgs With {.ValidationError = xErr}) _
                Else RaiseScriptEvent(FormScriptEventType.ValidationRuleViolated, Nothing, New ValidationRuleViolatedEventArgs With {.ValidationError = xErr})
        End Sub

        ' The named fields and their values, in page order.
        Friend Function FieldValues() As List(Of KeyValuePair(Of String, String))
            Return Form.Pages.Cast(Of FormPage).SelectMany(Function(p) p.Controls.Cast(Of FormControl)).Where(Function(c) c.Name <> "").Select(Function(c) New KeyValuePair(Of String, String)(c.Name, c.Value)).ToList()
        End Function
    End Class
End Namespace

Namespace TalroVel.MiForms.DataPaths
    Public Class CSVImporter
        ' Picklist rows from the datapath's CSV file: the mapped columns when it has headers and datamaps, else all columns.
        Public Function ImportFromCSV(ByVal xForm As Form, ByVal xDP As CSVDataPath) As ArrayList
            If Not File.Exists(xDP.FileName) Then Return Nothing
            Dim aRows = File.ReadAllLines(xDP.FileName).Where(Function(l) l.Trim() <> "").Select(AddressOf SplitCSV).ToList()
            Dim aCols As List(Of Integer) = Nothing
            If xDP.IncludeHeaders AndAlso aRows.Count > 0 Then
                Dim aHead = aRows(0)
                aRows.RemoveAt(0)
                If xDP.DataMaps.Count > 0 Then aCols = xDP.DataMaps.Cast(Of DataMap).Select(Function(m) aHead.IndexOf(m.CustField)).Where(Function(i) i >= 0).ToList()
            End If
            Dim aResult As New ArrayList
            For Each aRow In aRows
                aResult.Add(If(aCols Is Nothing OrElse aCols.Count = 0, New ArrayList(aRow), New ArrayList(aCols.Where(Function(i) i < aRow.Count).Select(Function(i) aRow(i)).ToArray())))
            Next
            Return aResult
        End Function

        Friend Shared Function SplitCSV(ByVal strLine As String) As List(Of String)
            Dim aFields As New List(Of String), sb As New Text.StringBuilder, bQuoted As Boolean
            For i = 0 To strLine.Length - 1
                Dim ch = strLine(i)
                If ch = """"c AndAlso bQuoted AndAlso i + 1 < strLine.Length AndAlso strLine(i + 1) = """"c Then
                    sb.Append(ch) : i += 1
                ElseIf ch = """"c Then
                    bQuoted = Not bQuoted
                ElseIf ch = ","c AndAlso Not bQuoted Then
                    aFields.Add(sb.ToString()) : sb.Clear()
                Else
                    sb.Append(ch)
                End If
            Next
            aFields.Add(sb.ToString())
            Return aFields
        End Function
    End Class

    Public Class ODBCImporter
        ' Picklist rows from the datapath's ODBC data source (DSN = DATABASENAME): its mapped columns, else all.
        Public Function ImportFromODBC(ByVal xForm As Form, ByVal xDP As ODBCDataPath) As ArrayList
            Dim strCols = String.Join(", ", xDP.DataMaps.Cast(Of DataMap).Select(Function(m) m.CustField).Where(Function(s) s <> ""))
            Dim strSQL = "SELECT " & If(strCols = "", "*", strCols) & " FROM " & xDP.Table & If(xDP.Where <> "", " WHERE " & xDP.Where, "") & If(xDP.OrderBy <> "", " ORDER BY " & xDP.OrderBy, "")
            Try
                Using xConn As New Data.Odbc.OdbcConnection("DSN=" & xDP.DatabaseName & If(xDP.UserName <> "", ";UID=" & xDP.UserName & ";PWD=" & xDP.Password, ""))
                    xConn.Open()
                    Dim xReader = New Data.Odbc.OdbcCommand(strSQL, xConn).ExecuteReader()
                    Dim aResult As New ArrayList
                    While xReader.Read()
                        Dim aRow As New ArrayList
                        For i = 0 To xReader.FieldCount - 1
                            aRow.Add(Convert.ToString(xReader.GetValue(i)))
                        Next
                        aResult.Add(aRow)
                    End While
                    Return aResult
                End Using
            Catch
                Return Nothing
            End Try
        End Function
    End Class

    Public Class DataPathExportModule
        ' Appends the form's values as one row to a CSV datapath's file (mapped fields, else all named fields).
        Public Function ExportDataPath(ByVal xLoaded As LoadedForm, ByVal xDP As DataPath) As ExportResult
            If Not TypeOf xDP Is CSVDataPath Then Return New ExportResult(False, "Datapath type " & xDP.DataPathType & " is not supported here.")
            Dim aPairs = xLoaded.FieldValues()
            If xDP.DataMaps.Count > 0 AndAlso Not xDP.IncludeAllFields Then
                aPairs = xDP.DataMaps.Cast(Of DataMap).Select(Function(m) New KeyValuePair(Of String, String)(If(m.CustField <> "", m.CustField, m.MiField), If(m.MiField <> "" AndAlso xLoaded.GetControl(m.MiField) IsNot Nothing, xLoaded.GetControl(m.MiField).Value, m.Value))).ToList()
            End If
            Dim fQuote = Function(s As String) If(s.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & s.Replace("""", """""") & """", s)
            Try
                Dim strFile = CType(xDP, CSVDataPath).FileName
                Dim sb As New Text.StringBuilder
                If xDP.IncludeHeaders AndAlso (Not File.Exists(strFile) OrElse New FileInfo(strFile).Length = 0) Then sb.AppendLine(String.Join(",", aPairs.Select(Function(p) fQuote(p.Key))))
                sb.AppendLine(String.Join(",", aPairs.Select(Function(p) fQuote(If(p.Value, "")))))
                File.AppendAllText(strFile, sb.ToString())
                xLoaded.Log("Datapath " & xDP.Name & ": " & aPairs.Count & " values written to " & strFile)
                Return New ExportResult(True, strFile)
            Catch ex As Exception
                Return New ExportResult(False, ex.Message)
            End Try
        End Function
    End Class
End Namespace
