''' <summary>
''' Dialog that gathers import options; the Import and Cancel buttons set DialogResult, which closes
''' a form shown with ShowDialog and reports the choice, and the adjust-insets option is usable only
''' while delete-boxes is checked.
''' </summary>
Public Class TELEformImportFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub CBDeleteBoxes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBDeleteBoxes.CheckedChanged
        If CBDeleteBoxes.Checked Then
            CBAdjustInsets.Enabled = True
        Else
            CBAdjustInsets.Enabled = False
            ' Clearing the check as well as disabling it means a reader of CBAdjustInsets.Checked
            ' never sees True while delete-boxes is off.
            CBAdjustInsets.Checked = False
        End If
    End Sub

    Private Sub BtnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImport.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
