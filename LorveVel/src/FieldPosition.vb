''' <summary>
''' Dialog that lists section names supplied through AddSection and reports the chosen index through
''' Selection. OK copies the list's selected index and closes with DialogResult.OK; any other close
''' leaves Selection at -1.
''' </summary>
Public Class FieldPosition

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim _nSelection As Integer = -1
    ReadOnly Property Selection() As Integer
        Get
            Return _nSelection
        End Get
    End Property
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        _nSelection = lstSections.SelectedIndex
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Sub AddSection(ByVal strSection As String)
        Me.lstSections.Items.Add(strSection)
    End Sub

    Private Sub FieldPosition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sections must be added before the form loads, since index 0 has to exist.
        lstSections.SelectedIndex = 0
    End Sub
End Class
