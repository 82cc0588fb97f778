''' <summary>
''' Form that wraps a business-rules user control: the caller's rule list and MFForm pass through to
''' the control for loading, and SaveUC has the control write back into a list.
''' </summary>
Public Class FrmBusinessRules

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub LoadUC(ByRef xlist As ArrayList, ByRef xform As MFForm)
        UcBusinessRules1.LoadBusinessRules(xlist, xform)
    End Sub

    Public Sub AllowFeedback(ByVal bAllow As Boolean)
        UcBusinessRules1.AllowFeedback(bAllow)
    End Sub

    Public Sub SaveUC(ByRef xlist As ArrayList)
        UcBusinessRules1.SaveBusinessRules(xlist)
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' The dialog result is set to OK only when the control reports a successful save;
        ' otherwise the form stays open.
        If UcBusinessRules1.SaveBusinessRule(-1) = True Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
End Class
