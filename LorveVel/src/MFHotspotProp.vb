' Edits the properties of a hotspot: it fills combo boxes from the form (pages, audio annotation
' names, extension names), loads the hotspot's stored type and value into them, shows only the
' inputs the chosen type needs, validates them and writes them back. Combo positions and type
' names are linked by two hashtables that SetUpForVersion rebuilds for the form's system version,
' and every later lookup goes through them. LoadFormValues must run first: it stores the form,
' builds the tables and fills the combos before selecting anything. SaveFormValues turns the
' selected combo position back into a hotspot type plus one string value.
Imports LorveVel.MFForm
Imports LorveVel.MFHotspot
Imports System.Resources
Imports TalroVel.ElroVel.Designer.Utilities

'----------------------------------------------------------------
' Class:	MFHotspotProp
'  Derived From:	MFFormControlProp
'
' Purpose:	Encapsulates Hotspot Property controls
'
'----------------------------------------------------------------
Public Class MFHotspotProp

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

    ''' <summary>
    ''' One dialog instance is reused by every click on the pen colour swatch, so its Color property
    ''' keeps the last choice between clicks.
    ''' </summary>
    Private m_cdlg As New ColorDialog()

    ''' <summary>
    ''' Set in LoadFormValues before the type combo is filled, because the selection handler, the
    ''' extension button and the page fallback all read it.
    ''' </summary>
    Private m_form As MFForm

    ''' <summary>
    ''' Index-to-name and name-to-index tables for CBType, rebuilt per form version. A name missing
    ''' from the current version's table looks up as Nothing, and Convert.ToInt32(Nothing) gives 0,
    ''' which is why the FormID case must stay first in each Select Case.
    ''' </summary>
    Private _xIndicesToTypes As New Hashtable
    Private _xTypesToIndices As New Hashtable

    ''' <summary>
    ''' Stops at the first failing rule, shows its message and returns False. Each rule applies only
    ''' while its control is visible, which CBType_SelectedIndexChanged decides from the chosen
    ''' type.
    ''' </summary>
    Protected Overrides Function ValidateForm() As Boolean

        '----------------------------------------------------------------
        ' Function:	ValidateForm
        ' Purpose:	Validates Hotspot properties
        '----------------------------------------------------------------

        If Not MyBase.ValidateForm Then Return False

        ' With no selection, SelectedItem is Nothing, which compares equal to an empty string
        ' here, so an unselected extension also fails.
        If CBExtension.Visible And CBExtension.SelectedItem = "" Then
            Globals.MFDMsgBox(rm.GetString("ValErr_ExtRequired"))
            Return False
        End If

        If CBPageNum.Visible And CBPageNum.SelectedIndex < 0 Then
			MFDMsgBox(rm.GetString("ValErr_HSPageRequired"))
			Return False
		End If

		If CBAudioAnnotation.Visible And CBAudioAnnotation.SelectedItem = "" Then
			MFDMsgBox(rm.GetString("ValErr_HSAudAnnRequired"))
			Return False
		End If

		' The pen width and transparency boxes are shown and hidden together, so one visibility
		' test covers both checks.
		If TBPenTransparency.Visible Then
			If TBPenWidth.Text = "" Then
				MFDMsgBox(rm.GetString("ValErr_HSPenWidthInvalid"))
				Return False
			Else
				' Width must lie in 1 to 1000 inclusive: 0 and 1001 fail and 1000 passes. The
				' four-character limit still allows 9999, so the upper bound is needed here.
				If CDbl(TBPenWidth.Text) < 1 Then
					MFDMsgBox(rm.GetString("ValErr_HSPenWidthInvalid"))
					Return False
				ElseIf CDbl(TBPenWidth.Text) > 1000 Then
					MFDMsgBox(rm.GetString("ValErr_HSPenWidthInvalid"))
					Return False
				End If
			End If

			If TBPenTransparency.Text = "" Then
				MFDMsgBox(rm.GetString("ValErr_HSPenTransparencyInvalid"))
				Return False
			Else
				' Only the upper limit is checked here. The three-character limit still allows 256
				' to 999, and those are rejected.
				If CDbl(TBPenTransparency.Text) > 255 Then
					MFDMsgBox(rm.GetString("ValErr_HSPenTransparencyInvalid"))
					Return False
				End If
			End If
		End If
        ' Section items are plain objects rather than strings, so this rule tests for Nothing and
        ' uses a literal message instead of a resource string.
        If CBSection.Visible And (CBSection.SelectedItem Is Nothing) Then
            MFDMsgBox("A section must be specified", MsgBoxStyle.Exclamation, "Specify Section")
            Return False
        End If
        Return True

    End Function

	''' <summary>
	''' Hides base-class inputs that hotspots do not use (carryover, prefill, required), removes the
	''' data path tab, and sets the caption and help topic.
	''' </summary>
	Private Sub MFHotspotProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		CBCarryover.Visible = False
		TBPrefill.Visible = False
		LBPrefill.Visible = False
		cbRequired.Visible = False

		' The three-digit limit fits the 0 to 255 transparency range, and the four-digit limit
		' below fits widths up to 1000.
		TBPenTransparency.IntegerOnly = True
		TBPenTransparency.PositiveOnly = True
		TBPenTransparency.MaxLength = 3

		TBPenWidth.IntegerOnly = True
		TBPenWidth.PositiveOnly = True
		TBPenWidth.MaxLength = 4

		TabControl1.TabPages.Remove(TPDatapath)

		Text = rm.GetString("FS_Hotspot")
		m_strHelpTopic = "ft_hotspot.htm"

		CBWebCaptionDisplay.Enabled = False

    End Sub


    ''' <summary>
    ''' Rebuilds the page, audio annotation and extension combos from the form, which clears any
    ''' selections in them, and then resets the pen inputs to defaults. It is called again after an
    ''' extension is added, so that reset happens then too.
    ''' </summary>
    Private Sub LoadCombo(ByRef xform As MFForm)

        Dim i, j As Integer
        Dim xpage As MFFormPage
        Dim xctl As MFFormControl
        Dim xExtensionData As MFExtensionData
        Dim xAudioAnnotationNames As New ArrayList

        CBPageNum.BeginUpdate()
        CBPageNum.Items.Clear()

        For i = 0 To xform.Pages.Count - 1
            ' Pages are listed as 1-based Integer items, so a form of 3 pages lists 1, 2 and 3,
            ' and selections elsewhere must use Integers, not strings.
            CBPageNum.Items.Add(i + 1)

            xpage = CType(xform.Pages(i), MFFormPage)
            For j = 0 To xpage.ControlList.Count - 1
                xctl = CType(xpage.ControlList(j), MFFormControl)
                ' Annotation names are gathered from every page and then sorted, so their order
                ' does not follow page order.
                If xctl.ShapeType = MFForm.ShapeType.AudioAnnotation Then
                    xAudioAnnotationNames.Add(xctl.Name)
                End If
            Next
        Next

        CBPageNum.EndUpdate()


        'add Audio Annotation
        xAudioAnnotationNames.Sort()
        CBAudioAnnotation.BeginUpdate()
        CBAudioAnnotation.Items.Clear()
        For i = 0 To xAudioAnnotationNames.Count - 1
            CBAudioAnnotation.Items.Add(xAudioAnnotationNames(i))
        Next
        CBAudioAnnotation.EndUpdate()

        CBExtension.BeginUpdate()
        CBExtension.Items.Clear()
        For i = 0 To xform.ExtensionData.Count - 1
            xExtensionData = CType(xform.ExtensionData(i), MFExtensionData)
            CBExtension.Items.Add(xExtensionData.Name)
        Next
        CBExtension.EndUpdate()

        ' These defaults (transparency 0, width 53, black) remain only when the hotspot is not a
        ' pen-properties hotspot, because LoadFormValues overwrites them in that case.
        TBPenTransparency.Text = 0
        TBPenWidth.Text = 53
        LBPenColor.BackColor = System.Drawing.Color.Black

    End Sub

    ''' <summary>
    ''' Items are added in key order, so a CBType position equals its table index. Version4_x offers
    ''' 12 types, including Continue, Extension, IRSend and the annotation types; other versions
    ''' offer 9, including Section, Script and Web Validations Update. Each loop bound must match
    ''' the last key added.
    ''' </summary>
    Public Sub SetUpForVersion(ByVal xform As MFForm)

        Dim i As Integer

        CBType.BeginUpdate()
        CBType.Items.Clear()

        ' Hashtable.Add throws on a duplicate key, so both tables are cleared before they are
        ' refilled on a repeat call.
        _xIndicesToTypes.Clear()
        _xTypesToIndices.Clear()

        If xform.SystemVersion = MFForm.SystemVersions.Version4_x Then

            _xIndicesToTypes.Add(0, "FormID")
            _xIndicesToTypes.Add(1, "Page")
            _xIndicesToTypes.Add(2, "FormIDPage")
            _xIndicesToTypes.Add(3, "Save")
            _xIndicesToTypes.Add(4, "Finish")
            _xIndicesToTypes.Add(5, "Continue")
            _xIndicesToTypes.Add(6, "Extension")

            _xIndicesToTypes.Add(7, "IRSend")
            _xIndicesToTypes.Add(8, "AnnotationRecord")
            _xIndicesToTypes.Add(9, "AnnotationStop")
            _xIndicesToTypes.Add(10, "AnnotationPlay")
            _xIndicesToTypes.Add(11, "PenProperties")

            For i = 0 To 11
                _xTypesToIndices.Add(_xIndicesToTypes(i), i)
                CBType.Items.Add(_xIndicesToTypes(i))
            Next

        Else
            _xIndicesToTypes.Add(0, "FormID")
            _xIndicesToTypes.Add(1, "Section")
            _xIndicesToTypes.Add(2, "Page")
            _xIndicesToTypes.Add(3, "FormIDPage")
            _xIndicesToTypes.Add(4, "Save")
            _xIndicesToTypes.Add(5, "Finish")
            _xIndicesToTypes.Add(6, "PenProperties")
            _xIndicesToTypes.Add(7, "Script")
            _xIndicesToTypes.Add(8, "Web Validations Update")
            For i = 0 To 8
                _xTypesToIndices.Add(_xIndicesToTypes(i), i)
                CBType.Items.Add(_xIndicesToTypes(i))
            Next

        End If
        CBType.EndUpdate()
    End Sub

    ''' <summary>
    ''' Order matters: m_form is stored before SetUpForVersion, because changing CBType's items can
    ''' raise its selection handler, and LoadCombo runs before the stored value is selected in the
    ''' combos it fills. Setting CBType.SelectedIndex below raises CBType_SelectedIndexChanged,
    ''' which shows the matching inputs.
    ''' </summary>
    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)
        Dim trycatchException As Exception
        Dim xitem As Object

        MyBase.LoadFormValues(xctl, xform, xformview)
        PNLWebKeys.Visible = False
        ' The section combo takes a copy of the web group combo's items filled in by the base
        ' class.
        CBSection.Items.AddRange(CBWebGroup.Items.Cast(Of Object)().ToArray())
        m_form = xform

        SetUpForVersion(xform)
        Dim xhs As MFHotspot = xctl
        LoadCombo(xform)

        Select Case xhs.Type

            ' Calibrated variants share the combo entry of their plain type, and the calibration
            ' checkbox records the difference.
            Case HotspotType.FormID, HotspotType.FormIDCalibrate

                CBType.SelectedIndex = _xTypesToIndices.Item("FormID")

                If xhs.Type = HotspotType.FormIDCalibrate Then
                    CBCalibration.Checked = True
                Else
                    CBCalibration.Checked = False
                End If

            Case HotspotType.Page, HotspotType.FormIDPage, HotspotType.PageCalibrate, HotspotType.FormIDPageCalibrate

                If xhs.Type = HotspotType.Page Or xhs.Type = HotspotType.PageCalibrate Then
                    Try
                        CBType.SelectedIndex = _xTypesToIndices.Item("Page")
                    Catch trycatchException
                        Utils.DumpException(trycatchException)
                    End Try
                Else
                    CBType.SelectedIndex = _xTypesToIndices.Item("FormIDPage")
                End If

                If xhs.Type = HotspotType.PageCalibrate Or xhs.Type = HotspotType.FormIDPageCalibrate Then
                    CBCalibration.Checked = True
                Else
                    CBCalibration.Checked = False
                End If

                ' An empty value or a page beyond the page count falls back to the current page.
                ' PageNum is 0-based, so it is shifted by 1: a stored "5" on a 3-page form with
                ' PageNum 1 selects page 2.
                If xhs.Value <> "" Then
                    If CInt(xhs.Value) > xform.PageCount Then
                        CBPageNum.SelectedItem = xform.PageNum + 1
                    Else
                        CBPageNum.SelectedItem = CInt(xhs.Value)
                    End If
                Else
                    CBPageNum.SelectedItem = xform.PageNum + 1
                End If

            Case HotspotType.Save
                CBType.SelectedIndex = _xTypesToIndices.Item("Save")

            Case HotspotType.Finish
                CBType.SelectedIndex = _xTypesToIndices.Item("Finish")

            Case HotspotType.ContinueHS
                CBType.SelectedIndex = _xTypesToIndices.Item("Continue")

            Case HotspotType.Extension
                CBType.SelectedIndex = _xTypesToIndices.Item("Extension")
                CBExtension.SelectedItem = xhs.Value

            Case HotspotType.IRSend
                CBType.SelectedIndex = _xTypesToIndices.Item("IRSend")

            Case HotspotType.AnnotationRecord, HotspotType.AnnotationStop, HotspotType.AnnotationPlay
                If xhs.Type = HotspotType.AnnotationRecord Then
                    CBType.SelectedIndex = _xTypesToIndices.Item("AnnotationRecord")
                ElseIf xhs.Type = HotspotType.AnnotationStop Then
                    CBType.SelectedIndex = _xTypesToIndices.Item("AnnotationStop")
                Else
                    CBType.SelectedIndex = _xTypesToIndices.Item("AnnotationPlay")
                End If
                If xhs.Value <> "" Then
                    CBAudioAnnotation.SelectedItem = xhs.Value
                End If

            Case HotspotType.PenProperties
                CBType.SelectedIndex = _xTypesToIndices.Item("PenProperties")
                LBPenColor.Visible = True
                TBPenWidth.Visible = True
                TBPenTransparency.Visible = True
                ' The colour is stored as an ARGB integer, which is the same form SaveFormValues
                ' writes back with ToArgb.
                LBPenColor.BackColor = System.Drawing.Color.FromArgb(xhs.PenColor)
                TBPenWidth.Text = xhs.PenWidth
                TBPenTransparency.Text = xhs.PenTransparency

            Case HotspotType.Script
                CBType.SelectedIndex = _xTypesToIndices.Item("Script")

            Case HotspotType.WebValidation
                CBType.SelectedIndex = _xTypesToIndices.Item("Web Validations Update")

            Case HotspotType.Section
                CBType.SelectedIndex = _xTypesToIndices.Item("Section")

                ' Matching ignores case, and if several items match, the last one stays selected.
                For Each xitem In CBSection.Items
                    If String.Compare(xitem.ToString, xhs.Value, True) = 0 Then
                        CBSection.SelectedItem = xitem
                    End If
                Next
        End Select

        ' For types without a page, this sets a default of the current page (0-based index), so
        ' switching to a page type later already shows a sensible page.
        If CBPageNum.SelectedIndex < 0 Then
            CBPageNum.SelectedIndex = m_form.PageNum
        End If
    End Sub

    ''' <summary>
    ''' The selected CBType position is matched against the same table built for this form's
    ''' version. The value starts empty, so types that carry no value clear any value left from an
    ''' earlier type.
    ''' </summary>
    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)

        Dim xhs As MFHotspot = xctl
        Dim strVal As String


        ' strVal contains page num, form id or audio annotation name
        strVal = ""


        Select Case CBType.SelectedIndex
            Case Convert.ToInt32(_xTypesToIndices.Item("FormID"))
                If CBCalibration.Checked Then
                    xhs.Type = HotspotType.FormIDCalibrate
                Else
                    xhs.Type = HotspotType.FormID
                End If

            Case Convert.ToInt32(_xTypesToIndices.Item("Page"))
                If CBCalibration.Checked Then
                    xhs.Type = HotspotType.PageCalibrate
                Else
                    xhs.Type = HotspotType.Page
                End If

                ' The Integer page item becomes its decimal string, e.g. 2 becomes "2", which
                ' LoadFormValues reads back with CInt.
                strVal = CBPageNum.SelectedItem

            Case Convert.ToInt32(_xTypesToIndices.Item("FormIDPage"))
                If CBCalibration.Checked Then
                    xhs.Type = HotspotType.FormIDPageCalibrate
                Else
                    xhs.Type = HotspotType.FormIDPage
                End If
                strVal = CBPageNum.SelectedItem

            Case Convert.ToInt32(_xTypesToIndices.Item("Save"))
                xhs.Type = HotspotType.Save

            Case Convert.ToInt32(_xTypesToIndices.Item("Finish"))
                xhs.Type = HotspotType.Finish

            Case Convert.ToInt32(_xTypesToIndices.Item("Continue"))
                xhs.Type = HotspotType.ContinueHS

            Case Convert.ToInt32(_xTypesToIndices.Item("Extension"))
                xhs.Type = HotspotType.Extension
                strVal = CBExtension.SelectedItem

            Case Convert.ToInt32(_xTypesToIndices.Item("IRSend"))
                xhs.Type = HotspotType.IRSend

            Case Convert.ToInt32(_xTypesToIndices.Item("AnnotationRecord"))
                xhs.Type = HotspotType.AnnotationRecord
                strVal = CBAudioAnnotation.SelectedItem

            Case Convert.ToInt32(_xTypesToIndices.Item("AnnotationStop"))
                xhs.Type = HotspotType.AnnotationStop
                strVal = CBAudioAnnotation.SelectedItem

            Case Convert.ToInt32(_xTypesToIndices.Item("AnnotationPlay"))
                xhs.Type = HotspotType.AnnotationPlay
                strVal = CBAudioAnnotation.SelectedItem

            Case Convert.ToInt32(_xTypesToIndices.Item("PenProperties"))
                xhs.Type = HotspotType.PenProperties
                xhs.PenColor = LBPenColor.BackColor.ToArgb()
                ' These conversions rely on ValidateForm having passed, since an empty or
                ' non-numeric box would throw here.
                xhs.PenWidth = CSng(TBPenWidth.Text)
                xhs.PenTransparency = CInt(TBPenTransparency.Text)

            Case Convert.ToInt32(_xTypesToIndices.Item("Script"))
                xhs.Type = HotspotType.Script

            Case Convert.ToInt32(_xTypesToIndices.Item("Web Validations Update"))
                xhs.Type = HotspotType.WebValidation

            Case Convert.ToInt32(_xTypesToIndices.Item("Section"))
                xhs.Type = HotspotType.Section
                ' ValidateForm requires a section while this combo is visible, so SelectedItem is
                ' set by this point.
                strVal = CBSection.SelectedItem.ToString

        End Select

        xhs.Value = strVal
    End Sub

    ''' <summary>
    ''' Hides every type-specific input first, then shows only the ones the new type uses, so
    ''' switching types never leaves stale inputs visible. This visibility is also what ValidateForm
    ''' relies on.
    ''' </summary>
    Private Sub CBType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBType.SelectedIndexChanged
        CBCalibration.Visible = False
        CBExtension.Visible = False
        LBExtension.Visible = False
        BNAddExtension.Visible = False
        CBPageNum.Visible = False
        LBPageNum.Visible = False
        CBAudioAnnotation.Visible = False
        LBAudioAnnotation.Visible = False
        LabelPenColor.Visible = False
        LabelPenWidth.Visible = False
        LabelPenTransparency.Visible = False
        LabelPenWidthUnits.Visible = False
        LBPenColor.Visible = False
        TBPenWidth.Visible = False
        TBPenTransparency.Visible = False
        lblSection.Visible = False
        CBSection.Visible = False

        Select Case CBType.SelectedIndex
            Case Convert.ToInt32(_xTypesToIndices.Item("FormID"))
                ' The calibration checkbox is offered only on Version4_x forms. On other versions
                ' it stays hidden, so a saved FormID or page hotspot is not marked calibrated
                ' unless it was loaded that way.
                If m_form.SystemVersion = MFForm.SystemVersions.Version4_x Then
                    CBCalibration.Visible = True
                End If
            Case Convert.ToInt32(_xTypesToIndices.Item("Page")), Convert.ToInt32(_xTypesToIndices.Item("FormIDPage"))
                If m_form.SystemVersion = MFForm.SystemVersions.Version4_x Then
                    CBCalibration.Visible = True
                End If
                CBPageNum.Visible = True
                LBPageNum.Visible = True
            Case Convert.ToInt32(_xTypesToIndices.Item("Extension"))
                CBExtension.Visible = True
                LBExtension.Visible = True
                BNAddExtension.Visible = True
            ' Record, stop and play show the same annotation picker, and all three save the chosen
            ' name as the value.
            Case Convert.ToInt32(_xTypesToIndices.Item("AnnotationRecord")), Convert.ToInt32(_xTypesToIndices.Item("AnnotationStop"))
                CBAudioAnnotation.Visible = True
                LBAudioAnnotation.Visible = True
            Case Convert.ToInt32(_xTypesToIndices.Item("AnnotationPlay"))
                CBAudioAnnotation.Visible = True
                LBAudioAnnotation.Visible = True
            Case Convert.ToInt32(_xTypesToIndices.Item("PenProperties"))
                LabelPenColor.Visible = True
                LabelPenWidth.Visible = True
                LabelPenTransparency.Visible = True
                LabelPenWidthUnits.Visible = True
                LBPenColor.Visible = True
                TBPenWidth.Visible = True
                TBPenTransparency.Visible = True
            Case Convert.ToInt32(_xTypesToIndices.Item("Section"))
                lblSection.Visible = True
                CBSection.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Lets the user pick an extension file and load it. On success the extension is added to the
    ''' form, the combos are refilled and the new name is selected; on failure a message names the
    ''' file.
    ''' </summary>
    Private Sub BNAddExtension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BNAddExtension.Click

        Dim cdlg As New OpenFileDialog()
        Dim exdat As MFExtensionData
        Dim strPath As String

        cdlg.RestoreDirectory = True
        cdlg.Filter = Globals.rm.GetString("FileDlgFilter_exe")

        ' A stored directory for the "OpenExtension" key, if one exists, becomes the dialog's
        ' starting folder; an empty result leaves the dialog's default.
        strPath = RegMgr.ReadDir("OpenExtension")

        If strPath <> "" Then
            cdlg.InitialDirectory = strPath
        End If

        If cdlg.ShowDialog() = DialogResult.OK Then
            exdat = New MFExtensionData
            If exdat.LoadData(cdlg.FileName) Then
                m_form.AddExtensionData(exdat)
                ' Refilling the combos also clears the page and annotation selections and resets
                ' the pen inputs, as LoadCombo does on every call.
                LoadCombo(m_form)
                CBExtension.SelectedItem = exdat.Name
            Else
                MFDMsgBox(String.Format(Globals.rm.GetString("Err_CouldNotOpen"), cdlg.FileName))
            End If
        End If

    End Sub

    ''' <summary>
    ''' The label works as a colour swatch: its BackColor is the pen colour that SaveFormValues
    ''' stores.
    ''' </summary>
    Private Sub LBPenColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBPenColor.Click
        If m_cdlg.ShowDialog = DialogResult.OK Then
            LBPenColor.BackColor = m_cdlg.Color
        End If
    End Sub

End Class
