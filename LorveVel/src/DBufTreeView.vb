Public Class DBufTreeView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        ' AllPaintingInWmPaint together with DoubleBuffer draws everything off-screen in one
        ' WM_PAINT pass, which is what stops the flicker.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        ' Without EnableNotifyMessage the OnNotifyMessage override below is never called.
        Me.SetStyle(ControlStyles.EnableNotifyMessage, True)
        Me.UpdateStyles()
    End Sub

    Protected Overrides Overloads Sub OnNotifyMessage(ByVal m As Message)
        If m.Msg <> &H14 Then
            MyBase.OnNotifyMessage(m)
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = &H14 Then
            m.Result = New IntPtr(1)
            Return
        End If
        MyBase.WndProc(m)
    End Sub
End Class
