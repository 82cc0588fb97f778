' Holds NoKeyUpCombo, a ComboBox that drops WM_KEYUP messages before the base WndProc, so the base
' control does no key-up processing.
Namespace DataGridTextBoxCombo
    Public Class NoKeyUpCombo
        Inherits System.Windows.Forms.ComboBox

        Private WM_KEYUP As Integer = &H101

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            If m.Msg = WM_KEYUP Then
                'do nothing
            Else
                MyBase.WndProc(m)
            End If
        End Sub

    End Class
End Namespace
