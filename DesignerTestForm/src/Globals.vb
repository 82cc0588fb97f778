''' <summary>
''' What the test runner's forms read from the shared resources part, and its exception log.
''' </summary>
Module Globals
    Public Class rm
        Public Shared Function GetString(strMessage As String) As String
            Return TalroVel.MiForms.Designer.Resources.Messages.Get(strMessage)
        End Function
    End Class

    Public Sub DumpException(ByVal ex As Exception)
        Console.WriteLine("Exception: " & ex.GetType().FullName & ": " & ex.Message & vbCrLf & ex.StackTrace)
    End Sub

    ''' <summary>
    ''' Reads the arguments the designer writes: -mft file -w inches -h inches [-script_assembly dll]
    ''' [-script_namespace ns] [-mfl file], then runs the test form.
    ''' </summary>
    <STAThread()> Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim dlg As New TestFormDlg
        Dim fWidth As Single = 8.5F, fHeight As Single = 11.0F
        For i As Integer = 0 To args.Length - 2
            Select Case args(i).ToLower()
                Case "-mft" : dlg.FormToLoad = args(i + 1)
                Case "-w" : fWidth = Single.Parse(args(i + 1), Globalization.CultureInfo.InvariantCulture)
                Case "-h" : fHeight = Single.Parse(args(i + 1), Globalization.CultureInfo.InvariantCulture)
                Case "-script_assembly" : dlg.ScriptAssembly = args(i + 1)
                Case "-script_namespace" : dlg.ScriptClassNameSpace = args(i + 1)
                Case "-mfl" : dlg.MFL = args(i + 1)
            End Select
        Next
        dlg.SetCanvasSize(fWidth, fHeight)
        Application.Run(dlg)
    End Sub
End Module
