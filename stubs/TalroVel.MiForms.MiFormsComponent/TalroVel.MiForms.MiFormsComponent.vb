' Stand-in for the outside library TalroVel.MiForms.MiFormsComponent, which can't be had here: a control that shows an opened form.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

Namespace TalroVel.MiForms
    Public Class MiFormsComponent
        Inherits Panel

        Public Class AfterPageChangeEventArgs
            Inherits TalroVel.MiForms.AfterPageChangeEventArgs
        End Class
        Public Class FormCloseEventArgs
            Inherits EventArgs
            Public Form As LoadedForm
        End Class

        Public Event ActiveFormChanged As EventHandler
        Public Event AfterPageChange(ByVal sender As Object, ByVal e As AfterPageChangeEventArgs)
        Public Event FormClose(ByVal sender As Object, ByVal e As FormCloseEventArgs)

        Public Property AutoScrollOnPageChange As Boolean = True
        Public Property LicenseFile As String = ""
        Public Property LicensePath As String = ""
        Public Property RecognitionResourcePath As String = ""
        Public Property ScriptLogVerbose As Boolean
        Public Property FloatingValidationWindowIcon As Icon
        Public ReadOnly Property InitError As String = ""
        Public ReadOnly Property Forms As New ArrayList
        Private m_xActive As LoadedForm, m_bShowValidation As Boolean, m_xValidation As System.Windows.Forms.Form
        Private Const PxPerCm As Single = 72 / 2.54F

        Public Sub New()
            AutoScroll = True : DoubleBuffered = True : ResizeRedraw = True : BackColor = SystemColors.AppWorkspace
        End Sub

        Public Function Init(ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal xScope As Scope) As Boolean
            Return True
        End Function

        Public Function OpenForm(ByVal xForm As Form, ByVal bActivate As Boolean, ByVal strScriptAssembly As String, ByVal strScriptNamespace As String, ByVal strXFDF As String) As LoadedForm
            If xForm Is Nothing OrElse xForm.Pages.Count = 0 Then Return Nothing
            Dim xLoaded As New LoadedForm(xForm) With {.Verbose = ScriptLogVerbose}
            xLoaded.Log("Opened form " & xForm.Name & " (ID " & xForm.FormID & "), " & xForm.Pages.Count & " page(s)")
            xLoaded.LoadScript(strScriptAssembly, strScriptNamespace)
            Forms.Add(xLoaded)
            AddHandler xLoaded.Changed, Sub() RefreshView()
            xLoaded.RaiseScriptEvent(FormScriptEventType.AutoAfterOpen, Nothing, New AfterOpenEventArgs)
            xLoaded.RaiseScriptEvent(FormScriptEventType.AfterOpen, Nothing, New AfterOpenEventArgs)
            Dim xPage = CType(xForm.Pages(0), FormPage)
            xLoaded.RaiseScriptEvent(PageScriptEventType.AfterEnter, xPage.Name, New AfterEnterEventArgs With {.Page = xPage})
            If strXFDF <> "" Then LoadXFDF(strXFDF, xLoaded) Else xLoaded.AutoValidate(Nothing)
            If bActivate Then ActiveForm = xLoaded
            Return xLoaded
        End Function

        Public Property ActiveForm() As LoadedForm
            Get
                Return m_xActive
            End Get
            Set(ByVal value As LoadedForm)
                m_xActive = value
                AutoScrollPosition = Point.Empty
                RefreshView()
                RaiseEvent ActiveFormChanged(Me, EventArgs.Empty)
                If value IsNot Nothing Then value.RaiseScriptEvent(FormScriptEventType.AfterActivate, Nothing, New AfterActivateEventArgs)
            End Set
        End Property

        ' Applies the field values of an XFDF document (<field name="..."><value>...</value></field>).
        Public Sub LoadXFDF(ByVal strXFDF As String, ByVal xLoaded As LoadedForm)
            Dim xDoc As New XmlDocument
            xDoc.LoadXml(strXFDF)
            For Each xField As XmlElement In xDoc.SelectNodes("//*[local-name()='field'][@name]")
                Dim xCtl = xLoaded.GetControl(xField.GetAttribute("name"))
                Dim xValue = xField.SelectSingleNode("*[local-name()='value']")
                If xCtl IsNot Nothing AndAlso xValue IsNot Nothing Then xCtl.Value = xValue.InnerText
            Next
            xLoaded.Log("Field data loaded")
            xLoaded.AutoValidate(Nothing)
        End Sub

        Public Sub GotoPage(ByVal xLoaded As LoadedForm, ByVal nPage As Integer)
            If xLoaded Is Nothing OrElse nPage < 1 OrElse nPage > xLoaded.Form.Pages.Count OrElse nPage = xLoaded.CurrentPage Then Return
            Dim nOld = xLoaded.CurrentPage
            If xLoaded.RaiseScriptEvent(FormScriptEventType.BeforePageChange, Nothing, New BeforePageChangeEventArgs With {.OldPage = nOld, .NewPage = nPage}).Cancel Then Return
            Dim xOld = CType(xLoaded.Form.Pages(nOld - 1), FormPage), xNew = CType(xLoaded.Form.Pages(nPage - 1), FormPage)
            xLoaded.RaiseScriptEvent(PageScriptEventType.AfterLeave, xOld.Name, New AfterLeaveEventArgs With {.Page = xOld})
            xLoaded.CurrentPage = nPage
            xLoaded.Log("Page " & nPage & " (" & xNew.Name & ")")
            xLoaded.RaiseScriptEvent(PageScriptEventType.AfterEnter, xNew.Name, New AfterEnterEventArgs With {.Page = xNew})
            Dim e As New AfterPageChangeEventArgs With {.OldPage = nOld, .NewPage = nPage, .Page = xNew}
            xLoaded.RaiseScriptEvent(FormScriptEventType.AfterPageChange, Nothing, e)
            If AutoScrollOnPageChange Then AutoScrollPosition = Point.Empty
            RefreshView()
            RaiseEvent AfterPageChange(Me, e)
        End Sub

        Public Sub CloseForm(ByVal xLoaded As LoadedForm)
            xLoaded.RaiseScriptEvent(FormScriptEventType.AutoBeforeClose, Nothing, New BeforeCloseEventArgs)
            xLoaded.RaiseScriptEvent(FormScriptEventType.BeforeClose, Nothing, New BeforeCloseEventArgs)
            Forms.Remove(xLoaded)
            If m_xActive Is xLoaded Then ActiveForm = If(Forms.Count > 0, CType(Forms(0), LoadedForm), Nothing)
            RaiseEvent FormClose(Me, New FormCloseEventArgs With {.Form = xLoaded})
        End Sub

        Public Sub Cleanup()
            For Each xLoaded As LoadedForm In Forms.ToArray()
                CloseForm(xLoaded)
            Next
            If m_xValidation IsNot Nothing Then m_xValidation.Dispose() : m_xValidation = Nothing
        End Sub

        ' Returns True when the script cancels the run.
        Public Function SignalBeforeDataPathRun(ByVal xLoaded As LoadedForm, ByVal xDP As DataPath) As Boolean
            Return xLoaded.RaiseScriptEvent(FormScriptEventType.BeforeDataPathRun, Nothing, New BeforeDataPathRunEventArgs With {.DataPath = xDP}).Cancel
        End Function

        Public Sub SignalAfterDataPathRun(ByVal xLoaded As LoadedForm, ByVal xDP As DataPath, ByVal xResult As ExportResult)
            xLoaded.Log("Datapath " & xDP.Name & If(xResult IsNot Nothing AndAlso xResult.Success, " succeeded", " failed"))
            xLoaded.RaiseScriptEvent(FormScriptEventType.AfterDataPathRun, Nothing, New AfterDataPathRunEventArgs With {.DataPath = xDP, .Result = xResult})
        End Sub

        Public Sub SignalDataPathsRun(ByVal xLoaded As LoadedForm)
            xLoaded.RaiseScriptEvent(FormScriptEventType.AfterDataPathsRun, Nothing, New AfterDataPathsRunEventArgs)
        End Sub

        Public Sub SignalBeforeImport(ByVal xLoaded As LoadedForm, ByRef bCancel As Boolean)
            bCancel = xLoaded.RaiseScriptEvent(FormScriptEventType.BeforeTemplateImport, Nothing, New BeforeTemplateImportEventArgs With {.Cancel = bCancel}).Cancel
        End Sub

        ' A floating window listing the active form's validation errors.
        Public Property ShowFloatingValidation() As Boolean
            Get
                Return m_bShowValidation
            End Get
            Set(ByVal value As Boolean)
                m_bShowValidation = value
                RefreshView()
            End Set
        End Property

        Private Sub RefreshView()
            Dim xPage = CurrentPage()
            AutoScrollMinSize = If(xPage Is Nothing, Size.Empty, New Size(CInt(xPage.Size.Width * PxPerCm), CInt(xPage.Size.Height * PxPerCm)))
            Invalidate()
            If Not m_bShowValidation OrElse m_xActive Is Nothing Then
                If m_xValidation IsNot Nothing Then m_xValidation.Hide()
                Return
            End If
            If m_xValidation Is Nothing Then
                m_xValidation = New System.Windows.Forms.Form With {.Text = "Validation", .FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False, .TopMost = True, .Size = New Size(320, 200)}
                m_xValidation.Controls.Add(New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False})
                AddHandler m_xValidation.FormClosing, Sub(s, e)
                                                          e.Cancel = True
                                                          ShowFloatingValidation = False
                                                      End Sub
            End If
            If FloatingValidationWindowIcon IsNot Nothing Then m_xValidation.Icon = FloatingValidationWindowIcon
            Dim xList = CType(m_xValidation.Controls(0), ListBox)
            xList.Items.Clear()
            For Each xErr As ValidationError In m_xActive.Validator.ValidationErrors
                xList.Items.Add(If(xErr.Critical, "! ", "  ") & xErr.DescriptionShort & " (" & String.Join(", ", xErr.RelevantFields) & ")")
            Next
            If Not m_xValidation.Visible Then m_xValidation.Show(FindForm())
        End Sub

        Private Function CurrentPage() As FormPage
            If m_xActive Is Nothing Then Return Nothing
            Return CType(m_xActive.Form.Pages(m_xActive.CurrentPage - 1), FormPage)
        End Function

        ' Draws the current page at 72 dpi: its background picture, then each field's rectangle and value.
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim xPage = CurrentPage()
            If xPage Is Nothing Then Return
            Dim g = e.Graphics
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
            Dim xRect As New RectangleF(0, 0, xPage.Size.Width * PxPerCm, xPage.Size.Height * PxPerCm)
            g.FillRectangle(Brushes.White, xRect)
            If xPage.BackgroundImage IsNot Nothing Then g.DrawImage(xPage.BackgroundImage, xRect)
            For Each xCtl As FormControl In xPage.Controls
                Dim r As New RectangleF(xCtl.Bounds.X * PxPerCm, xCtl.Bounds.Y * PxPerCm, xCtl.Bounds.Width * PxPerCm, xCtl.Bounds.Height * PxPerCm)
                If xCtl.Highlight Then
                    Using b As New SolidBrush(Color.FromArgb(96, xCtl.HighlightColor))
                        g.FillRectangle(b, r)
                    End Using
                End If
                g.DrawRectangle(If(xCtl.Highlight, Pens.Red, Pens.SteelBlue), r.X, r.Y, r.Width, r.Height)
                g.DrawString(If(xCtl.Value <> "", xCtl.Value, xCtl.Name), Font, If(xCtl.Value <> "", Brushes.Black, Brushes.Gray), r)
            Next
        End Sub
    End Class
End Namespace
