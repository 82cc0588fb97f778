''' <summary>
''' A property dialog for a text-group field. LoadFormValues copies a control's settings into the
''' dialog, converting twips to ruler units through the form view and keeping that view and the form
''' for later use. The user edits the values, and the template text drives the date-format mask, the
''' prefill mask and which checkboxes are enabled, through SetDateFormatMask and UpdateUI. OK closes
''' the dialog only when ValidateForm passes, and SaveFormValues then writes everything back to the
''' control, including the form's required-field rule. Geometry and template presets are kept as
''' tab-separated lines in two files under the common application-data folder; their names are read
''' into context menus, and the Add buttons append new lines. LoadFormValues must run before
''' SaveFormValues, SetupForNewField, the name check and the password check, since all of them use
''' the stored view or form.
''' </summary>
Public Class MFCTextGroupProp

    'Text group dialog
    Dim m_validationError As String
    ''' <summary>
    ''' Units text that Activated copies into the three unit labels each time the dialog is
    ''' activated; it is set only through the Units property.
    ''' </summary>
    Dim m_strUnits As String
    ''' <summary>
    ''' Form view stored by LoadFormValues; it does every twips conversion and unique-name lookup
    ''' here, so it is Nothing until that call.
    ''' </summary>
    Dim m_formview As FormView
    ''' <summary>
    ''' Form stored by LoadFormValues; SaveFormValues edits its validation rules and
    ''' btnConfirmPassword_Click reads its lock password.
    ''' </summary>
    Dim _xform As MFForm
    ''' <summary>
    ''' Set by TBCustomTemplate_TextChanged from the parsed template and read by UpdateUI to decide
    ''' whether Treat As Number can be enabled.
    ''' </summary>
    Dim m_IsPotentialNumeric As Boolean
    ''' <summary>
    ''' When False, UpdateUI clears and disables the date format.
    ''' </summary>
    Dim m_IsPotentialDateTime As Boolean
    ''' <summary>
    ''' When True, UpdateUI locks the lexicon to its first entry; when False, it clears and disables
    ''' Include Template Chars.
    ''' </summary>
    Dim m_IsPotentialTemplate As Boolean
    ''' <summary>
    ''' Name the control had when loaded, so the Validating handler can skip the uniqueness lookup
    ''' when the name is unchanged and the field is not renamed away from its own name.
    ''' </summary>
    Dim m_strOrigName As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The notification page is removed here, at construction; the lock page is removed later,
        ' in the Load handler.
        TabControl1.TabPages.Remove(TPNotifications)
        ' Set focus to Field tab.
        TabControl1.SelectedTab = TabControl1.TabPages(0)

    End Sub

    Public Property Units() As String
        Get
            Units = m_strUnits
        End Get
        Set(ByVal Value As String)
            m_strUnits = Value
        End Set
    End Property

    Private Sub MFCTextGroupProp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Remove the lock tab
        TabControl1.TabPages.Remove(TPLock)

        ' Restricts what can be typed into the field name.
        MEFieldName.SetMask(FieldNameMask)

        ' The XPath label and box stay visible only when this registry value is exactly "1"; a
        ' missing value reads as the empty default and hides them.
        Dim sValue As String = RegMgr.ReadStrValue("Debug", "")

        If sValue <> "1" Then
            lblXPath.Visible = False
            TBXPath.Visible = False
        End If


        ' Lite licenses get no web layout page at all.
        If FeatureLevel = TalroVel.MiForms.LicenseLevel.Lite Then
            TabControl1.TabPages.Remove(TPWebLayout)
        End If

    End Sub

    ''' <summary>
    ''' Runs its checks in order and stops at the first failure. It returns True only when every
    ''' check passes, and leaves the message for BtnOK in m_validationError.
    ''' </summary>
    Private Function ValidateForm() As Boolean

        ' Default message for every failure below that does not set its own.
        m_validationError = rm.GetString("ValErr_SizeStyleTemplRequired")

        'Make sure values are numeric and okay.
        If TBSizeX.Text = "" Or TBSizeX.Text = "." Then
            ValidateForm = False

        ElseIf CSng(TBSizeX.Text) <= 0 Then
            ValidateForm = False

        ElseIf TBSizeY.Text = "" Or TBSizeY.Text = "." Then
            ValidateForm = False

        ElseIf CSng(TBSizeY.Text) <= 0 Then
            ValidateForm = False

        Else
            If TBInset.Text = "" Or TBInset.Text = "." Then
                ' A blank inset is written back into the box as zero, so the half-size check below
                ' always has a number to compare.
                TBInset.Text = "0.00"
            End If

            ' A style must be chosen before the template is checked.
            If Me.CBStyle.SelectedIndex = -1 Then
                ValidateForm = False
            Else
                ' Make sure we have a valid template
                Dim chararray As ArrayList

                ' GetCharSpecs signals a bad template with ArithmeticException; this path shows
                ' its own message box and returns False directly.
                Try
                    chararray = TalroVel.MiForms.CharSpec.GetCharSpecs(TBCustomTemplate.Text)
                Catch ex As ArithmeticException
                    MFDMsgBox(rm.GetString("ValErr_InvalidCTextTemplate"), MsgBoxStyle.Exclamation)
                    Return False
                End Try


                ' A template that parses to no character specs fails with the default message.
                If chararray.Count = 0 Then
                    ValidateForm = False

                ElseIf CDbl(TBInset.Text) > CDbl(TBSizeX.Text) / 2 Or CDbl(TBInset.Text) > CDbl(TBSizeY.Text) / 2 Then
                    ' The inset may be at most half of each side. For example, with a size of
                    ' 1.000 by 0.500, an inset of 0.300 exceeds 0.250 and fails.
                    m_validationError = rm.GetString("ValErr_InsetConstraints")
                    ValidateForm = False
                Else
                    ' Is it a comb
                    If (Me.CBStyle.SelectedIndex = 2) Or (Me.CBStyle.SelectedIndex = 3) Then
                        ' Styles 2 and 3 are combs and need a comb height from 0 to 100. For
                        ' example, a height of 120 fails, and so does an empty box.
                        If TBCombHeight.Text = "" Then
                            m_validationError = rm.GetString("ValErr_CombHeight")
                            ValidateForm = False
                            Exit Function
                        ElseIf CDbl(TBCombHeight.Text) > 100 Or CDbl(TBCombHeight.Text) < 0 Then
                            m_validationError = rm.GetString("ValErr_CombHeight")
                            ValidateForm = False
                            Exit Function
                        End If
                    End If


                    ' A non-empty date format must have exactly one character per character spec.
                    ' For example, a template that yields 6 specs accepts a 6-character format and
                    ' rejects a 5-character one.
                    If Me.MEDateFormat.Text <> "" Then
                        Dim tg As New MFCTextGroup
                        Dim chars As ArrayList = Nothing

                        ' The same text already parsed above without throwing, so the exception is
                        ' not expected here.
                        Try
                            chars = TalroVel.MiForms.CharSpec.GetCharSpecs(TBCustomTemplate.Text)
                        Catch ex As System.ArithmeticException
                            ' Ignore error
                        End Try

                        If Me.MEDateFormat.Text.Length <> chars.Count Then
                            m_validationError = rm.GetString("ValErr_InconsistentDateFormat")
                            ValidateForm = False
                            Exit Function
                        End If
                    End If


                    ' The business-rules check comes last. Its failure clears the message, so
                    ' BtnOK shows no box of its own.
                    If UcBusinessRules1.ValidateBusinessRule() = False Then
                        m_validationError = ""
                        ValidateForm = False
                    ElseIf (Me.CBLexicon.SelectedIndex = Me.CBLexicon.Items.Count - 1) AndAlso Me.CBCustomLexicon.SelectedItem Is Nothing Then
                        ' The last lexicon entry stands for a custom lexicon, which then needs a
                        ' selected item.
                        m_validationError = rm.GetString("ValErr_NoCustomLexiconSpecified")
                        ValidateForm = False
                    Else
                        ValidateForm = True
                    End If

                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' The dialog closes with OK only on success; on failure it stays open, and the message box
    ''' appears only when there is a message.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        If ValidateForm() Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        ElseIf m_validationError <> "" Then
            MFDMsgBox(m_validationError, MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Comb height applies only to styles 2 and 3. A height of "0" is replaced with 20 so that
    ''' switching to a comb starts with a usable value.
    ''' </summary>
    Private Sub CBStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBStyle.SelectedIndexChanged

        Select Case CBStyle.SelectedIndex
            Case 2, 3
                TBCombHeight.Enabled = True

                If TBCombHeight.Text = "0" Then
                    TBCombHeight.Text = "20"
                End If
            Case Else
                TBCombHeight.Enabled = False
        End Select

    End Sub

    ''' <summary>
    ''' Prepares the dialog for a field that has not been placed yet. It clears the sizes, then
    ''' applies the preferred geometry only if its name appears in the geometry file, and the
    ''' preferred style only if that index exists.
    ''' </summary>
    Public Sub SetupForNewField(ByVal xprefs As DrawingPrefs)
        ' Setting the style fires CBStyle_SelectedIndexChanged, which disables comb height for
        ' style 0.
        Me.CBStyle.SelectedIndex = 0
        Me.CBCreateCapLabel.Visible = True
        Me.CBCreateCapLabel.Checked = True

        Me.TabControl1.SelectedTab = Me.TPLayout

        ' Sizes stay empty unless a matching geometry fills them below.
        Me.TBSizeX.Text = ""
        Me.TBSizeY.Text = ""
        Me.TBInset.Text = ""

        Dim i As Integer
        ' Reading the names may create the geometry file with its defaults first.
        Dim CTGeometries As ArrayList = GetCTextGroupGeometryNames()
        For i = 0 To CTGeometries.Count - 1
            If CTGeometries(i) = xprefs.CTGeometry Then
                ' SetGeometry converts through m_formview, so LoadFormValues must already have
                ' run.
                SetGeometry(xprefs.CTGeometry)
                Exit For
            End If
        Next i

        ' A preferred style of -1, or any index past the last item, leaves style 0 selected.
        If xprefs.CTStyle > -1 And Me.CBStyle.Items.Count > xprefs.CTStyle Then
            Me.CBStyle.SelectedIndex = xprefs.CTStyle
        End If
    End Sub

    ''' <summary>
    ''' Refills the custom-lexicon list with the form's lexicon names in alphabetical order.
    ''' BeginUpdate and EndUpdate stop the list from redrawing while it is cleared and refilled.
    ''' </summary>
    Public Sub LoadCustomLexicon(ByRef xform As MFForm)
        Dim strings As New ArrayList

        For Each lexicon As MFCustomLexicon In xform.CustomLexica
            strings.Add(lexicon.Name)
        Next

        strings.Sort()

        Me.CBCustomLexicon.BeginUpdate()
        Me.CBCustomLexicon.Items.Clear()

        For Each _string As String In strings
            Me.CBCustomLexicon.Items.Add(_string)
        Next

        Me.CBCustomLexicon.EndUpdate()
    End Sub

    ''' <summary>
    ''' Forms whose system version is not 4.x lose the business-rules and feedback pages and the
    ''' carryover checkbox.
    ''' </summary>
    Private Sub AdjustForSystemVersion(ByVal xform As MFForm)

        If xform.SystemVersion <> MFForm.SystemVersions.Version4_x Then

            ' Each page is removed only while it is still present.
            If TabControl1.TabPages.Contains(TPBizrules) Then
                TabControl1.TabPages.Remove(TPBizrules)
            End If
            If TabControl1.TabPages.Contains(TPFeedback) Then
                TabControl1.TabPages.Remove(TPFeedback)
            End If
            Me.CBCarryover.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the control into the dialog and stores the view, the form and the original name for
    ''' the other methods. Several assignments depend on their order, because setting the template
    ''' fires handlers that reset the dependent controls.
    ''' </summary>
    Public Sub LoadFormValues(ByRef xctl As MFCTextGroup, ByRef xform As MFForm, ByRef xformview As FormView)
        Dim strTemp As String
        m_formview = xformview
        Me._xform = xform
        m_strOrigName = xctl.Name

        ' These input restrictions are set here rather than in the constructor; comb height also
        ' accepts only whole numbers.
        Me.TBInset.PositiveOnly = True
        Me.TBSizeX.PositiveOnly = True
        Me.TBSizeY.PositiveOnly = True
        Me.TBCombHeight.PositiveOnly = True
        Me.TBCombHeight.IntegerOnly = True

        MEFieldName.Text = xctl.Name
        Me.TBCaption.Text = xctl.Caption
        Dim groups As New List(Of String)
        ' The web-group list holds the distinct non-empty groups of the controls on the form's
        ' current page, sorted. The box text is then set to the control's own group even if that
        ' group is not in the list.
        For Each ctl As MFFormControl In xform.Pages(xform.PageNum).ControlList
            If Not (String.IsNullOrEmpty(ctl.WebGroup)) Then
                If Not (groups.Contains(ctl.WebGroup)) Then
                    groups.Add(ctl.WebGroup)
                End If
            End If
        Next
        groups.Sort()
        Me.CBWebGroup.Items.Clear()
        For Each group As String In groups
            Me.CBWebGroup.Items.Add(group)
        Next
        Me.CBWebGroup.Text = xctl.WebGroup
        Me.TBDescription.Text = xctl.Description
        Me.CBCarryover.Checked = xctl.Carryover

        ' The stored prefill keeps a delimiter between sub-fields; it is stripped here for
        ' display.
        strTemp = xctl.Prefill
        ' Entries are always stored with "|" inserted between
        ' fields.  This is necessary to preserve the state of
        ' the prefill when containing fields with multipe
        ' sub-fields.  So remove the "|" on save and display.
        strTemp = strTemp.Replace(PrefillDelimiter, "")

        ' The list is filled before the control's custom lexicon is selected, so that selection
        ' can find a matching item.
        Me.LoadCustomLexicon(xform)
        Me.CBCustomLexicon.SelectedItem = xctl.CustomLexicon

        ' If the stored lexicon's display string is not among the items, the first entry is used.
        Me.CBLexicon.SelectedItem = MFCTextGroup.LexiconToDisplayString(xctl.Lexicon)
        If Me.CBLexicon.SelectedIndex = -1 Then
            Me.CBLexicon.SelectedIndex = 0
        End If

        ' Load the custom template
        Me.TBCustomTemplate.Text = xctl.Template

        ' Set the date format mask
        Me.SetDateFormatMask()

        ' This is set after the template text, whose TextChanged handler rebuilt the date mask and
        ' may have cleared this box and the two checkboxes. Each CheckedChanged below runs
        ' UpdateUI again, which can still clear a value the template does not allow.
        Me.MEDateFormat.Text = xctl.DateFormat
        Me.CBTreatAsNumber.Checked = xctl.TreatAsNumber
        Me.CBIncludeTemplateChars.Checked = xctl.IncludeTemplateChars

        ' The prefill is set after its mask was built from the template.
        Me.MEPrefill.Text = strTemp
        ' Comb height is filled before the style, so the style handler sees the loaded value when
        ' it applies its "0" rule.
        Me.TBCombHeight.Text = xctl.CombPercent
        Me.CBStyle.SelectedIndex = xctl.StyleEx
        ' Sizes are stored in twips and shown in ruler units with three decimals.
        Me.TBSizeX.Text = m_formview.ConvertFromTwips(xctl.SizeX).ToString("0.000")
        Me.TBSizeY.Text = m_formview.ConvertFromTwips(xctl.SizeY).ToString("0.000")
        Me.TBInset.Text = m_formview.ConvertFromTwips(xctl.Inset).ToString("0.000")
        UcFeedback1.LoadFeedbacks(xctl.Feedback, xform)
        UcBusinessRules1.LoadBusinessRules(xctl.BusinessRules, xform)

        ' Activated later replaces these two labels with the Units property value.
        units1.Text = m_formview.GetRulerUnitsName()
        units2.Text = m_formview.GetRulerUnitsName()

        ' The Required checkbox reflects whether the form's rules already hold a required rule for
        ' this control.
        Me.cbRequired.Checked = MFValidationRule.ContainsRequiredRule(xctl, xform.ValidationRules)
        Me.TBXPath.Text = xctl.XPath
        tbRows.Text = xctl.Rows
        tbRowGap.Text = m_formview.ConvertFromTwips(xctl.RowGap).ToString("0.000")
        cbLockMoveThisField.Checked = xctl.FormLock_LockMove
        cbLockResizeThisField.Checked = xctl.FormLock_LockResize
        cbLockEditThisField.Checked = xctl.FormLock_LockEdit
        cbLockDeleteThisField.Checked = xctl.FormLock_LockDelete

        Me.TBWebDescription.Text = xctl.WebDescription
        Me.CBWebDescriptionDisplay.SelectedIndex = xctl.WebDescriptionDisplay
        Me.CBWebCaptionDisplay.SelectedIndex = xctl.WebCaptionDisplay

        ' Index 0 means on and index 1 means off; SaveFormValues maps the index back the same way.
        If xctl.WebAutoCorrect = True Then
            CBWebAutoCorrect.SelectedIndex = 0
        Else
            CBWebAutoCorrect.SelectedIndex = 1
        End If

        If xctl.WebAutoCaps = True Then
            CBWebAutoCaps.SelectedIndex = 0
        Else
            CBWebAutoCaps.SelectedIndex = 1
        End If

        CBWebCalendarMode.SelectedIndex = xctl.WebCalendarMode

        rowNumber.Value = xctl.Row
        rowHeight.Value = xctl.RowHeight
        columnNumber.Value = xctl.Column
        columnWidth.Value = xctl.ColumnWidth

        ' SaveFormValues turns index 0 into Picker and any other index into Drumroll.
        cbCalendarType.SelectedIndex = xctl.CalendarType

        ' Runs last, so pages and controls that do not apply are hidden after all loading.
        AdjustForSystemVersion(xform)

    End Sub

    ''' <summary>
    ''' Writes the dialog back into the control. It removes the control's required rule from the
    ''' form's list and, if Required is checked, puts a rule back at the same position; if Required
    ''' is unchecked, the rule stays removed, which is how unchecking deletes it.
    ''' </summary>
    Public Sub SaveFormValues(ByRef xctl As MFCTextGroup)
        Dim fNameChanged As Boolean
        Dim rememberIndex As Integer = -1

        ' The position of the old rule is remembered so the replacement keeps the list order.
        Dim curValReq As MFValidationRule = MFValidationRule.FindRequiredRule(xctl, _xform.ValidationRules)
        Dim newValReq As MFValidationRule
        If curValReq IsNot Nothing Then
            rememberIndex = _xform.ValidationRules.IndexOf(curValReq)
            _xform.ValidationRules.Remove(curValReq)
        End If

        fNameChanged = False
        ' Name and caption changes are detected before the control is overwritten below; after
        ' that, the comparison would always find them equal.
        If xctl.Name <> Me.MEFieldName.Text Then
            fNameChanged = True
        End If

        Dim captionChanged As Boolean
        captionChanged = False
        If xctl.Caption <> Me.TBCaption.Text Then
            captionChanged = True
        End If


        xctl.Name = MEFieldName.Text
        xctl.Caption = Me.TBCaption.Text
        xctl.WebGroup = Me.CBWebGroup.Text
        xctl.Description = Me.TBDescription.Text
        xctl.Carryover = Me.CBCarryover.Checked

        ' There are three cases. With no old rule, a new one is made. If the name or caption
        ' changed, the rule is rebuilt from the old one. Otherwise, the old rule object is put
        ' back unchanged.
        If Me.cbRequired.Checked Then
            If (curValReq Is Nothing) Then
                ' add
                newValReq = MFValidationRule.NewRequiredRule(xctl)
            ElseIf (fNameChanged Or captionChanged) Then
                ' update
                newValReq = MFValidationRule.NewRequiredRule(xctl, curValReq, Not captionChanged)
            Else
                ' keep
                newValReq = curValReq
            End If
            ' rememberIndex stays -1 when there was no old rule, so a new rule is appended.
            If rememberIndex > -1 Then
                _xform.ValidationRules.Insert(rememberIndex, newValReq)
            Else
                _xform.ValidationRules.Add(newValReq)
            End If
        End If

        xctl.Template = TBCustomTemplate.Text
        xctl.DateFormat = Me.MEDateFormat.Text
        xctl.TreatAsNumber = Me.CBTreatAsNumber.Checked
        xctl.IncludeTemplateChars = Me.CBIncludeTemplateChars.Checked

        ' Converts the selected display string back into the lexicon value, the reverse of
        ' LexiconToDisplayString used on load.
        xctl.Lexicon = MFCTextGroup.StringToLexicon(CStr(Me.CBLexicon.SelectedItem))
        xctl.CustomLexicon = CStr(Me.CBCustomLexicon.SelectedItem)
        xctl.Prefill = Me.MEPrefill.Text

        Dim xcombheight As Single
        ' An empty comb height is saved as 0.
        xcombheight = CSng(IIf(Me.TBCombHeight.Text = "", 0, Me.TBCombHeight.Text))
        xctl.CombPercent = xcombheight
        xctl.StyleEx = Me.CBStyle.SelectedIndex

        ' Save values as twips
        xctl.SizeX = m_formview.ConvertToTwips(Me.TBSizeX.Text)
        ' Box text in ruler units goes back to twips.
        xctl.SizeY = m_formview.ConvertToTwips(Me.TBSizeY.Text)
        xctl.Inset = m_formview.ConvertToTwips(Me.TBInset.Text)
        ' Convert.ToInt32 throws a FormatException if the rows text is not a whole number.
        xctl.Rows = Convert.ToInt32(tbRows.Text)
        xctl.RowGap = m_formview.ConvertToTwips(Me.tbRowGap.Text)

        UcFeedback1.SaveFeedbacks(xctl.Feedback)
        UcBusinessRules1.SaveBusinessRules(xctl.BusinessRules)

        xctl.XPath = TBXPath.Text
        xctl.FormLock_LockMove = cbLockMoveThisField.Checked
        xctl.FormLock_LockResize = cbLockResizeThisField.Checked
        xctl.FormLock_LockEdit = cbLockEditThisField.Checked
        xctl.FormLock_LockDelete = cbLockDeleteThisField.Checked

        xctl.WebDescription = TBWebDescription.Text
        xctl.WebDescriptionDisplay = CBWebDescriptionDisplay.SelectedIndex
        xctl.WebCaptionDisplay = CBWebCaptionDisplay.SelectedIndex

        If Me.CBWebAutoCorrect.SelectedIndex = 0 Then
            xctl.WebAutoCorrect = True
        Else
            xctl.WebAutoCorrect = False
        End If

        If Me.CBWebAutoCaps.SelectedIndex = 0 Then
            xctl.WebAutoCaps = True
        Else
            xctl.WebAutoCaps = False
        End If

        xctl.WebCalendarMode = CBWebCalendarMode.SelectedIndex

        ' Index 0 becomes Picker, and any other index becomes Drumroll.
        If cbCalendarType.SelectedIndex = 0 Then
            xctl.CalendarType = CalendarType.Picker
        Else
            xctl.CalendarType = CalendarType.Drumroll
        End If

        ' Grid position and span come straight from the numeric controls.
        xctl.Row = rowNumber.Value
        xctl.RowHeight = rowHeight.Value
        xctl.Column = columnNumber.Value
        xctl.ColumnWidth = columnWidth.Value
    End Sub


    ''' <summary>
    ''' All three unit labels get the Units value on every activation, replacing the ruler-unit
    ''' names set during loading.
    ''' </summary>
    Private Sub MFCTextGroupProp_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        units1.Text = m_strUnits
        units2.Text = m_strUnits
        units3.Text = m_strUnits
    End Sub

    ''' <summary>
    ''' Looks up a named geometry in twips and shows its sizes in ruler units. If the lookup returns
    ''' False, the boxes are left as they were.
    ''' </summary>
    Private Sub SetGeometry(ByVal strName As String)

        Dim xsizeY, xsizeX, xinset As Integer
        If Globals.GetCTGeometry(strName, xsizeX, xsizeY, xinset) Then
            TBSizeX.Text = m_formview.ConvertFromTwips(xsizeX).ToString("0.000")
            TBSizeY.Text = m_formview.ConvertFromTwips(xsizeY).ToString("0.000")
            TBInset.Text = m_formview.ConvertFromTwips(xinset).ToString("0.000")
        End If

    End Sub

    ''' <summary>
    ''' Each geometry menu item's text is the geometry name, so the text alone selects the entry.
    ''' </summary>
    Private Sub TypeContextMenu_ChoiceMade(ByVal source As Object, ByVal e As System.EventArgs)

        Dim menuItem As MenuItem = CType(source, MenuItem)
        SetGeometry(menuItem.Text)

    End Sub

    ''' <summary>
    ''' The management dialog is modal; the geometry menu is rebuilt from the file on the next
    ''' click, so edits show up then.
    ''' </summary>
    Private Sub TypeContextMenu_ManageTypes(ByVal source As Object, ByVal e As System.EventArgs)

        Dim strGeomDialog As New CTextManageTypesDialog
        strGeomDialog.ShowDialog()

    End Sub

    ''' <summary>
    ''' Returns the geometry names in file order, creating the folder and a default file if either
    ''' is missing. A line contributes the text before its first tab only when that tab is past
    ''' position 0. For example, a line that starts with "Box" and a tab adds "Box", while a line
    ''' with no tab, or one that starts with a tab, is skipped.
    ''' </summary>
    Public Shared Function GetCTextGroupGeometryNames() As ArrayList

        Dim strList As New ArrayList

        ' File path should now point to All Users
        Dim strFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path")
        ' CreateDirectory does nothing when the folder already exists.
        System.IO.Directory.CreateDirectory(strFilePath)
        strFilePath = strFilePath & rm.GetString("CTextType_FileName")

        ' If file doesn't exist, create it
        If Not IO.File.Exists(strFilePath) Then
            Dim strStream As IO.StreamWriter = IO.File.CreateText(strFilePath)
            strStream.WriteLine(rm.GetString("CText_DefaultTypes"))
            strStream.Close()
        End If

        'Read the file
        Dim fileReader As IO.StreamReader = IO.File.OpenText(strFilePath)
        Dim strline As String = fileReader.ReadLine
        While Not strline Is Nothing
            Dim indexTab As Integer = strline.IndexOf(ControlChars.Tab)

            If indexTab > 0 Then
                Dim strGeomName As String = strline.Substring(0, indexTab)
                strList.Add(strGeomName)
            End If

            strline = fileReader.ReadLine
        End While

        fileReader.Close()

        Return strList

    End Function


    ''' <summary>
    ''' Rebuilds the menu on every click: the geometry names, then a separator, then the management
    ''' item. The menu is placed just right of the button, offset by the page position plus 9 and 8
    ''' pixels.
    ''' </summary>
    Private Sub TypeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeButton.Click
        Dim strList As ArrayList = GetCTextGroupGeometryNames()
        TypeContextMenu.MenuItems.Clear()

        For i As Integer = 0 To strList.Count - 1
            Dim name As String = CStr(strList.Item(i))
            TypeContextMenu.MenuItems.Add(name, AddressOf TypeContextMenu_ChoiceMade)
        Next i

        TypeContextMenu.MenuItems.Add("-")
        TypeContextMenu.MenuItems.Add(rm.GetString("Manage_Geometries"), AddressOf TypeContextMenu_ManageTypes)
        TypeContextMenu.Show(Me, New Point(9 + Me.TPLayout.Left + Me.TypeButton.Left + Me.TypeButton.Width, 8 + Me.TPLayout.Top + Me.TypeButton.Top))

    End Sub

    ''' <summary>
    ''' Saves the current size and inset as a named geometry, so all three boxes must be filled. The
    ''' new line holds the name, SizeX, SizeY and Inset in twips, separated by tabs, the layout
    ''' GetCTextGroupGeometryNames reads.
    ''' </summary>
    Private Sub AddCustomTypeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCustomTypeButton.Click
        If Me.TBSizeX.Text = "" Or Me.TBSizeY.Text = "" Or Me.TBInset.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_CTextAddType"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim typedialog As New CTextTypeDialog
        If typedialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim strFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CTextType_FileName")
            Dim filewriter As IO.StreamWriter = IO.File.AppendText(strFilePath)
            Dim strName As String = ""

            ' strName is passed to the type dialog's SaveFormValues and then used as the first
            ' field of the line.
            typedialog.SaveFormValues(strName)
            Dim strSize As String = strName & ControlChars.Tab & m_formview.ConvertToTwips(Me.TBSizeX.Text) & ControlChars.Tab & m_formview.ConvertToTwips(Me.TBSizeY.Text) & ControlChars.Tab & m_formview.ConvertToTwips(Me.TBInset.Text)
            filewriter.WriteLine(strSize)
            filewriter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Focus moves to the form whenever the button gains focus.
    ''' </summary>
    Private Sub TypeButton_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeButton.GotFocus
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Builds the template menu from the template file in the same way as the geometry names. Menu
    ''' positions follow the order of qualifying lines, which TemplateContextMenu_ChoiceMade relies
    ''' on when it maps an item back to its line.
    ''' </summary>
    Private Sub BtnTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTemplate.Click
        TemplateContextMenu.MenuItems.Clear()

        ' File path should now point to All Users
        Dim strFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path")
        System.IO.Directory.CreateDirectory(strFilePath)
        strFilePath = strFilePath & rm.GetString("CTextTemplate_FileName")

        ' If file doesn't exist, create it
        If Not IO.File.Exists(strFilePath) Then
            Dim templateWriter As IO.StreamWriter = IO.File.CreateText(strFilePath)
            templateWriter.WriteLine(rm.GetString("CText_DefaultTemplates"))
            templateWriter.Close()
        End If

        'Read the file
        Dim fileReader As IO.StreamReader = IO.File.OpenText(strFilePath)
        Dim strline As String = fileReader.ReadLine
        While Not strline Is Nothing
            Dim indexTab As Integer = strline.IndexOf(ControlChars.Tab)

            If indexTab > 0 Then
                Dim strGeomName As String = strline.Substring(0, indexTab)
                TemplateContextMenu.MenuItems.Add(strGeomName, AddressOf TemplateContextMenu_ChoiceMade)

            End If
            strline = fileReader.ReadLine

        End While
        fileReader.Close()
        TemplateContextMenu.MenuItems.Add("-")
        TemplateContextMenu.MenuItems.Add(rm.GetString("Manage_Templates"), AddressOf TemplateContextMenu_ManageTypes)

        ' Same placement rule as the geometry menu, measured from the template button.
        TemplateContextMenu.Show(Me, New Point(9 + Me.TPLayout.Left + Me.BtnTemplate.Left + Me.BtnTemplate.Width, 8 + Me.TPLayout.Top + Me.BtnTemplate.Top))

    End Sub

    ''' <summary>
    ''' Each file line with a name before its first tab counts as one position here, as in the
    ''' menu, and the chosen menu item's Index picks the line at that position. strLine is left
    ''' as Nothing when the file has fewer such lines than that.
    ''' </summary>
    Private Sub TemplateContextMenu_ChoiceMade(ByVal source As Object, ByVal e As System.EventArgs)
        Dim strLine As String = ""
        Dim tabIdx As Integer = 0
        Dim fDone As Boolean = False

        Dim menuItem As MenuItem = CType(source, MenuItem)
        Dim strFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CTextTemplate_FileName")
        Dim fileReader As IO.StreamReader = IO.File.OpenText(strFilePath)

        While Not fDone
            strLine = fileReader.ReadLine
            If strLine Is Nothing Then
                fDone = True
            ElseIf strLine.IndexOf(ControlChars.Tab) > 0 Then
                If tabIdx = menuItem.Index Then
                    fDone = True
                Else
                    tabIdx += 1
                End If
            End If
        End While

        fileReader.Close()

        ' A template line has six tab-separated fields: name, template, date format, month flag,
        ' treat-as-number flag and include-template-chars flag, as written by
        ' BtnAddTemplate_Click.
        If Not strLine Is Nothing Then
            'The template is the second token.
            Dim ipos1 As Integer
            Dim ipos2 As Integer
            Dim strToken As String

            ipos1 = strLine.IndexOf(ControlChars.Tab)
            ipos2 = strLine.IndexOf(ControlChars.Tab, ipos1 + 1)

            ' Takes the text between the first two tabs. For example, in a line that starts with
            ' "Phone", a tab, then "(999)" and a tab, ipos1 is 5 and ipos2 is 11, so Substring(6,
            ' 5) gives "(999)".
            strToken = strLine.Substring(ipos1 + 1, ipos2 - ipos1 - 1)
            TBCustomTemplate.Text = strToken

            'The date format is the third token.
            ipos1 = ipos2
            ipos2 = strLine.IndexOf(ControlChars.Tab, ipos1 + 1)
            strToken = strLine.Substring(ipos1 + 1, ipos2 - ipos1 - 1)
            MEDateFormat.Text = strToken

            'month name is the fourth token
            ipos1 = ipos2
            ipos2 = strLine.IndexOf(ControlChars.Tab, ipos1 + 1)
            strToken = strLine.Substring(ipos1 + 1, ipos2 - ipos1 - 1)
            'treat as number is the fifth token.
            ipos1 = ipos2
            ipos2 = strLine.IndexOf(ControlChars.Tab, ipos1 + 1)

            strToken = strLine.Substring(ipos1 + 1, ipos2 - ipos1 - 1)
            ' Only the exact text "1" checks the box; any other value unchecks it.
            If strToken = "1" Then
                CBTreatAsNumber.Checked = True
            Else
                CBTreatAsNumber.Checked = False
            End If

            'template literals is the sixth token
            strToken = strLine.Substring(ipos2 + 1, strLine.Length - ipos2 - 1)
            If strToken = "1" Then
                CBIncludeTemplateChars.Checked = True
            Else
                CBIncludeTemplateChars.Checked = False
            End If

        End If
    End Sub

    Private Sub TemplateContextMenu_ManageTypes(ByVal source As Object, ByVal e As System.EventArgs)
        Dim strTemplateDialog As New CTextManageTemplatesDialog
        strTemplateDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Saves the current template, date format and the two checkbox states as a named template line
    ''' in the six-field layout that TemplateContextMenu_ChoiceMade parses.
    ''' </summary>
    Private Sub BtnAddTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddTemplate.Click
        Dim strName As String
        If Me.TBCustomTemplate.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_CTextAddTemplate"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim templatedialog As New CTextAddTemplateDialog
        If templatedialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim strFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CTextTemplate_FileName")

            Dim filewriter As IO.StreamWriter = IO.File.AppendText(strFilePath)
            Dim strName2 As String = ""
            strName = ""
            templatedialog.SaveFormValues(strName2)

            strName = strName2 & ControlChars.Tab & Me.TBCustomTemplate.Text & ControlChars.Tab & MEDateFormat.Text & ControlChars.Tab
            ' Month name bit is not used in the management screen, so just make it 0
            strName &= "0" & ControlChars.Tab
            If CBTreatAsNumber.Checked Then
                strName &= "1" & ControlChars.Tab
            Else
                strName &= "0" & ControlChars.Tab
            End If
            If CBIncludeTemplateChars.Checked Then
                strName &= "1"
            Else
                strName &= "0"
            End If

            filewriter.WriteLine(strName)
            filewriter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds the date-format mask with one character per character spec: "A" for a numeric spec
    ''' and the literal itself otherwise. For example, numeric, numeric, "/", numeric, numeric gives
    ''' "AA/AA". Templates with no numeric spec clear and disable the date format. A template that
    ''' fails to parse leaves both masks untouched.
    ''' </summary>
    Private Sub SetDateFormatMask()

        Dim strMask As String = ""
        Dim chars As ArrayList
        Dim tg As New MFCTextGroup

        Try
            chars = TalroVel.MiForms.CharSpec.GetCharSpecs(TBCustomTemplate.Text)
        Catch ex As System.ArithmeticException
            Exit Sub
        End Try

        Dim IsPossNumeric As Boolean = False

        ' An empty template gives an empty mask and no numeric spec, so the date format is
        ' disabled.
        If chars.Count > 0 Then
            For Each spec As TalroVel.MiForms.CharSpec In chars
                If spec.IsNumeric = True Then
                    IsPossNumeric = True
                    strMask = strMask & "A"
                Else
                    strMask = strMask & CStr(spec.Literal)
                End If
            Next spec
        End If

        Me.MEDateFormat.SetMask(strMask)

        If Not IsPossNumeric Then
            Me.MEDateFormat.Text = ""
            Me.MEDateFormat.Enabled = False
        Else
            Me.MEDateFormat.Enabled = True
        End If

        ' The prefill mask follows the same specs and also accepts spaces.
        Me.MEPrefill.SetMask(chars)
        Me.MEPrefill.AllowSpaces = True
    End Sub

    ''' <summary>
    ''' Rebuilds the masks first, then works out the three potential flags from the parsed template
    ''' and applies them through UpdateUI. An empty template disables both checkboxes directly and
    ''' leaves the lexicon controls as they were.
    ''' </summary>
    Private Sub TBCustomTemplate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBCustomTemplate.TextChanged
        SetDateFormatMask()
        Dim chars As ArrayList
        Dim tg As New MFCTextGroup

        Dim len As Integer

        Try
            chars = TalroVel.MiForms.CharSpec.GetCharSpecs(TBCustomTemplate.Text)
        Catch ex As System.ArithmeticException
            Exit Sub
        End Try

        If chars.Count = 0 Then
            ' Unchecking a checked box here fires its CheckedChanged handler, which runs UpdateUI
            ' with the flags from the previous template.
            CBTreatAsNumber.Checked = False
            CBTreatAsNumber.Enabled = False

            CBIncludeTemplateChars.Checked = False
            CBIncludeTemplateChars.Enabled = False
        Else
            m_IsPotentialNumeric = tg.IsPotentiallyNumeric(len, chars)
            m_IsPotentialDateTime = tg.IsPotentiallyDateTime(chars)
            m_IsPotentialTemplate = tg.IsPotentiallyTemplate(chars)

            UpdateUI()
        End If

    End Sub


    Private Sub BtnCaptionEqual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCaptionEqual.Click
        ' Simply copy the text from field name to caption
        Me.TBCaption.Text = Me.MEFieldName.Text
    End Sub

    ''' <summary>
    ''' Only a name that differs from the loaded name is checked. If FindUniqueName returns
    ''' something else, the box takes the name it returns.
    ''' </summary>
    Private Sub MEFieldName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MEFieldName.Validating

        If Me.MEFieldName.Text = m_strOrigName Then
            Exit Sub
        End If

        ' Does field name already exist?
        Dim testvalue As String
        testvalue = m_formview.FindUniqueName(Me.MEFieldName.Text)

        If testvalue <> Me.MEFieldName.Text Then
            Me.MEFieldName.Text = m_formview.FindUniqueName(Me.MEFieldName.Text)
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Enables controls from the potential flags and the checkbox states. Treat As Number and
    ''' Include Template Chars are never both left checked: whichever is checked disables the other.
    ''' Setting Checked here fires CheckedChanged and re-enters this method, and the recursion ends
    ''' because values are only ever set to False.
    ''' </summary>
    Private Sub UpdateUI()
        Dim fEnableDateFormatUI As Boolean = True
        Dim fEnableTreatAsNumberUI As Boolean = True
        Dim fEnableIncludeTemplateCharsUI As Boolean = True

        ' A template that cannot be numeric forbids Treat As Number.
        If m_IsPotentialNumeric = False Then
            CBTreatAsNumber.Checked = False
            fEnableTreatAsNumberUI = False
        End If

        If m_IsPotentialDateTime = False Then
            fEnableDateFormatUI = False
            MEDateFormat.Text = ""
        End If

        If m_IsPotentialTemplate = False Then
            CBIncludeTemplateChars.Checked = False
            fEnableIncludeTemplateCharsUI = False
        End If

        ' If treat as number is checked, disable include template chars
        If CBTreatAsNumber.Checked Then
            CBIncludeTemplateChars.Checked = False
            fEnableIncludeTemplateCharsUI = False
        End If

        ' If include template chars is checked, disable treat as number
        If (CBIncludeTemplateChars.Checked) Or (m_IsPotentialNumeric = False) Then
            ' This also catches a box that was checked before the flag check above ran.
            CBTreatAsNumber.Checked = False
            fEnableTreatAsNumberUI = False
        End If

        MEDateFormat.Enabled = fEnableDateFormatUI
        CBTreatAsNumber.Enabled = fEnableTreatAsNumberUI
        CBIncludeTemplateChars.Enabled = fEnableIncludeTemplateCharsUI

        ' When the template is a potential template, the lexicon is forced to its first entry and
        ' the custom lexicon is cleared. Otherwise, the custom lexicon is enabled only when the
        ' last lexicon entry is chosen, the same rule CBLexicon_SelectedIndexChanged and
        ' ValidateForm use.
        If m_IsPotentialTemplate Then
            CBLexicon.SelectedIndex = 0
            CBLexicon.Enabled = False

            Me.CBCustomLexicon.Text = ""
            Me.CBCustomLexicon.SelectedItem = Nothing
            Me.CBCustomLexicon.Enabled = False
        Else
            CBLexicon.Enabled = True

            If Me.CBLexicon.SelectedIndex = Me.CBLexicon.Items.Count - 1 Then
                Me.CBCustomLexicon.Enabled = True
            Else
                Me.CBCustomLexicon.Text = ""
                Me.CBCustomLexicon.SelectedItem = Nothing
                Me.CBCustomLexicon.Enabled = False
            End If

        End If

    End Sub

    Private Sub CBTreatAsNumber_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBTreatAsNumber.CheckedChanged
        UpdateUI()
    End Sub

    Private Sub CBIncludeTemplateChars_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBIncludeTemplateChars.CheckedChanged
        UpdateUI()
    End Sub

    ''' <summary>
    ''' Calendar mode is enabled only when a date format exists, and this is checked each time the
    ''' web layout page is selected rather than as the format changes.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Set the focus on field name and select all text so the user can be productive.
        If TabControl1.SelectedIndex = 0 Then
            ' Selecting all of the name text lets typing replace it directly.
            MEFieldName.TextBox.SelectAll()
            MEFieldName.Focus()
        End If

        If TabControl1.SelectedTab Is TPWebLayout Then
            If MEDateFormat.Text = "" Then
                lblCalendarMode.Enabled = False
                CBWebCalendarMode.Enabled = False
            Else
                lblCalendarMode.Enabled = True
                CBWebCalendarMode.Enabled = True
            End If
        End If
    End Sub

    Private Sub CBLexicon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBLexicon.SelectedIndexChanged
        ' The last lexicon entry stands for a custom lexicon; any other entry clears and disables
        ' the custom choice.
        If (CBLexicon.SelectedIndex = CBLexicon.Items.Count - 1) Then
            Me.CBCustomLexicon.Enabled = True
        Else
            Me.CBCustomLexicon.Text = ""
            Me.CBCustomLexicon.SelectedItem = Nothing
            Me.CBCustomLexicon.Enabled = False
        End If
    End Sub

    Private Sub MFCTextGroupProp_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' F1 opens the text-group topic in the application help file.
        System.Windows.Forms.Help.ShowHelp(Me, Globals.GetHelpFile(), System.Windows.Forms.HelpNavigator.Topic, "ft_ctext.htm")
    End Sub

    Private Sub btnConfirmPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfirmPassword.Click

        ' A matching password enables the move, edit and delete lock checkboxes and the OK button.
        If tbPassword.Text = _xform.FormLock.Password Then 'Password is correct
            cbLockMoveThisField.Enabled = True
            cbLockEditThisField.Enabled = True
            cbLockDeleteThisField.Enabled = True

            'Enable the OK button
            BtnOK.Enabled = True
        End If

        ' The password box is cleared whether or not the password matched.
        tbPassword.Text = String.Empty

    End Sub

    ''' <summary>
    ''' With a maximum of 10 and column 4, the width may be at most 7.
    ''' </summary>
    Private Sub columnNumber_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles columnNumber.ValueChanged

        ' The maximum column width you can set is the number of columns the field spans minus the column number of the current column.
        ' For example if the field is 10 columns wide, and you start the field in column 1 you can set the column width to be 10.

        columnWidth.Maximum = columnNumber.Maximum - columnNumber.Value + 1

        ' Note that setting the column number never makes the width invalid because the column number always has to be less than the field span.

    End Sub

End Class
