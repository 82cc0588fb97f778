Option Explicit On 

''' <summary>
''' Units and grid spacing dialog. Spacing comes in as twips and goes out in the chosen unit.
''' </summary>
Public Class GridForm

#Region "Member Vars"

	'Global Variables to hold Description Array for Grid Spacing list
	Private m_aryMMSettings() As Single = New Single() {0.5, 1, 2, 5, 10, 20, 50}
	Private m_aryCMSettings() As Single = New Single() {0.05, 0.1, 0.2, 0.5, 1, 2, 5}
	Private m_aryInchesSettings() As Single = New Single() {0.015625, 0.03125, 0.0625, 0.125, 0.25, 0.5, 1}
	Private m_aryPicasSettings() As Single = New Single() {0.125, 0.25, 0.5, 1, 2, 3, 6}
	Private m_aryPointsSettings() As Single = New Single() {24, 32, 48, 96, 144, 288, 360, 576, 720, 1152, 1440}
	Private m_arySettings() As Single
	Private m_nSpacing As Integer
	Private m_nDefault As Integer

#End Region

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub

	Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
	End Sub

    Public Sub SaveFormValues(ByRef xunits As POLARDRAW20Lib.polMeasurementUnits, ByRef xspacing As Single)
        ' The CBSpacing items are built from m_arySettings in the same order, so the index maps
        ' straight back to the value, e.g. inches index 3 gives 0.125.
        xspacing = m_arySettings(Me.CBSpacing.SelectedIndex)

        ' These cases must follow the CBUnits item order: mm, cm, Inches, Picas, Points.
        Select Case Me.CBUnits.SelectedIndex
            Case 0
                xunits = POLARDRAW20Lib.polMeasurementUnits.polMM
            Case 1
                xunits = POLARDRAW20Lib.polMeasurementUnits.polCM
            Case 2
                xunits = POLARDRAW20Lib.polMeasurementUnits.polInches
            Case 3
                xunits = POLARDRAW20Lib.polMeasurementUnits.polPicas
            Case 4
                xunits = POLARDRAW20Lib.polMeasurementUnits.polPoints
        End Select

    End Sub

    Public Sub LoadFormValues(ByVal xunits As POLARDRAW20Lib.polMeasurementUnits, ByVal xspacing As Integer)
		' This must be stored before CBUnits changes, because that change reloads the spacing list
		' and matches against it.
		m_nSpacing = xspacing      'Save these values for LoadCombo (populates Spacing Combobox)

        Select Case xunits
            Case POLARDRAW20Lib.polMeasurementUnits.polMM
                Me.CBUnits.SelectedIndex = 0
            Case POLARDRAW20Lib.polMeasurementUnits.polCM
                Me.CBUnits.SelectedIndex = 1
            Case POLARDRAW20Lib.polMeasurementUnits.polInches
                Me.CBUnits.SelectedIndex = 2
            Case POLARDRAW20Lib.polMeasurementUnits.polPicas
                Me.CBUnits.SelectedIndex = 3
            Case POLARDRAW20Lib.polMeasurementUnits.polPoints
                Me.CBUnits.SelectedIndex = 4
        End Select
    End Sub

	Private Sub LoadCombo()
		Dim lIdx As Integer
		Dim strSetting As String

		Me.CBSpacing.BeginUpdate()

		Me.CBSpacing.Items.Clear()

		'Run Thru Spacing Array and add each element
		'into the drop-down (watch for reversing each value on display)
		For lIdx = 0 To m_arySettings.Length - 1
            ' Fractions are shown as reciprocals, so 0.125 becomes "1/8" and 0.05 becomes "1/20".
            If m_arySettings(lIdx) < 1 Then
                strSetting = "1/" & CInt(1 / m_arySettings(lIdx))
            Else : strSetting = CStr(CInt(m_arySettings(lIdx)))
            End If

            Me.CBSpacing.Items.Add(strSetting)
        Next

        'Call FindClosest to find the index of the closest value in the comboBox
		'(This value was returned from Polardraw during LoadFormValues).  We
		' use it so user sees the closest selection to the one passed in.
		Me.CBSpacing.SelectedIndex = FindClosest()

		Me.CBSpacing.EndUpdate()
	End Sub

	Private Function FindClosest() As Integer
        Dim lRetIdx As Integer = -1
        Dim lValueinTwips As Integer
        ' If no entry lies within a million twips, the result stays -1 and no spacing is selected.
        Dim lClosestDistInTwips As Integer = 1000000
        Dim lClosestDistCur As Integer

        Dim lIdx As Integer
        For lIdx = 0 To m_arySettings.Length - 1
            Select Case Me.CBUnits.SelectedIndex
                Case 0      'MM
                    ' These are twips per unit: 1440 per inch, 1440/25.4 per mm, 6 picas or 72
                    ' points per inch. For example, 5 mm is about 283 twips.
                    lValueinTwips = m_arySettings(lIdx) * 56.693
                Case 1      'CM
                    lValueinTwips = m_arySettings(lIdx) * 566.929
                Case 2      'Inch
                    lValueinTwips = m_arySettings(lIdx) * 1440
                Case 3      'Pica
                    lValueinTwips = m_arySettings(lIdx) * 240
                Case 4      'Point
                    lValueinTwips = m_arySettings(lIdx) * 20
            End Select

            lClosestDistCur = Math.Abs(m_nSpacing - lValueinTwips)
            ' A strict < means ties keep the earlier, smaller entry. With 270 twips in inches, 1/8
            ' and 1/4 are both 90 away, so 1/8 wins.
            If lClosestDistCur < lClosestDistInTwips Then
                lClosestDistInTwips = lClosestDistCur
                lRetIdx = lIdx
            End If
        Next

		'Return the index closest to the one passed in
		FindClosest = lRetIdx
	End Function

	Private Sub CBUnits_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBUnits.SelectedIndexChanged
        Select Case Me.CBUnits.SelectedIndex
            Case 0      'MM
                m_arySettings = m_aryMMSettings
                m_nDefault = 3
            Case 1      'CM
                m_arySettings = m_aryCMSettings
                m_nDefault = 3
            Case 2      'Inch
                m_arySettings = m_aryInchesSettings
                m_nDefault = 4
            Case 3      'Pica
                m_arySettings = m_aryPicasSettings
                m_nDefault = 4
            Case 4      'Point
                m_arySettings = m_aryPointsSettings
                m_nDefault = 5
        End Select

        'Update Spacing List
        Call LoadCombo()
    End Sub

End Class
