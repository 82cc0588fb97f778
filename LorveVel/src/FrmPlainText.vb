Public Class FrmPlainText

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

    ''' <summary>
    ''' The text of a plain text shape, shown in the box and read back after OK.
    ''' </summary>
    Property EditString() As String
        Get
            EditString = TBText.Text
        End Get
        Set(ByVal Value As String)
            TBText.Text = Value
        End Set
    End Property

End Class
