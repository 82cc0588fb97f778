Public Class FrmCoordinates

    ''' <summary>
    ''' Both boxes must parse as Double in the current culture and be 0 or more. Empty or unparsable
    ''' text counts as invalid, and one message covers every failure.
    ''' </summary>
    Private Function ValidateFields() As Boolean
        Dim bValid As Boolean = True
        Dim dblTest As Double
        Try
            dblTest = Convert.ToDouble(tbX.Text)
            If dblTest < 0 Then
                bValid = False
            End If
            dblTest = Convert.ToDouble(tbY.Text)
            If dblTest < 0 Then
                bValid = False
            End If

        Catch
            bValid = False
        End Try

        If Not bValid Then
            MFDMsgBox(rm.GetString("Err_Coordinates_Validate"), MsgBoxStyle.Exclamation)
        End If

        Return bValid
    End Function

    ''' <summary>
    ''' The dialog closes with OK only after validation passes; otherwise it stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If ValidateFields() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
