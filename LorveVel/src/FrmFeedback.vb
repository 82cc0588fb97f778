''' <summary>
''' Form that wraps a feedback user control: it passes the caller's list and MFForm in for loading,
''' and SaveUC has the control write back into a list.
''' </summary>
Public Class FrmFeedback

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub LoadUC(ByRef xlist As ArrayList, ByRef xform As MFForm)
        UcFeedback1.LoadFeedbacks(xlist, xform)
    End Sub

    Public Sub SaveUC(ByRef xlist As ArrayList)
        UcFeedback1.SaveFeedbacks(xlist)
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' A failed save leaves DialogResult unset, so the form stays open.
        If UcFeedback1.SaveFeedback(-1) = True Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
End Class
