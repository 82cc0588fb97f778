' Stand-in for the outside library TalroVel.MiForms.Scripting, which can't be had here: compiles form scripts with Roslyn.
Imports System.CodeDom.Compiler
Imports System.IO
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic

Namespace TalroVel.MiForms.Scripting
    Public Class ScriptEngine
        Public cAssemblyNamespace As String = ""
        Public cClassName As String = ""
        Private m_aRefs As New List(Of String)
        Private m_aDirs As New List(Of String)
        Private m_xResults As CompilerResults

        Public Sub New(ByVal strLanguage As String, ByVal bFlag As Boolean)
            If strLanguage <> "VB" Then Throw New NotSupportedException(strLanguage)
        End Sub

        Public ReadOnly Property Results() As CompilerResults
            Get
                Return m_xResults
            End Get
        End Property

        ' Nothing is loaded apart: the folders only serve to find references.
        Public Sub CreateAppDomain(ByVal strName As String, ByVal strFormName As String, ByVal strAppPath As String, ByVal strBaseDir As String, ByVal strPrivateBinPath As String)
            m_aDirs.Clear()
            m_aDirs.AddRange({strBaseDir, strAppPath, Path.Combine(strAppPath, If(strPrivateBinPath, ""))})
        End Sub

        Public Sub AddAssembly(ByVal strPath As String)
            m_aRefs.Add(strPath)
        End Sub

        Public Sub UnloadAppDomain()
        End Sub

        Public Sub Release()
            m_aRefs.Clear()
        End Sub

        Public Shared Function GetWMSystemDir() As String
            Try
                Using xKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETCompactFramework\v3.5.0.0\InstallRoot")
                    If xKey Is Nothing Then Return ""
                    Return Path.Combine(CStr(xKey.GetValue("")), "WindowsCE")
                End Using
            Catch
                Return ""
            End Try
        End Function

        ' A reference by path, else by file name from the engine's folders, the program's folder and the running framework.
        ' One that can't be found (e.g. TalroVel.MiApp.Server.ServerInterface.dll) is left out.
        Private Function FindReference(ByVal strRef As String, ByVal strPrivateBinPath As String) As String
            Dim strPath = strRef.Replace("\"c, Path.DirectorySeparatorChar)
            If File.Exists(strPath) Then Return Path.GetFullPath(strPath)
            Dim strName = Path.GetFileName(strPath)
            If Not strName.EndsWith(".dll", StringComparison.OrdinalIgnoreCase) Then strName &= ".dll"
            Dim strFramework = Path.GetDirectoryName(GetType(Object).Assembly.Location)
            For Each strDir In m_aDirs.Concat({Directory.GetCurrentDirectory(), AppDomain.CurrentDomain.BaseDirectory, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, If(strPrivateBinPath, "")), strFramework, Path.Combine(strFramework, "Facades")})
                If strDir <> "" AndAlso File.Exists(Path.Combine(strDir, strName)) Then Return Path.Combine(strDir, strName)
            Next
            Return Nothing
        End Function

        ' Compiles into <cClassName>.dll in the current folder; options are vbc's (/optionstrict+, /imports:, /rootnamespace:, ...).
        Public Function CompileAssembly(ByVal strSource As String, ByVal strOptions As String, ByVal strPrivateBinPath As String) As Boolean
            Dim xArgs = VisualBasicCommandLineParser.Default.Parse(CommandLineParser.SplitCommandLineIntoArguments(If(strOptions, ""), False), Directory.GetCurrentDirectory(), Nothing)
            Dim xOptions = xArgs.CompilationOptions.WithOutputKind(OutputKind.DynamicallyLinkedLibrary)
            If xOptions.RootNamespace = "" Then xOptions = xOptions.WithRootNamespace(If(cAssemblyNamespace, ""))
            Dim aRefs As New Dictionary(Of String, MetadataReference)(StringComparer.OrdinalIgnoreCase)
            For Each strRef In m_aRefs.Concat({"mscorlib", "System", "System.Core", "System.Data", "System.Drawing", "System.Windows.Forms", "System.Xml", "Microsoft.VisualBasic"})
                Dim strFile = FindReference(strRef, strPrivateBinPath)
                If strFile IsNot Nothing AndAlso Not aRefs.ContainsKey(Path.GetFileName(strFile)) Then aRefs(Path.GetFileName(strFile)) = MetadataReference.CreateFromFile(strFile)
            Next
            Dim strName = If(cClassName <> "", cClassName, "FormScript")
            Dim xTree = VisualBasicSyntaxTree.ParseText(strSource, xArgs.ParseOptions)
            Dim xComp = VisualBasicCompilation.Create(strName, {xTree}, aRefs.Values, xOptions)
            Dim strOut = Path.Combine(Directory.GetCurrentDirectory(), strName & ".dll")
            Dim xEmit As Emit.EmitResult
            Using xStream As New MemoryStream()
                xEmit = xComp.Emit(xStream)
                If xEmit.Success Then File.WriteAllBytes(strOut, xStream.ToArray())
            End Using
            m_xResults = New CompilerResults(New TempFileCollection())
            For Each d In xEmit.Diagnostics.Where(Function(x) x.Severity >= DiagnosticSeverity.Warning)
                Dim xPos = d.Location.GetLineSpan().StartLinePosition
                Dim bSource = d.Location.IsInSource
                m_xResults.Errors.Add(New CompilerError("", If(bSource, xPos.Line + 1, 0), If(bSource, xPos.Character + 1, 0), d.Id, d.GetMessage()) With {.IsWarning = d.Severity = DiagnosticSeverity.Warning})
            Next
            If xEmit.Success Then
                m_xResults.PathToAssembly = strOut
                m_xResults.CompiledAssembly = Reflection.Assembly.Load(File.ReadAllBytes(strOut))
            End If
            Return xEmit.Success
        End Function
    End Class
End Namespace
