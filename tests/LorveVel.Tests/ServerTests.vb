Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports LorveVel
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports TalroVel.MiForms.Designer.Resources
Imports Xunit.Abstractions

<Collection("Designer")>
Public Class ServerTests
    Implements IDisposable

    ''' <summary>
    ''' Receives the collected server lines in Dispose, so each test's output shows what the server
    ''' printed.
    ''' </summary>
    Private ReadOnly m_out As ITestOutputHelper
    ''' <summary>
    ''' Cleared in the constructor, so files the tests look for under it can only come from the
    ''' current run.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Work, "formserver")
    Private ReadOnly m_port As Integer
    Private ReadOnly m_server As Process
    ''' <summary>
    ''' Filled from the server's output event, which runs off the test thread, so every read and
    ''' write of it takes a lock on the list.
    ''' </summary>
    Private ReadOnly m_log As New List(Of String)
    ''' <summary>
    ''' Holds the values the constructor overwrites, with Nothing for values that were absent, so
    ''' Dispose can restore them.
    ''' </summary>
    Private ReadOnly m_saved As Dictionary(Of String, Object)
    ' The settings the upload and publish commands read, in the designer's key and its FAS subkey.
    Private Shared ReadOnly Settings As String() = {"Server", "ServerPort", "UploadPath", "UseHTTPS", "UploadTimeout", "CID", "Username", "Password", "FAS/ServiceController", "FAS/ServiceControllerPort", "FAS/FASServer", "FAS/Username", "FAS/Password"}

    ' The publish calls go to port 80 of the FAS server, so the stand-in listens there too when it can.
    Private ReadOnly m_port80 As Boolean

    Public Sub New(ByVal output As ITestOutputHelper)
        m_out = output
        ' Deleting earlier output here means an assert on a stored file cannot be satisfied by a
        ' previous test.
        If Directory.Exists(m_dir) Then Directory.Delete(m_dir, True)
        ' FreePort releases the port before the server starts, so the server binds the same
        ' number.
        m_port = FreePort()
        ' Port 80 is only probed here, and the server is asked to listen on it as well only when
        ' the probe could bind it.
        m_port80 = PortFree(80)
        Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/FormServer/bin/Debug/net48/FormServer.exe"))
        ' With port 5000 and port 80 free, the arguments become the quoted executable path, then
        ' --port 5000 --port 80 --dir and the quoted folder.
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" --port {1}{2} --dir ""{3}""", exe, m_port, If(m_port80, " --port 80", ""), m_dir)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        m_server = Process.Start(psi)
        ' Data is Nothing when the output stream ends, so only real lines are kept.
        AddHandler m_server.OutputDataReceived, Sub(s, e)
                                                    SyncLock m_log
                                                        If e.Data IsNot Nothing Then m_log.Add(e.Data)
                                                    End SyncLock
                                                End Sub
        ' The handler is attached before asynchronous reading starts, so no early line, such as
        ' the listening banner, is missed.
        m_server.BeginOutputReadLine()
        ' Log(1) waits for the banner, so the settings below are written only once the server
        ' prints that it is listening.
        Assert.StartsWith("FormServer listening", Log(1)(0))

        m_saved = SaveSettings(Settings)
        ' Each entry is Name=Value, and an empty value after the '=' writes an empty string. The
        ' upload server and the service controller both point at the one local server.
        For Each kv In {"Server=127.0.0.1", "ServerPort=" & m_port, "UploadPath=MFS", "UseHTTPS=No", "UploadTimeout=100", "CID=", "Username=", "Password=", "FAS/ServiceController=127.0.0.1", "FAS/ServiceControllerPort=" & m_port, "FAS/FASServer=127.0.0.1", "FAS/Username=", "FAS/Password="}
            ' For "FAS/ServiceControllerPort=5000" the name is "FAS/ServiceControllerPort":
            ' SettingKey opens the FAS subkey, Path.GetFileName leaves "ServiceControllerPort",
            ' and the text after the '=' is the value.
            Dim strName As String = kv.Substring(0, kv.IndexOf("="))
            SettingKey(strName).SetValue(Path.GetFileName(strName), kv.Substring(strName.Length + 1))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Settings are put back first, so they are restored even if stopping the server throws.
        RestoreSettings(m_saved)
        If Not m_server.HasExited Then m_server.Kill()
        ' Waiting for the exit before copying the lines lets the output handler finish adding
        ' them.
        m_server.WaitForExit()
        SyncLock m_log
            For Each l As String In m_log
                m_out.WriteLine(l)
            Next
        End SyncLock
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick an unused loopback port, which is read back from the bound
        ' endpoint.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Private Shared Function PortFree(ByVal port As Integer) As Boolean
        ' Binding fails with a SocketException when the port is in use or may not be bound, and
        ' either case reports the port as not free.
        Try
            Dim l As New TcpListener(IPAddress.Loopback, port)
            l.Start()
            l.Stop()
            Return True
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ' The lines the server printed so far, once it has printed n of them.
    Private Function Log(ByVal n As Integer) As String()
        ' Polls at most 100 times, 50 ms apart (about five seconds). On timeout it returns however
        ' many lines exist, so a caller indexing past them fails there.
        For i As Integer = 1 To 100
            SyncLock m_log
                If m_log.Count >= n Then Return m_log.ToArray()
            End SyncLock
            Threading.Thread.Sleep(50)
        Next
        SyncLock m_log
            Return m_log.ToArray()
        End SyncLock
    End Function

    ''' <summary>
    ''' The first upload as admin/admin makes the server assign version 1 and store the template as
    ''' FormID_1.mft under mfs. A second upload with a wrong password is refused and leaves the
    ''' version as it was.
    ''' </summary>
    <Fact>
    Public Sub UploadStoresTheTemplateAndTakesTheServersVersionAndAWrongPasswordIsRefused()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim texts As New List(Of String)
            OnDialog(Of ServerUpload)(Sub(dlg)
                                          dlg.MFUsername.Text = "admin"
                                          dlg.MFPassword.Text = "admin"
                                          ' Registered inside the dialog handler, just before the
                                          ' click, so the message box the upload opens is answered
                                          ' and its text recorded.
                                          OnMessageBox(DialogResult.OK, texts)
                                          dlg.UploadButton.PerformClick()
                                      End Sub)
            ClickMenu(mf, "File", "Upload to Server")
            Assert.Equal("1", fv.Form.Version)
            ' Exactly one message, the version update, came from the first upload.
            Assert.Equal({String.Format(Messages.Get("Form_version_updated"), "1")}, texts.ToArray())
            Dim strHeld As String = File.ReadAllText(Path.Combine(m_dir, "mfs", fv.Form.FormID & "_1.mft"))
            Assert.Contains("FORM_ID=""" & fv.Form.FormID & """", strHeld)

            OnDialog(Of ServerUpload)(Sub(dlg)
                                          dlg.MFUsername.Text = "admin"
                                          dlg.MFPassword.Text = "wrong"
                                          OnMessageBox(DialogResult.OK, texts)
                                          dlg.UploadButton.PerformClick()
                                      End Sub)
            ClickMenu(mf, "File", "Upload to Server")
            ' texts(1) is the refusal, since texts(0) is the version message from the first
            ' upload.
            Assert.Equal(Messages.Get("Err_InvalidUNorPW"), texts(1))
            Assert.Equal("1", fv.Form.Version)
            Dim lines As String() = Log(3)
            Assert.Contains("ok 1", lines(1))
            Assert.Contains("UsernamePasswordFailure", lines(2))
        End Using
    End Sub
    ' Answers every message box until stopped: Yes to the one asking to upload first, OK to the others.
    Private Shared Function AnswerMessages(ByVal texts As List(Of String)) As Timer
        ' A forms Timer ticks on the UI thread, so it keeps firing during the modal loops the
        ' commands run. The caller must stop it. The message text is read through reflection from
        ' a private field of the message box form.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                                 If dlg Is Nothing Then Return
                                 Dim strText As String = CStr(dlg.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg))
                                 texts.Add(strText)
                                 ' Only the question about uploading to the server first gets Yes.
                                 ' That makes the publish command run the upload, whose dialog
                                 ' UploadFirst fills.
                                 dlg.DialogResult = If(strText = String.Format(Messages.Get("FAS_UploadToMFServer"), Branding.Get("ProductFamily")), DialogResult.Yes, DialogResult.OK)
                                 dlg.Close()
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    ' Fills in the upload dialog that follows the Yes to uploading first.
    Private Shared Sub UploadFirst()
        ' Must be registered before the publish command runs, because the upload dialog appears
        ' from inside that command.
        OnDialog(Of ServerUpload)(Sub(dlg)
                                      dlg.MFUsername.Text = "admin"
                                      dlg.MFPassword.Text = "admin"
                                      dlg.UploadButton.PerformClick()
                                  End Sub)
    End Sub

    ' FAS + MOD5 needs the PDF export (Acrobat stand-in and the Adobe_PDF print queue) and the blank DLD file.
    <Fact>
    Public Sub PublishToFASAndMOD5SendsTheLicencePDFAndTheTemplate()
        ' Without port 80 the test returns early and counts as passed, leaving only the written
        ' note.
        If Not m_port80 Then
            m_out.WriteLine("Port 80 of 127.0.0.1 is taken: publishing (FormManager on port 80) is not tried.")
            Return
        End If
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            ' The freeform field gives the exported PDF a form field for the checks on the
            ' AcroForm below.
            fv.AddBasicShape(New MFFreeform, "Freeform", 1000, 1000, 5000, 1800, True, True)
            fv.Form.Descriptor = "[Freeform]"
            fv.SaveMFForm(Path.Combine(Work, "publish.mfd"), False)
            File.Delete(Path.Combine(Work, "publish.pdf"))
            Dim texts As New List(Of String)
            Dim answers As Timer = AnswerMessages(texts)
            ' Finally stops the timer even when the command throws, and prints every message seen,
            ' to help diagnose a failure.
            Try
                UploadFirst()
                ' Answers the save dialog of the PDF export with the path just deleted.
                OnFileDialog(Path.Combine(Work, "publish.pdf"))
                OnDialog(Of FASUpload)(Sub(dlg)
                                           dlg.TBUsername.Text = "admin"
                                           dlg.TBPassword.Text = "admin"
                                           dlg.BtnUpload.PerformClick()
                                       End Sub)
                ClickMenu(mf, "File", "Publish to FAS + MOD5")
            Finally
                answers.Stop()
                m_out.WriteLine(String.Join(vbLf, texts))
            End Try
            Assert.Equal(String.Format(Messages.Get("FAS_UploadSuccess"), Branding.Get("ProductFamily")), texts.Last())
            Assert.DoesNotContain(texts, Function(t) t.Contains("fdk_blank"))
            Assert.Equal("1", fv.Form.VerLastPubFAS)
            Dim strFAS As String = fv.Form.FormID & "_1"
            Using doc As PdfDocument = PdfReader.Open(Path.Combine(m_dir, "mod5", strFAS & ".pdf"), PdfDocumentOpenMode.ReadOnly)
                Assert.Equal(fv.Form.PageCount, doc.PageCount)
                ' Takes the first entry of the catalog's AcroForm /Fields array. /T is the field
                ' name and /FT its type name, which keeps its slash, so a text field named
                ' Freeform yields "Freeform/Tx".
                Dim fld As PdfDictionary = doc.Internals.Catalog.Elements.GetDictionary("/AcroForm").Elements.GetArray("/Fields").Elements.GetDictionary(0)
                Assert.Equal("Freeform/Tx", fld.Elements.GetString("/T") & fld.Elements.GetName("/FT"))
            End Using
            Assert.True(File.Exists(Path.Combine(m_dir, "mfs", strFAS & ".mft")))
            ' The PDF stored under sc must match the mod5 copy byte for byte.
            Assert.Equal(File.ReadAllBytes(Path.Combine(m_dir, "sc", strFAS & ".pdf")), File.ReadAllBytes(Path.Combine(m_dir, "mod5", strFAS & ".pdf")))
            Assert.Contains("FORM_ID=""" & fv.Form.FormID & """", File.ReadAllText(Path.Combine(m_dir, "mod5", strFAS & ".mft")))
        End Using
    End Sub

    ''' <summary>
    ''' Needs port 80 for the same reason as the FAS test. The NOS dialog is accepted as shown, and
    ''' afterwards VerLastPubFAS holds the version, as it does for FAS.
    ''' </summary>
    <Fact>
    Public Sub PublishToNOS5SendsTheTemplate()
        If Not m_port80 Then
            m_out.WriteLine("Port 80 of 127.0.0.1 is taken: publishing (FormManager on port 80) is not tried.")
            Return
        End If
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            fv.SaveMFForm(Path.Combine(Work, "publish.mfd"), False)
            Dim texts As New List(Of String)
            Dim answers As Timer = AnswerMessages(texts)
            Try
                UploadFirst()
                OnDialog(Of NOSUpload)(Sub(dlg) dlg.BtnUpload.PerformClick())
                ClickMenu(mf, "File", "Publish to NOS5")
            Finally
                answers.Stop()
                m_out.WriteLine(String.Join(vbLf, texts))
            End Try
            Assert.Equal(String.Format(Messages.Get("NOS_UploadSuccess"), Branding.Get("ProductFamily")), texts.Last())
            Assert.Equal("1", fv.Form.VerLastPubFAS)
            Dim strHeld As String = File.ReadAllText(Path.Combine(m_dir, "nos5", fv.Form.FormID & "_1.mft"))
            Assert.Contains("FORM_ID=""" & fv.Form.FormID & """", strHeld)
            Assert.Contains("VERSION=""1""", strHeld)
        End Using
    End Sub
End Class
