''' <summary>
''' Property dialog for a static label control. On load it hides the tabs and panels that don't
''' apply. LoadFormValues fills the typeface list from the installed font families and the color
''' dialog's custom colors from the form's drawing preferences, then copies the MFStatic font
''' settings into the controls. ValidateForm checks the size text before handing off to the base
''' validation, and SaveFormValues writes the fields back. The label's back color holds the chosen
''' color between picking and saving.
''' </summary>
Public Class MFDynamicLabelProp
    Inherits LorveVel.MFFormControlProp

    ''' <summary>
    ''' Kept for the life of the form, so the custom colors loaded in LoadCombo are there each time
    ''' the picker opens.
    ''' </summary>
    Private m_cdlg As New ColorDialog

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub LoadCombo(ByVal xprefs As DrawingPrefs)
        Dim xfont As FontFamily
        CBTypeface.BeginUpdate()
        For Each xfont In System.Drawing.FontFamily.Families
            CBTypeface.Items.Add(xfont.Name)
        Next
        CBTypeface.EndUpdate()

        'Load custom colors
        Dim i As Integer
        m_cdlg.CustomColors.Initialize()
        ' With three stored colors the upper bound is 2, giving indexes 0 to 2; an empty list
        ' gives bound -1 and an empty array.
        Dim xarray(xprefs.CustomColors.Count - 1) As Integer
        For i = 0 To xprefs.CustomColors.Count - 1
            xarray(i) = xprefs.CustomColors(i)
        Next
        m_cdlg.CustomColors = xarray

    End Sub

    Private Sub MFDynamicLabelProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Do not show bizrules tab
        Me.TabControl1.TabPages.Remove(Me.TPBizrules)
        Me.TabControl1.TabPages.Remove(Me.TPFeedback)
        Me.TabControl1.TabPages.Remove(Me.TPDatapath)
        PNLWebKeys.Visible = False
        LBDescription.Visible = False
        Me.TBDescription.Visible = False

        Me.Text = rm.GetString("FS_Static")
        m_strHelpTopic = "ft_static.htm"
    End Sub


    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, _
    ByRef xform As MFForm, ByRef xformview As FormView)
        MyBase.LoadFormValues(xctl, xform, xformview)
        Dim xstatic As MFStatic = DirectCast(xctl, MFStatic)
        Dim i As Integer
        Dim xfontcolor As Color
        LoadCombo(xform.DPrefs)
        ' Matches the stored typeface by name; if no family matches, the selection is left as it
        ' was.
        For i = 0 To CBTypeface.Items.Count - 1
            If CBTypeface.Items.Item(i) = xstatic.Typeface Then
                CBTypeface.SelectedIndex = i
                Exit For
            End If
        Next
        CBTypeSize.Text = xstatic.TypeSize

        xfontcolor = New Color
        ' FromArgb here and ToArgb on save round-trip the packed 32-bit value, alpha included.
        xfontcolor = Color.FromArgb(xstatic.TypeColor)
        LBTypeColor.BackColor = xfontcolor
        cbBold.Checked = xstatic.Bold
        cbItalics.Checked = xstatic.Italics
        cbUnderline.Checked = xstatic.Underline
        cbStrikeOut.Checked = xstatic.StrikeOut
    End Sub

    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)
        Dim xstatic As MFStatic = DirectCast(xctl, MFStatic)

        xstatic.Typeface = CBTypeface.SelectedItem
        xstatic.TypeSize = Integer.Parse(CBTypeSize.Text)
        xstatic.TypeColor = LBTypeColor.BackColor.ToArgb()
        xstatic.Bold = cbBold.Checked
        xstatic.Italics = cbItalics.Checked
        xstatic.Underline = cbUnderline.Checked
        xstatic.StrikeOut = cbStrikeOut.Checked
    End Sub

    Private Sub LBTypeColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBTypeColor.Click
        ' Only OK changes the label, so Cancel keeps the earlier color.
        If m_cdlg.ShowDialog() = DialogResult.OK Then
            LBTypeColor.BackColor = m_cdlg.Color
        End If
    End Sub

    'Validate absolutely required inputs
    Protected Overrides Function ValidateForm() As Boolean
        Dim xsize As Integer
        ' The pattern rejects signs, spaces and decimals such as "12.5". TryParse then rejects
        ' digit strings too large for Integer, such as "99999999999", and the check also rejects
        ' zero. Integer.Parse in SaveFormValues therefore only sees values from 1 up.
        If System.Text.RegularExpressions.Regex.Match(CBTypeSize.Text, "^\d+$").Success = False Then
            MFDMsgBox(rm.GetString("ValErr_FontNotNumeric"), MsgBoxStyle.OkOnly)
            Return False
        ElseIf Not Integer.TryParse(CBTypeSize.Text, xsize) OrElse xsize < 1 Then
            MFDMsgBox(rm.GetString("ValErr_FontNotNumeric"), MsgBoxStyle.OkOnly)
            Return False
        Else
            Return MyBase.ValidateForm()
        End If
    End Function


#End Region

End Class
