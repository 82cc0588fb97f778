Option Explicit On 

Public Class GenericProgressDlg

#Region "Properties"

	Private m_nClicks As Integer = 0
	''' <summary>
	''' Setting Clicks restarts the bar at zero, with Clicks steps as its full range.
	''' </summary>
	Public Property Clicks() As Integer
        Get
            Clicks = m_nClicks
        End Get
        Set(ByVal Value As Integer)
            m_nClicks = Value
            Me.ProgressBar1.Minimum = 0
            Me.ProgressBar1.Step = 1
            Me.ProgressBar1.Value = 0
            Me.ProgressBar1.Maximum = m_nClicks
            Me.ProgressBar1.Update()
        End Set
	End Property

	Private m_nCurrPos As Integer = 0

#End Region

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    Public Sub Advance(Optional ByVal nClicks As Integer = 1)
        ' Increment stops at Maximum, so Advance calls beyond Clicks leave the bar full.
        Me.ProgressBar1.Increment(nClicks)
        Me.ProgressBar1.Update()

        'call DoEvents to allow the screen to update and to allow the form
        'to get messages that may be sent to it (otherwise, changes to its
        'title will not be shown until this program gets control again).
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class
