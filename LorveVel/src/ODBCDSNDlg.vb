''' <summary>
''' Gathers a DSN, user name and password; each read-only property returns its text box's current
''' text at the moment it is read, not a stored copy.
''' </summary>
Public Class ODBCDSNDlg

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

    ReadOnly Property DSN() As String
        Get
            DSN = TBDSN.Text
        End Get
    End Property

    ReadOnly Property Username() As String
        Get
            Username = TBUsername.Text
        End Get
    End Property

    ReadOnly Property Password() As String
        Get
            Password = TBPassword.Text
        End Get
    End Property

End Class
