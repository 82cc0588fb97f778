' Provides the property dialog for an ink edit form control, hiding the data-path tab and setting
' the title and help topic when it loads. LoadFormValues copies the control's lexicon, ink, font
' and color settings into the widgets, filling the typeface list from installed font families and
' seeding the color dialog with the form's saved custom colors. SaveFormValues writes the widgets
' back onto the control, and ValidateForm rejects a bad type size before the base checks run.
Imports System.Windows.Forms

Public Class MFInkEditProp

	Inherits MFFormControlProp

	Private Sub MFInkEditProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TabControl1.TabPages.Remove(TPDatapath)
		Me.Text = rm.GetString("FS_InkEdit")
		m_strHelpTopic = "ft_inkedit.htm"
    End Sub

	Private Sub LoadCombo(ByVal xprefs As DrawingPrefs)
		Dim fa As FontFamily
		Dim maxcustom As Integer

        ' Font selection
        CBTypeface.BeginUpdate()
        For Each fa In FontFamily.Families
            CBTypeface.Items.Add(fa.Name)
        Next
        CBTypeface.EndUpdate()

        ' Color Dialog
        m_cdlg.CustomColors.Initialize()
        ' The upper bound is Count - 1, so the array holds exactly one slot per saved color, and
        ' with no saved colors it is empty.
        Dim x(xprefs.CustomColors.Count - 1) As Integer
        For maxcustom = 0 To xprefs.CustomColors.Count - 1
            x(maxcustom) = xprefs.CustomColors(maxcustom)
        Next
        m_cdlg.CustomColors = x
    End Sub

    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)
        MyBase.LoadFormValues(xctl, xform, xformview)
        Dim fields As MFInkEdit

        fields = xctl
        CBLexicon.SelectedIndex = fields.Lexicon
        cbSingleLine.Checked = fields.SingleLine
		cbInkEnabled.Checked = fields.InkEnabled
		LoadCombo(xform.DPrefs)
        Dim i As Integer
        ' Typefaces are matched by exact name; if none matches, the selection is left as it was.
        For i = 0 To CBTypeface.Items.Count - 1
            If CBTypeface.Items(i) = fields.Typeface Then
                CBTypeface.SelectedIndex = i
                Exit For
            End If
        Next
        CBTypeSize.Text = CStr(fields.TypeSize)
		Dim TempColor As Drawing.Color = New Drawing.Color
		' TypeColor is kept as a packed ARGB integer, and SaveFormValues stores it back with
		' ToArgb, so the color round-trips.
		TempColor = Drawing.Color.FromArgb(fields.TypeColor)
        LBTypeColor.BackColor = TempColor
        cbBold.Checked = fields.Bold
        cbItalics.Checked = fields.Italics
        cbUnderline.Checked = fields.Underline
        cbStrikeOut.Checked = fields.StrikeOut
    End Sub

    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)
        Dim fields As MFInkEdit

        fields = xctl
        fields.Lexicon = CBLexicon.SelectedIndex
        fields.SingleLine = cbSingleLine.Checked
		fields.InkEnabled = cbInkEnabled.Checked
		fields.Typeface = CBTypeface.SelectedItem
        ' Parse relies on ValidateForm having accepted the text first.
        fields.TypeSize = Integer.Parse(CBTypeSize.Text)
        fields.TypeColor = LBTypeColor.BackColor.ToArgb
        fields.Bold = cbBold.Checked
        fields.Italics = cbItalics.Checked
        fields.Underline = cbUnderline.Checked
        fields.StrikeOut = cbStrikeOut.Checked
    End Sub

    ''' <summary>
    ''' The dialog is kept across clicks so the custom colors set in LoadCombo stay available;
    ''' cancelling leaves the label color unchanged.
    ''' </summary>
    Private m_cdlg As New ColorDialog
    Private Sub LBTypeColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBTypeColor.Click
        If m_cdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            LBTypeColor.BackColor = m_cdlg.Color
        End If
    End Sub

    ' CBTypeSize accepts free text, so an empty box or a size such as "10.5" is refused here.
    Protected Overrides Function ValidateForm() As Boolean
        Dim xsize As Integer
        ' "12" passes, while "0" fails on the size check.
        If Not Integer.TryParse(CBTypeSize.Text, xsize) OrElse xsize < 1 Then
            MFDMsgBox(rm.GetString("ValErr_FontNotNumeric"), MsgBoxStyle.OkOnly)
            Return False
        End If
        Return MyBase.ValidateForm()
    End Function

End Class
