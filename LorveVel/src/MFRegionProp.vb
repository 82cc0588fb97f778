''' <summary>
''' Edits the properties of a region on a form: it hides the tabs, caption and description fields
''' that this dialog does not show, and loads the region's lock and visible flags and its hide
''' colour. The hide colour is one packed ARGB integer. The label shows its RGB part and the slider
''' holds its alpha. The label's click handler and the slider's scroll handler each rebuild the
''' colour from the other's part, so both stay in step until SaveFormValues writes the colour back.
''' </summary>
Public Class MFRegionProp

    ' COLOR DIALOG BOX
    Private m_cdlg As New ColorDialog

    ''' <summary>
    ''' Copies the preference colours into the dialog as integers; the whole array must be assigned
    ''' back, because ColorDialog.CustomColors hands out a copy.
    ''' </summary>
    Private Sub LoadCombo(ByVal xprefs As DrawingPrefs)
        Dim A() As Integer
        Dim i As Integer

        m_cdlg.CustomColors.Initialize()

        ' With no preference colours, Count - 1 is -1 and ReDim gives an empty array.
        ReDim A(xprefs.CustomColors.Count - 1)
        For i = 0 To xprefs.CustomColors.Count - 1
            A(i) = CInt(xprefs.CustomColors(i))
        Next

        m_cdlg.CustomColors = A

    End Sub

    ''' <summary>
    ''' Removes the unused tab pages and hides the caption and description fields, then sets the
    ''' localized title and the help topic.
    ''' </summary>
    Private Sub MFRegionProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.TabControl1.TabPages.Remove(TPBizrules)
        Me.TabControl1.TabPages.Remove(TPFeedback)
        Me.TabControl1.TabPages.Remove(TPDatapath)
        Me.lblWebGroup.Visible = False
        Me.TabControl1.TabPages.Remove(TPWebLayout)

        Me.CBCreateCapLabel.Visible = False
        Me.CBCreateCapLabel.Checked = False

        Me.BtnCaptionEqual.Visible = False
        Me.LBCaption.Visible = False
        CType(Me.TBCaption, Control).Visible = False
        Me.LBDescription.Visible = False
        Me.TBDescription.Visible = False

        Me.Text = rm.GetString("FS_Region")
        m_strHelpTopic = "ft_region.htm"

    End Sub

    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)
        'load base properties
        MyBase.LoadFormValues(xctl, xform, xformview)

        Dim xsnap As MFRegion

        xsnap = CType(xctl, MFRegion)

        LoadCombo(xform.DPrefs)

        cbLockControls.Checked = xsnap.bLockControls
        cbVisible.Checked = xsnap.bVisible

        ' The stored colour carries its own alpha, so the slider starts at that byte (0 to 255).
        LBHideColor.BackColor = Color.FromArgb(xsnap.HideColor)
        tbarAlphaColor.Value = Color.FromArgb(xsnap.HideColor).A

    End Sub

    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)

        Dim xsnap As MFRegion

        xsnap = CType(xctl, MFRegion)

        xsnap.bLockControls = cbLockControls.Checked
        xsnap.bVisible = cbVisible.Checked

        ' ToArgb keeps the alpha set by the slider, so transparency survives the round trip.
        xsnap.HideColor = LBHideColor.BackColor.ToArgb()

    End Sub

    Private Sub LBHideColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBHideColor.Click
        If m_cdlg.ShowDialog = DialogResult.OK Then
            ' The dialog's alpha is replaced by the slider's: slider 128 and picked red give ARGB
            ' (128, 255, 0, 0).
            LBHideColor.BackColor = Color.FromArgb(tbarAlphaColor.Value, m_cdlg.Color)
            ' Keeps the slider in step with the alpha of the label colour.
            tbarAlphaColor.Value = LBHideColor.BackColor.A
        End If
    End Sub

    Protected Overrides Function ValidateForm() As Boolean
        Dim bStat As Boolean

        bStat = MyBase.ValidateForm()

        Return bStat
    End Function

    Private Sub tbarAlphaColor_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarAlphaColor.Scroll
        Dim xc As Color

        ' Keeps the label's RGB and swaps in only the new alpha.
        xc = Color.FromArgb(tbarAlphaColor.Value, CInt(LBHideColor.BackColor.R), CInt(LBHideColor.BackColor.G), CInt(LBHideColor.BackColor.B))

        LBHideColor.BackColor = xc
    End Sub
End Class
