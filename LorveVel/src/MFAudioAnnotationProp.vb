' Property dialog for an audio annotation control. It hides the inherited carryover, prefill and
' required fields and the datapath, feedback and business rule tabs. LoadFormValues maps the
' control's sample rate, resolution, stereo and button settings into the dialog, and
' SaveFormValues maps them back. The rate-to-index table must match the CBSampleRate item order
' and be the same in both methods.
Imports TalroVel.ElroVel

Public Class MFAudioAnnotationProp
    Inherits MFFormControlProp

    Private Sub MFAudioAnnotationProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CBCarryover.Visible = False
        TabControl1.TabPages.Remove(TPDatapath)
        TabControl1.TabPages.Remove(TPFeedback)
        TabControl1.TabPages.Remove(TPBizrules)
        cbRequired.Visible = False
        TBPrefill.Visible = False
        LBPrefill.Visible = False
        Me.Text = rm.GetString("FS_AudioAnnotation")
        m_strHelpTopic = "ft_audioannotation.htm"

        'Format Tab
        lblWebDisplayTextBox.Enabled = True
        CBWebDisplayTextBox.Enabled = True
    End Sub
    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)
        MyBase.LoadFormValues(xctl, xform, xformview)
        Dim aac As MFAudioAnnotation
        ' Implicit narrowing; fails at run time if xctl is not an MFAudioAnnotation.
        aac = xctl
        ' A rate outside these five leaves CBSampleRate's selection as it was.
        Select Case aac.SampleRate
            Case 5000
                CBSampleRate.SelectedIndex = 0
            Case 8000
                CBSampleRate.SelectedIndex = 1
            Case 11025
                CBSampleRate.SelectedIndex = 2
            Case 22050
                CBSampleRate.SelectedIndex = 3
            Case 44100
                CBSampleRate.SelectedIndex = 4
        End Select
        ' Any resolution other than 8 is shown as index 1, which saves as 16.
        If aac.Resolution = 8 Then
            CBBitRate.SelectedIndex = 0
        Else
            CBBitRate.SelectedIndex = 1
        End If
        ' Only sets the box; a false value leaves it in its prior state.
        If aac.Stereo = True Then CBStereo.Checked = True
        cbShowButtons.Checked = aac.ShowButtons
    End Sub
    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)
        Dim aac As MFAudioAnnotation
        aac = xctl
        ' With no selection (-1), SampleRate keeps its previous value.
        Select Case CBSampleRate.SelectedIndex
            Case 0
                aac.SampleRate = 5000
            Case 1
                aac.SampleRate = 8000
            Case 2
                aac.SampleRate = 11025
            Case 3
                aac.SampleRate = 22050
            Case 4
                aac.SampleRate = 44100
        End Select
        If CBBitRate.SelectedIndex = 1 Then
            aac.Resolution = 16
        Else
            aac.Resolution = 8
        End If
        If CBStereo.Checked = True Then
            aac.Stereo = True
        Else
            aac.Stereo = False
        End If
        If cbShowButtons.Checked Then
            aac.ShowButtons = True
        Else
            aac.ShowButtons = False
        End If
    End Sub
End Class
