Public Class GenericTBPrompt

#Region "Properties"

	Private m_strValErr As String
    ''' <summary>
    ''' Shown when OK is pressed with an empty box; set it before showing the dialog.
    ''' </summary>
    Property ValidationErrorMsg() As String

        Get
            ValidationErrorMsg = m_strValErr
        End Get
        Set(ByVal Value As String)
            m_strValErr = Value
        End Set
    End Property

#End Region

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' Only an empty box is refused, and whitespace passes. Returning without a DialogResult
        ' keeps the dialog open.
        If Me.TBPrompt.Text = "" Then
            Call MFDMsgBox(m_strValErr, MsgBoxStyle.OkOnly)
            Return
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
