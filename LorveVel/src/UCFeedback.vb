' Edits a list of feedback entries: a list box shows their names, and a set of fields shows the
' one selected. LoadFeedbacks copies the entries in and fills the audio combo from the form.
' SaveFeedback writes the fields back into the selected entry before the selection changes or an
' entry is added or moved. SaveFeedbacks copies the working list back out. m_nSelected records
' which entry the fields hold, and m_bIgnoreChange swallows the next SelectedIndexChanged when the
' code moves the selection itself.
Imports LorveVel.Globals

Public Class UCFeedback
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Working list in the same order as the list box rows, so row i of LBFeedback is entry i here.
    ''' </summary>
    Private m_aryFeedbacks As New ArrayList
    ''' <summary>
    ''' Index of the entry whose values are in the fields; -1 means none is loaded and SaveFeedback
    ''' does nothing.
    ''' </summary>
    Private m_nSelected As Integer = -1
    Private m_strValidationError As String
    Private m_form As MFForm         ' Used to get to the audio data
    ''' <summary>
    ''' One-shot flag, set just before the code changes the list box selection. The handler clears
    ''' it and exits, so that change neither saves nor reloads the fields.
    ''' </summary>
    Private m_bIgnoreChange As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Copies every property into the controls. The type is mapped to LBFeedbackType, whose integer
    ''' value is the CBType index, and setting that index lets CBType_SelectedIndexChanged show only
    ''' the fields for the type.
    ''' </summary>
    Private Sub LoadFeedback(ByRef xfb As MFFeedback)
        TBName.Text = xfb.Name
        TBDescription.Text = xfb.Description
        ' If xfb.Type matches no case below, nType keeps its default of 0 and combo index 0 is
        ' chosen.
        Dim nType As LBFeedbackType
        Select Case xfb.Type
            Case MFFeedback.FeedbackType.Dialog
                nType = LBFeedbackType.Dialog
            Case MFFeedback.FeedbackType.LEDFlash
                nType = LBFeedbackType.LEDFlash
            Case MFFeedback.FeedbackType.ScreenFlash
                nType = LBFeedbackType.ScreenFlash
            Case MFFeedback.FeedbackType.Speech
                nType = LBFeedbackType.Speech
            Case MFFeedback.FeedbackType.SysBeep
                nType = LBFeedbackType.SystemBeep
            Case MFFeedback.FeedbackType.Wave
                nType = LBFeedbackType.WaveFile
        End Select
        CBType.SelectedIndex = CType(nType, Integer)
        TBText.Text = xfb.Text
        STColor.BackColor = System.Drawing.Color.FromArgb(xfb.Color)
        TBNum.Text = xfb.Num
        TBDuration.Text = xfb.Duration
        TBInterval.Text = xfb.Interval
        TBFrequency.Text = xfb.Frequency
        CBTabletDismissable.Checked = xfb.TabletDismissable
        TBAutoDismiss.Text = xfb.AutoDismiss
        CBAudioDataName.SelectedItem = xfb.AudioDataName
        CBSpeakAs.SelectedIndex = CType(xfb.SpeakAs, Integer)
    End Sub

    ''' <summary>
    ''' Takes the entry index from the list box, so the wanted row must already be selected; callers
    ''' only reach this when a row is.
    ''' </summary>
    Private Sub LoadSelectedFeedback()
        m_nSelected = LBFeedback.SelectedIndex
        Dim xfb As MFFeedback = m_aryFeedbacks(m_nSelected)
        LoadFeedback(xfb)
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Parses a box's text, falling back to the stored value: "12" gives 12, while "" or "abc"
    ''' (InvalidCastException) and "99999999999" (OverflowException) give nOld. A decimal such as
    ''' "3.6" is rounded to 4.
    ''' </summary>
    Private Function ToIntOr(ByVal strText As String, ByVal nOld As Integer) As Integer
        Try
            Return CType(strText, Integer)
        Catch ex As InvalidCastException
            Return nOld
        Catch ex As OverflowException
            Return nOld
        End Try
    End Function

    ''' <summary>
    ''' Only the name is required; the message comes from the resource manager.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If TBName.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_NameRequired"), MsgBoxStyle.OkOnly)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True without doing anything when no entry is loaded, and False when validation
    ''' fails, leaving the entry untouched. Otherwise it writes the fields back, rebuilds the list
    ''' so a renamed entry shows its new name, and reselects either nNewSel or the edited row.
    ''' </summary>
    Public Function SaveFeedback(Optional ByVal nNewSel As Integer = -1) As Boolean
        If m_nSelected < 0 Then
            Return True
        End If
        If Not ValidateData() Then
            Return False
        End If
        Dim xfb As MFFeedback = m_aryFeedbacks(m_nSelected)
        xfb.Name = TBName.Text
        xfb.Description = TBDescription.Text
        ' Reverses the mapping in LoadFeedback; an index of -1 matches no case and keeps the old
        ' type.
        Select Case CType(CBType.SelectedIndex, LBFeedbackType)
            Case LBFeedbackType.Dialog
                xfb.Type = MFFeedback.FeedbackType.Dialog
            Case LBFeedbackType.LEDFlash
                xfb.Type = MFFeedback.FeedbackType.LEDFlash
            Case LBFeedbackType.ScreenFlash
                xfb.Type = MFFeedback.FeedbackType.ScreenFlash
            Case LBFeedbackType.Speech
                xfb.Type = MFFeedback.FeedbackType.Speech
            Case LBFeedbackType.SystemBeep
                xfb.Type = MFFeedback.FeedbackType.SysBeep
            Case LBFeedbackType.WaveFile
                xfb.Type = MFFeedback.FeedbackType.Wave
        End Select
        xfb.Text = TBText.Text
        xfb.Color = STColor.BackColor.ToArgb()
        ' An empty or non-numeric box keeps the stored value; ValidateData checks only the name.
        xfb.Num = ToIntOr(TBNum.Text, xfb.Num)
        xfb.Duration = ToIntOr(TBDuration.Text, xfb.Duration)
        xfb.Interval = ToIntOr(TBInterval.Text, xfb.Interval)
        xfb.Frequency = ToIntOr(TBFrequency.Text, xfb.Frequency)
        xfb.TabletDismissable = CBTabletDismissable.Checked
        xfb.AutoDismiss = ToIntOr(TBAutoDismiss.Text, xfb.AutoDismiss)
        xfb.AudioDataName = CBAudioDataName.SelectedItem
        xfb.SpeakAs = CBSpeakAs.SelectedIndex

        ' In case the user changed it.
        m_bIgnoreChange = True
        LoadFeedbackList()
        ' Raised again because the handler clears the flag after swallowing one event; this makes
        ' sure the reselection below cannot start another save.
        m_bIgnoreChange = True
        ' From the selection handler, nNewSel is the row the user clicked, which the rebuild has
        ' just cleared; other callers reselect the row that was edited.
        If nNewSel > -1 Then
            LBFeedback.SelectedIndex = nNewSel
        Else
            LBFeedback.SelectedIndex = m_nSelected
        End If
        Return True
    End Function

    ''' <summary>
    ''' BeginUpdate and EndUpdate hold back repainting while the rows are rebuilt. Clearing drops
    ''' the selection, so every caller reselects afterwards.
    ''' </summary>
    Private Sub LoadFeedbackList()
        LBFeedback.BeginUpdate()
        LBFeedback.Items.Clear()
        For i As Integer = 0 To m_aryFeedbacks.Count - 1
            Dim xfb As MFFeedback
            xfb = m_aryFeedbacks(i)
            LBFeedback.Items.Add(xfb.Name)
        Next
        LBFeedback.EndUpdate()
    End Sub

    ' Loads AudioData for CBAudioDataName
    Private Sub LoadCombo(ByRef xform As MFForm)
        ' Names are sorted before being listed. Refilling loses the current choice, so a caller
        ' that needs it must set SelectedItem again. The three combos are switched to DropDownList
        ' so only listed items can be picked.
        Dim aryNames As New ArrayList
        For i As Integer = 0 To xform.AudioData.Count - 1
            Dim xad As MFAudioData = xform.AudioData(i)
            aryNames.Add(xad.Name)
        Next
        aryNames.Sort()
        CBAudioDataName.Items.Clear()
        For i As Integer = 0 To aryNames.Count - 1
            CBAudioDataName.Items.Add(aryNames(i))
        Next
        CBAudioDataName.DropDownStyle = ComboBoxStyle.DropDownList
        CBType.DropDownStyle = ComboBoxStyle.DropDownList
        CBSpeakAs.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    ''' <summary>
    ''' Appends to the working list without clearing it, so a second call would duplicate the
    ''' entries. It also stores the form that BTAudioDataName_Click adds audio to.
    ''' </summary>
    Public Sub LoadFeedbacks(ByRef xlist As ArrayList, ByRef xform As MFForm)
        For i As Integer = 0 To xlist.Count - 1
            m_aryFeedbacks.Add(xlist(i))
        Next
        LoadFeedbackList()
        LoadCombo(xform)
        m_form = xform
    End Sub

    ''' <summary>
    ''' Commits the open edits first; if validation fails, xlist is left as it was. Otherwise xlist
    ''' is replaced with the working list, including additions, deletions and the new order.
    ''' </summary>
    Public Sub SaveFeedbacks(ByRef xlist As ArrayList)
        If Not SaveFeedback() Then
            Exit Sub
        End If
        xlist.Clear()
        For i As Integer = 0 To m_aryFeedbacks.Count - 1
            xlist.Add(m_aryFeedbacks(i))
        Next
    End Sub

    ''' <summary>
    ''' With no row selected, PNHider is shown and all three buttons are off. Up is off on the first
    ''' row and Down on the last; with 3 rows and row 2 selected, Up is on and Down is off.
    ''' </summary>
    Private Sub UpdateControls()
        If LBFeedback.SelectedIndex < 0 Then
            PNHider.Visible = True
            BtnUp.Enabled = False
            BtnDown.Enabled = False
            BtnDelete.Enabled = False
        Else
            PNHider.Visible = False
            BtnDelete.Enabled = True
            If LBFeedback.SelectedIndex > 0 Then
                BtnUp.Enabled = True
            Else
                BtnUp.Enabled = False
            End If
            If LBFeedback.SelectedIndex < LBFeedback.Items.Count - 1 Then
                BtnDown.Enabled = True
            Else
                BtnDown.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the entry being left before loading the new one. TopIndex is kept because SaveFeedback
    ''' rebuilds the list. If the save fails, the old row is reselected under the flag, so the user
    ''' stays on the entry that needs fixing.
    ''' </summary>
    Private Sub LBFeedback_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBFeedback.SelectedIndexChanged
        If m_bIgnoreChange Then
            m_bIgnoreChange = False
            Exit Sub
        End If
        Dim nTop As Integer = LBFeedback.TopIndex
        If Not SaveFeedback(LBFeedback.SelectedIndex) Then
            m_bIgnoreChange = True
            LBFeedback.SelectedIndex = m_nSelected
            Exit Sub
        End If
        UpdateControls()
        LoadSelectedFeedback()
        LBFeedback.TopIndex = nTop
    End Sub

    ''' <summary>
    ''' Saves first, then names the new entry from its position; with 2 entries it gets the
    ''' localized text plus " 3". Selecting the new row runs the handler without the flag, which
    ''' saves the old entry again and loads the new one into the fields.
    ''' </summary>
    Private Sub BtnAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddNew.Click
        If Not SaveFeedback() Then
            Exit Sub
        End If
        Dim xfb As New MFFeedback
        xfb.Name = rm.GetString("New_Feedback") & " " & (m_aryFeedbacks.Count + 1).ToString
        m_aryFeedbacks.Add(xfb)
        LoadFeedbackList()
        LBFeedback.SelectedIndex = LBFeedback.Items.Count - 1
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Open edits are not saved because the entry is being discarded. The flag below stops the
    ''' handler from writing the deleted entry's fields into whichever entry moves into its place.
    ''' With 3 entries, deleting index 2 selects index 1, and deleting index 0 selects the former
    ''' index 1.
    ''' </summary>
    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        If m_nSelected < 0 Then Return
        If MFDMsgBox(rm.GetString("Feedback_Delete_Confirm"), MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return
        m_aryFeedbacks.RemoveAt(m_nSelected)

        LoadFeedbackList()
        If LBFeedback.Items.Count > 0 Then
            m_bIgnoreChange = True
            If m_nSelected = LBFeedback.Items.Count Then
                LBFeedback.SelectedIndex = m_nSelected - 1
            Else
                LBFeedback.SelectedIndex = m_nSelected
            End If
            LoadSelectedFeedback()
        Else
            m_nSelected = -1
        End If
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Commits the fields, then rebuilds the list and reselects the edited row.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SaveFeedback() Then
            LoadFeedbackList()
            LBFeedback.SelectedIndex = m_nSelected
        End If
    End Sub

    ''' <summary>
    ''' Saves before swapping so the edits go with the entry that moves. The fields still show that
    ''' entry, so m_nSelected just follows it: with index 3 selected, entries 3 and 2 swap and index
    ''' 2 is selected.
    ''' </summary>
    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        If LBFeedback.SelectedIndex < 1 Then Return
        If Not SaveFeedback() Then Return
        Dim nSel As Integer = LBFeedback.SelectedIndex
        Dim xfb1 As MFFeedback = m_aryFeedbacks(nSel)
        Dim xfb2 As MFFeedback = m_aryFeedbacks(nSel - 1)
        m_aryFeedbacks(nSel) = xfb2
        m_aryFeedbacks(nSel - 1) = xfb1
        LoadFeedbackList()
        m_bIgnoreChange = True
        LBFeedback.SelectedIndex = nSel - 1
        m_nSelected = LBFeedback.SelectedIndex
        UpdateControls()
    End Sub


    ''' <summary>
    ''' UpdateControls turns this button off on the last row, so a click keeps nSel + 1 within the
    ''' list.
    ''' </summary>
    Private Sub BtnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDown.Click
        If LBFeedback.SelectedIndex > LBFeedback.Items.Count - 1 Then Return
        If Not SaveFeedback() Then Return
        Dim nSel As Integer = LBFeedback.SelectedIndex
        Dim xfb1 As MFFeedback = m_aryFeedbacks(nSel)
        Dim xfb2 As MFFeedback = m_aryFeedbacks(nSel + 1)
        m_aryFeedbacks(nSel) = xfb2
        m_aryFeedbacks(nSel + 1) = xfb1
        LoadFeedbackList()
        m_bIgnoreChange = True
        LBFeedback.SelectedIndex = nSel + 1
        m_nSelected = LBFeedback.SelectedIndex
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Shows only the fields that apply to the chosen type. The indexes follow the labels in the
    ''' cases below and must match the LBFeedbackType values that LoadFeedback and SaveFeedback rely
    ''' on. An index of -1 matches no case and changes nothing.
    ''' </summary>
    Private Sub CBType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBType.SelectedIndexChanged
        Select Case CBType.SelectedIndex
            Case 0  ' Dialog
                TBText.Visible = True
                STColor.Visible = False
                TBNum.Visible = False
                TBDuration.Visible = False
                TBInterval.Visible = False
                TBFrequency.Visible = False
                CBTabletDismissable.Visible = True
                TBAutoDismiss.Visible = True
                CBAudioDataName.Visible = False
                CBSpeakAs.Visible = False
            Case 1, 3   ' LED Flash, System Beep
                TBText.Visible = False
                STColor.Visible = False
                TBNum.Visible = True
                If CBType.SelectedIndex = 1 Then
                    TBDuration.Visible = True
                Else
                    TBDuration.Visible = False
                End If
                TBInterval.Visible = True
                TBFrequency.Visible = False
                CBTabletDismissable.Visible = False
                TBAutoDismiss.Visible = False
                CBAudioDataName.Visible = False
                CBSpeakAs.Visible = False
            Case 2  ' Screen Flash
                TBText.Visible = False
                STColor.Visible = True
                TBNum.Visible = True
                TBDuration.Visible = True
                TBInterval.Visible = True
                TBFrequency.Visible = False
                CBTabletDismissable.Visible = False
                TBAutoDismiss.Visible = False
                CBAudioDataName.Visible = False
                CBSpeakAs.Visible = False
            Case 4, 5    ' Wave File, Speech
                If CBType.SelectedIndex = 5 Then
                    TBText.Visible = True
                Else
                    TBText.Visible = False
                End If
                STColor.Visible = False
                TBNum.Visible = False
                TBDuration.Visible = False
                TBInterval.Visible = False
                TBFrequency.Visible = False
                CBTabletDismissable.Visible = False
                TBAutoDismiss.Visible = False
                If CBType.SelectedIndex = 4 Then
                    CBAudioDataName.Visible = True
                    CBSpeakAs.Visible = False
                Else
                    CBAudioDataName.Visible = False
                    CBSpeakAs.Visible = True
                End If
        End Select
        ' Each label follows its field, and the browse button follows the audio combo.
        LBText.Visible = TBText.Visible
        LBColor.Visible = STColor.Visible
        LBNum.Visible = TBNum.Visible
        LBDuration.Visible = TBDuration.Visible
        LBInterval.Visible = TBInterval.Visible
        LBFrequency.Visible = TBFrequency.Visible
        LBAutoDismiss.Visible = TBAutoDismiss.Visible
        LBAudioDataName.Visible = CBAudioDataName.Visible
        BTAudioDataName.Visible = CBAudioDataName.Visible
        LBSpeakAs.Visible = CBSpeakAs.Visible
    End Sub

    ''' <summary>
    ''' Starts in the directory stored under "OpenAudio" when one is set. A file that fails to load
    ''' shows a message and adds nothing. Otherwise the audio is added to the form's list, the combo
    ''' is rebuilt in sorted order and the new name is chosen. The entry receives that name only on
    ''' its next save.
    ''' </summary>
    Private Sub BTAudioDataName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTAudioDataName.Click
        Dim dlg As New OpenFileDialog
        dlg.RestoreDirectory = True
        dlg.Filter = rm.GetString("FileDlgFilter_wav")
        Dim strDir As String = RegMgr.ReadDir("OpenAudio")
        If strDir <> "" Then
            dlg.InitialDirectory = strDir
        End If
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim xad As New MFAudioData
        If xad.LoadData(dlg.FileName) = False Then
            MFDMsgBox(String.Format(rm.GetString("Err_CouldNotOpen"), dlg.FileName), MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        m_form.AudioData.Add(xad)
        LoadCombo(m_form)
        CBAudioDataName.SelectedItem = xad.Name
    End Sub

    ''' <summary>
    ''' The panel's BackColor holds the chosen colour, and SaveFeedback reads it back with ToArgb.
    ''' Cancelling the dialog leaves it as it was.
    ''' </summary>
    Private Sub STColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles STColor.Click
        If ColorDialog1.ShowDialog() <> DialogResult.OK Then Return
        STColor.BackColor = ColorDialog1.Color
    End Sub

End Class
