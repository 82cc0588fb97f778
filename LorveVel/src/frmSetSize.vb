''' <summary>
''' Size dialog that closes with OK only when its width and height text both parse as non-negative
''' numbers; Cancel always closes it with a Cancel result.
''' </summary>
Public Class FrmSetSize

    ''' <summary>
    ''' Text that fails to parse, such as an empty box, throws and is caught as invalid; zero
    ''' passes, while -1 fails.
    ''' </summary>
    Private Function ValidateFields() As Boolean

        Dim bRet As Boolean = True

        Dim tmpval As Double

        Try
            tmpval = Convert.ToDouble(tbWidth.Text)
            If tmpval < 0 Then bRet = False

            tmpval = Convert.ToDouble(tbHeight.Text)
            If tmpval < 0 Then bRet = False
        Catch
            bRet = False
        End Try

        If Not bRet Then
            MFDMsgBox(rm.GetString("Err_Size_Validate"), MsgBoxStyle.Exclamation)
        End If

        Return bRet

    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        If ValidateFields() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

End Class
