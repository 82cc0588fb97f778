' Runs an import as soon as the form appears: Load starts a one-shot timer that fires after 500 ms
' (period -1 means no repeat). Its thread-pool callback marshals to the UI thread with Invoke,
' where HandleImport runs XTFFormImporter.Import with the progress bar and label, stores the
' outcome and closes the form. Callers set File and FormView before showing it and read Result
' afterwards.
Imports System.IO
Imports System.ComponentModel
Imports System.String
Imports System.Resources
Imports System.Windows.Forms
Imports TalroVel.MiForms.Storage
Imports TalroVel.MiForms.Change
Imports TalroVel.MiForms.Explorer
Imports TalroVel.MiForms.BizRules
Imports TalroVel.MiForms.Cloud
Imports TalroVel.MiForms.Designer
Imports TalroVel.MiForms.Designer.Utilities
Imports TD.SandBar

Imports System.Web
Imports TalroVel.MiForms.Scripting

Partial Public Class XTFImporterFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


    Public Property FormView() As FormView = Nothing
    Public Property File() As String = ""
    Public ReadOnly Property Result() As Boolean
        Get
            Return _Result
        End Get
    End Property

    Delegate Sub ImportDelegate()

    Private _Result As Boolean = False
    Private _Timer As System.Threading.Timer

    Private Sub HandleImport()
        Dim xImporter As New XTFFormImporter()
        ' _File and _FormView are the backing fields of the auto-properties above, so they hold
        ' whatever the caller set before the form loaded.
        _Result = xImporter.Import(_File, _FormView, ProgressBar1, Label1)
        Me.Close()
    End Sub

    Private Sub PerformImport(state As [Object])
        ' The timer callback runs on a pool thread, so Invoke is needed before touching the
        ' progress bar, label or Close; it blocks until HandleImport finishes.
        Me.Invoke(New ImportDelegate(AddressOf HandleImport))
    End Sub

    Private Sub XTFImporterFrm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        _Timer = New System.Threading.Timer(New Threading.TimerCallback(AddressOf PerformImport), Nothing, 500, -1)
    End Sub

End Class
