' Loads an MFForm's properties into this dialog and writes them back. LoadFormValues copies the
' form's values into the controls and builds working lists for Anoto pattern ranges, custom
' lexica, lexicon renames and used lexicon names. The user edits those lists, and SaveFormValues
' later replaces the form's collections with them. m_AnotoInfo and the LBAnotoInfo items are kept
' index-aligned: every add, delete and range edit changes both at the same position. Editing a
' range's begin octet or instance count recomputes its end octet and refreshes the list text,
' notebook mode and flush pattern choices. The flags m_bIgnoreInstancesChange and
' m_bIgnoreLBAnotoChange stop those handlers from re-running while the code sets the controls
' itself.
Imports System.IO
Imports System.Windows.Forms
Imports PenCommon
Imports TalroVel.MiForms.Schema


Partial Public Class MFFormProp
    Inherits System.Windows.Forms.Form

#Region "Form Property Values"

    ''' <summary>
    ''' Fills every control SaveFormValues reads. The Anoto ranges and lexica are edited in working
    ''' lists that SaveFormValues copies back.
    ''' </summary>
    Public Sub LoadFormValues(ByRef xform As MFForm, ByRef xformview As FormView)
        ' The form is kept for later use: the Anoto handlers read PageCount and FormLock through
        ' it, and SaveFormValues writes some properties through it, so SaveFormValues expects the
        ' form that was passed here.
        m_xForm = xform
        m_FormView = xformview
        ' The page count is captured once here. The end octet of a range is computed from it as
        ' begin + pages × instances − 1.
        m_nNumPages = xform.PageCount
        ' The working list is a separate ArrayList. Adds and removes in the dialog leave
        ' xform.AnotoInfo as it was until SaveAnotoInfo clears and refills it.
        m_AnotoInfo = New ArrayList(xform.AnotoInfo)
        m_aryCustomLexica = New ArrayList
        ' Rename records are stored as flat pairs, old name then new name, and SaveFormValues
        ' reads them two at a time.
        m_aryLexiconNameChanges = New ArrayList
        ' The table is keyed by custom lexicon name. LoadLexica fills it with the names that
        ' fields on the form refer to.
        _xUsedLex = New Hashtable
        ' -1 means no lexicon is selected. LoadSelectedLexicon replaces it with the list index.
        m_nSelectedLexicon = -1

        MEFormID.Text = xform.FormID
        TBName.Text = xform.Name
        TBDescription.Text = xform.Description
        TBVersion.Text = xform.Version
        ' The box is checked only when the release time lies in the future. SaveFormValues stores
        ' an unchecked release as one second before now, so it reloads as unchecked.
        CBRelease.Checked = xform.ReleaseTime > Now
        DTRelease.Enabled = CBRelease.Checked
        If CBRelease.Checked Then DTRelease.Value = xform.ReleaseTime
        TBRecoThreshold.Text = xform.RecoThreshold
        ' The stored values are used directly as combo indexes. Each one must fall within the
        ' combo's item range, or setting SelectedIndex throws ArgumentOutOfRangeException.
        CBBarcodeStartChar.SelectedIndex = xform.BarcodeStartChar
        CBBarcodeStopChar.SelectedIndex = xform.BarcodeStopChar
        ' The descriptor choices are the fields, as in the form's property grid.
        For Each xpage As MFFormPage In xform.Pages
            For Each xctl As MFFormControl In xpage.ControlList
                ' Each control on every page is offered in brackets, so a field named Total
                ' appears as "[Total]".
                CBDescriptor.Items.Add("[" & xctl.Name & "]")
            Next
        Next
        ' Setting Text keeps the stored descriptor even when it matches none of the offered items.
        CBDescriptor.Text = xform.Descriptor
        CBSharedSessions.Checked = xform.AllowSharedSessions
        CBAutoAnotoInk.SelectedIndex = xform.AutoAnotoInk
        CBPicklistExpired.SelectedIndex = xform.PicklistExpired
        CBHTTPS.SelectedIndex = xform.HTTPS
        CBAuthType.SelectedIndex = xform.AuthType
        CBAuthOnStart.Checked = xform.AuthOnStart
        CBAuthOnFinish.Checked = xform.AuthOnFinish
        CBAllowErase.Checked = xform.AllowErase

        ' The datapath types offered depend on the version, so they are set up before the load.
        ucd.SetUpForVersion(xform)
        ucd.LoadDatapaths(xform.Datapaths, xform)
        ucbr.LoadBusinessRules(xform.BusinessRules, xform)
        ucext.LoadExtensions(xform)
        ucSubForms.LoadSubforms(xform)
        ' The Anoto ranges and lexica load after the user controls. LoadAnotoInfo lists the form's
        ' own ranges, while UpdateCacheControls checks the working list created above.
        LoadAnotoInfo(xform)
        LoadLexica(xform)

        CBCustomSize.Checked = xform.CustomPageSize
        ' The sizes are stored in twips and shown in the view's ruler units with three decimals.
        ' SaveFormValues converts the text back to twips.
        TBCustomWidth.Text = m_FormView.ConvertFromTwips(xform.CustomWidth).ToString("0.000")
        TBCustomHeight.Text = m_FormView.ConvertFromTwips(xform.CustomHeight).ToString("0.000")
        LBCustomSizeUnits.Text = m_FormView.GetRulerUnitsName()
        ' When the form has no script, the two script boxes keep whatever text they already had.
        If xform.Script IsNot Nothing Then
            TBCompilerOptions.Text = xform.Script.CompilerOptions
            TBScriptAssemblyPath.Text = xform.Script.PrivateBinPath
        End If

        ' Each resolution box mirrors whether its value is in BGResolutions. SaveFormValues
        ' rebuilds the collection from these same seven boxes.
        CBBGRes72.Checked = xform.BGResolutions.Contains(72)
        CBBGRes96.Checked = xform.BGResolutions.Contains(96)
        CBBGRes125.Checked = xform.BGResolutions.Contains(125)
        CBBGRes150.Checked = xform.BGResolutions.Contains(150)
        CBBGRes200.Checked = xform.BGResolutions.Contains(200)
        CBBGRes300.Checked = xform.BGResolutions.Contains(300)
        CBBGRes600.Checked = xform.BGResolutions.Contains(600)
        cbPrecompile.Checked = xform.PrecompileScript
        cbWebSVG.Checked = xform.AlloweWebSVG

        ' The lock boxes are set with their handlers held back, so loading pushes no lock onto the
        ' pages, fields, datapaths or ranges.
        SetFormLockLoading(True)
        Dim fl As FormLock = xform.FormLock
        cbLockForm.Checked = fl.IsLocked
        cbLockFormID.Checked = fl.FormIDLocked
        cbLockFormName.Checked = fl.FormNameLocked
        cbLockFormDescription.Checked = fl.FormDescriptionLocked
        cbLockFormDescriptor.Checked = fl.FormDescriptorLocked
        cbLockFormRevision.Checked = fl.FormRevisionLocked
        cbLockCustomPageSize.Checked = fl.FormCustomPageSizeLocked
        cbLockBGImageResolutions.Checked = fl.FormBGImageResolutionsLocked
        cbLockAddDatapath.Checked = fl.FormAddDatapathLocked
        cbLockEditCurrentDatapaths.Checked = fl.FormEditCurrentDatapathsLocked
        cbLockRemoveDatapath.Checked = fl.FormRemoveDatapathLocked
        cbLockAddPADFile.Checked = fl.FormAddPADFileLocked
        cbLockEditCurrentPatternRanges.Checked = fl.FormEditCurrentPatternRangesLocked
        cbLockDeletePatternRange.Checked = fl.FormDeletePatternRangeLocked
        cbLockPrintOnDemandFunctionality.Checked = fl.FormPODFunctionalityLocked
        cbLockSubFormsTab.Checked = fl.FormSubFormsTabLocked
        cbLockSessionsTab.Checked = fl.FormSessionsTabLocked
        cbLockSecurityTab.Checked = fl.FormSecurityTabLocked
        cbLockAttachmentsTab.Checked = fl.FormAttachmentsTabLocked
        cbLockLexicaTab.Checked = fl.FormLexicaTabLocked
        cbLockAdvancedTab.Checked = fl.FormAdvancedTabLocked
        cbLockDeleteCurrentPages.Checked = fl.PageDeleteCurrentLocked
        cbLockEditCurrentPages.Checked = fl.PageEditCurrentLocked
        cbLockAddNewPage.Checked = fl.PageAddNewLocked
        cbLockCurrentPageOrder.Checked = fl.PageOrderLocked
        cbLockAddNewFields.Checked = fl.FieldAddNewFieldsLocked
        cbLockMoveCurrentFields.Checked = fl.FieldMoveCurrentFieldsLocked
        cbLockResizeCurrentFields.Checked = fl.FieldResizeCurrentFieldsLocked
        cbLockEditCurrentFields.Checked = fl.FieldEditCurrentFieldsLocked
        cbLockDeleteCurrentFields.Checked = fl.FieldDeleteCurrentFieldsLocked
        cbLockCurrentTabOrder.Checked = fl.FieldTabOrderCurrentFieldsLocked
        cbLockScriptingModify.Checked = fl.ScriptingModifyLocked
        cbLockValidationModify.Checked = fl.ValidationModifyLocked
        SetFormLockLoading(False)
        ' Once the flags are cleared, the lock status and the enabling of the form properties are
        ' worked out a single time from the loaded state.
        UpdateFormLockStatus()
        UpdateFormLockFormProperties()
        ' A password must be confirmed before the lock settings can be changed.
        EnableFormLockTabControls(fl.Password = "")
        ' Selecting the version runs AdjustForSystemVersion, after the lock has set the Advanced tab.
        If FormVersionPropertyVersionMapping.ContainsKey(xform.SystemVersion) Then CBSystemVersion.SelectedIndex = FormVersionPropertyVersionMapping(xform.SystemVersion)
    End Sub

    ''' <summary>
    ''' Sets all thirteen lock wait and skip flags to the same value. Callers pass True before
    ''' setting the lock boxes and False afterwards; if a flag were left True, it would stay held
    ''' back after the load.
    ''' </summary>
    Private Sub SetFormLockLoading(ByVal b As Boolean)
        bSkipFormLockFormPropertiesCheck = b : bWaitFormLockRemoveDP = b : bWaitFormLockEditDP = b
        bWaitLockDeletePatternRange = b : bWaitLockEditCurrentPatternRanges = b : bWaitLockEditCurrentPages = b
        bWaitLockDeleteCurrentPages = b : bWaitLockPageOrderCurrentPages = b : bWaitLockMoveCurrentFields = b
        bWaitLockResizeCurrentFields = b : bWaitLockEditCurrentFields = b : bWaitLockDeleteCurrentFields = b
        bWaitLockTabOrderCurrentFields = b
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' The lexicon, datapath and business rule being edited are committed first; a failed check
        ' keeps the dialog open.
        ucatt.UpdateNameAndLocked()
        ' AndAlso stops at the first failure. If the lexicon check fails, the datapath and
        ' business rule saves are not attempted, and DialogResult stays unset.
        If SaveLexicon(-1) AndAlso ucd.SaveDatapath(-1) AndAlso ucbr.SaveBusinessRule(-1) Then Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' Setting DialogResult on a modal form closes it with that result.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Copies the controls and working lists back into xform. The script's form ID is synced first,
    ''' and the form lock is saved last.
    ''' </summary>
    Public Sub SaveFormValues(ByRef xform As MFForm)
        Dim cl As MFCustomLexicon
        Dim i As Integer
        Dim strOldName As String
        Dim strNewName As String

        ' SyncFormID receives the form ID still stored on xform together with the edited text. It
        ' must therefore run before FormID is overwritten below.
        If xform.Script IsNot Nothing Then
            xform.Script.SyncFormID(xform.FormID, Me.MEFormID.Text)
        End If

        If xform.ScriptWM IsNot Nothing Then
            xform.ScriptWM.SyncFormID(xform.FormID, Me.MEFormID.Text)
        End If

        xform.FormID = MEFormID.Text
        xform.Name = TBName.Text
        xform.Description = TBDescription.Text
        xform.Version = Me.TBVersion.Text

        If CBRelease.Checked Then
            xform.ReleaseTime = DTRelease.Value
        Else
            ' An unchecked release is stored as one second before now. ReleaseTime > Now is then
            ' false on the next load, and the box comes back unchecked.
            xform.ReleaseTime = Now
            xform.ReleaseTime = xform.ReleaseTime.AddSeconds(-1)
        End If

        xform.RecoThreshold = TBRecoThreshold.Text
        ' The barcode characters are stored as the selected combo indexes, which mirrors how
        ' LoadFormValues set them.
        m_xForm.BarcodeStartChar = Me.CBBarcodeStartChar.SelectedIndex
        m_xForm.BarcodeStopChar = Me.CBBarcodeStopChar.SelectedIndex
        xform.Descriptor = Me.CBDescriptor.Text
        xform.AllowSharedSessions = CBSharedSessions.Checked
        xform.AutoAnotoInk = CBAutoAnotoInk.SelectedIndex
        xform.PicklistExpired = CBPicklistExpired.SelectedIndex
        xform.HTTPS = CBHTTPS.SelectedIndex
        xform.AuthType = CBAuthType.SelectedIndex
        xform.AuthOnStart = CBAuthOnStart.Checked
        xform.AuthOnFinish = CBAuthOnFinish.Checked
        xform.AllowErase = CBAllowErase.Checked

        ' The datapath and business rule controls write their own edited lists into the form's
        ' collections.
        ucd.SaveDatapaths(xform.Datapaths)
        ucbr.SaveBusinessRules(xform.BusinessRules)

        SaveAnotoInfo(xform)

        ' The form's lexica are replaced wholesale by the working list, so lexica deleted in the
        ' dialog disappear from the form.
        xform.CustomLexica.Clear()
        For Each cl In m_aryCustomLexica
            xform.CustomLexica.Add(cl)
        Next

        ' The renames are applied in the order they were recorded. For example, renaming A to B
        ' and then B to C records [A, B, B, C], which applies A→B and then B→C.
        For i = 0 To m_aryLexiconNameChanges.Count - 1 Step 2
            strOldName = m_aryLexiconNameChanges(i)
            strNewName = m_aryLexiconNameChanges(i + 1)
            m_xForm.CustomLexiconNameChange(strOldName, strNewName)
        Next

        m_xForm.CustomPageSize = CBCustomSize.Checked
        ' The text is parsed as a double in ruler units and converted to twips. It is then rounded
        ' through a "0.000" string before becoming a Single. CDbl throws on text that is not a
        ' number.
        m_xForm.CustomWidth = CSng(m_FormView.ConvertToTwips(CDbl(TBCustomWidth.Text)).ToString("0.000"))
        m_xForm.CustomHeight = CSng(m_FormView.ConvertToTwips(CDbl(TBCustomHeight.Text)).ToString("0.000"))

        ' This is a reverse lookup: it finds the SystemVersion key whose mapped index equals the
        ' combo selection. If several keys mapped to one index, First would pick the earliest.
        If FormVersionPropertyVersionMapping.ContainsValue(CBSystemVersion.SelectedIndex) Then
            xform.SystemVersion = FormVersionPropertyVersionMapping.First(Function(pair) pair.Value = CBSystemVersion.SelectedIndex).Key
            ' Compiler options and the private bin path are written only for versions other than
            ' Version4_x, and only when the form has a script.
            If xform.SystemVersion <> MFForm.SystemVersions.Version4_x AndAlso m_xForm.Script IsNot Nothing Then
                m_xForm.Script.CompilerOptions = TBCompilerOptions.Text
                m_xForm.Script.PrivateBinPath = TBScriptAssemblyPath.Text
            End If
        End If

        ' The resolutions are rebuilt from the boxes in ascending order, whatever order the
        ' collection held before.
        xform.BGResolutions.Clear()
        If CBBGRes72.Checked Then xform.BGResolutions.Add(72)
        If CBBGRes96.Checked Then xform.BGResolutions.Add(96)
        If CBBGRes125.Checked Then xform.BGResolutions.Add(125)
        If CBBGRes150.Checked Then xform.BGResolutions.Add(150)
        If CBBGRes200.Checked Then xform.BGResolutions.Add(200)
        If CBBGRes300.Checked Then xform.BGResolutions.Add(300)
        If CBBGRes600.Checked Then xform.BGResolutions.Add(600)

        xform.PrecompileScript = Me.cbPrecompile.Checked
        xform.AlloweWebSVG = Me.cbWebSVG.Checked
        SaveFormLockProperties(xform)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' When the POD feature is off, the POD box is forced unchecked and disabled. SaveAnotoInfo
        ' then stores POD as False.
        If Not Globals.POD Then
            Me.cbPOD.Checked = False
            Me.cbPOD.Enabled = False
        End If

        ' The automation buttons are shown only when the registry value reads exactly "1". A
        ' missing value falls back to "" and hides them.
        If RegMgr.ReadStrValue("EnableFDTAutomation", "") = "1" Then
            BtnAddLicenseFile.Visible = True
            BtnGeneratePS.Visible = True
        Else
            BtnAddLicenseFile.Visible = False
            BtnGeneratePS.Visible = False
        End If
        ' The base OnLoad runs last, so Load event handlers already see these visibility and
        ' enable settings.
        MyBase.OnLoad(e)
    End Sub

#End Region

#Region "Release Date Processing"

    Private Sub CBRelease_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                        Handles CBRelease.CheckedChanged
        ' Checking the box enables the picker and raises a past date to now. Unchecking only
        ' disables the picker; its value is left alone.
        If Me.CBRelease.Checked Then
            Me.DTRelease.Enabled = True
            If Me.DTRelease.Value < Now Then
                Me.DTRelease.Value = Now
            End If
        Else
            Me.DTRelease.Enabled = False
        End If
    End Sub

#End Region

#Region "Anoto Cache Enable Control"

    Private Sub MFFormProp_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each time the dialog is activated, focus goes to the name box and feedback is turned off
        ' in the business rule control.
        Me.TBName.Focus()
        ucbr.AllowFeedback(False)
    End Sub

#End Region

#Region "Anoto Ink"

    Private Sub UpdateCacheControls()
        ' The cache group is usable only when at least one range exists. With none, the cache
        ' settings are cleared.
        If m_AnotoInfo.Count > 0 Then
            Me.GBAnotoCache.Enabled = True
        Else
            Me.GBAnotoCache.Enabled = False
            Me.CBCacheAnotoInk.Checked = False
            Me.TBCacheName.Text = ""
        End If
    End Sub

    Private Sub LoadAnotoInfo(ByRef xform As MFForm)
        ' The POD box is loaded from the form only when the feature is on. Otherwise OnLoad has
        ' already forced it off.
        If Globals.POD Then
            Me.cbPOD.Checked = xform.POD
        End If


        Dim newInfo As MFAnotoInfo = Nothing
        ' Each range is listed in the form's order. newInfo ends as the last range, and its cache
        ' settings and flush pattern fill the cache controls.
        For Each inf As MFAnotoInfo In xform.AnotoInfo
            Dim strAddStr As String = BuildRangeString(inf.BeginOct1, inf.BeginOct2, inf.BeginOct3, inf.BeginOct4, inf.EndOct4)
            Me.LBAnotoInfo.Items.Add(strAddStr)
            newInfo = inf
        Next

        If Not newInfo Is Nothing Then
            CBCacheAnotoInk.Checked = newInfo.UseCache
            TBCacheName.Text = newInfo.CacheName
            m_strFlushPattern = newInfo.FlushPattern
        End If

        ' The range editors stay disabled until a single range with pad data is selected in
        ' LBAnotoInfo_SelectedIndexChanged.
        Me.MEAnotoBeginOct4.Enabled = False
        Me.TBInstances.Enabled = False
        Me.CBNotebookMode.Enabled = False

        MEAnotoBeginOct4.SetMask("NNN")
        ' The instance count is limited to positive whole numbers.
        TBInstances.PositiveOnly = True
        TBInstances.IntegerOnly = True

        LoadFlushPattern()
        UpdateCacheControls()
    End Sub

    Private Sub SaveAnotoInfo(ByRef xform As MFForm)
        Dim i As Integer
        Dim p As MFFormPage

        ' When POD is off, EPSData is removed from every page.
        xform.POD = cbPOD.Checked

        If Not xform.POD Then
            For Each p In xform.Pages
                p.EPSData = Nothing
            Next
        End If

        ' The form's ranges are rebuilt from the working list in its current order.
        xform.AnotoInfo.Clear()
        For i = 0 To m_AnotoInfo.Count - 1
            Dim xInfo As MFAnotoInfo = m_AnotoInfo(i)
            ' The cache checkbox, cache name and flush pattern are stored on the first range only.
            If i = 0 Then
                xInfo.UseCache = Me.CBCacheAnotoInk.Checked
                xInfo.CacheName = Me.TBCacheName.Text
                xInfo.FlushPattern = m_strFlushPattern
            End If
            ' Save padfile data
            m_strPadData = xInfo.PadData
            'DR74500 read the range limits and only save those pages to file
            m_strPadData = xInfo.PadData

            ' MakePadFile trims the pad data to the range's begin and end octets. If it throws,
            ' the range is still saved, but with empty pad data.
            Try
                m_strPadData = MFAnotoInfo.MakePadFile(m_strPadData, xInfo.BeginOct1, xInfo.BeginOct2, xInfo.BeginOct3, xInfo.BeginOct4, xInfo.EndOct4)
                'write the limited file back to the PadData object
                xInfo.PadData = m_strPadData
            Catch ex As Exception
                m_strPadData = ""
                xInfo.PadData = ""
            End Try

            xform.AnotoInfo.Add(m_AnotoInfo(i))
        Next
    End Sub

    Private Sub CBNotebookMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBNotebookMode.CheckedChanged
        ' Notebook mode is stored on the selected range only, and only when a range is selected.
        If LBAnotoInfo.SelectedIndex > -1 Then
            Dim AnotoInfo As MFAnotoInfo = m_AnotoInfo(LBAnotoInfo.SelectedIndex)
            AnotoInfo.NotebookMode = CBNotebookMode.Checked
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the selected range after its begin octet changes. Empty text becomes 0. The begin
    ''' value is clamped so that pages × instances still fit below 256. For example, with 3 pages
    ''' and 2 instances the maximum begin is 256 − 6 = 250, and the end is 250 + 6 − 1 = 255.
    ''' </summary>
    Private Sub MEAnotoBeginOct4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs, ByVal strPrev As String, ByVal strNew As String) Handles MEAnotoBeginOct4.TextChanged
        Dim AnotoInfo As MFAnotoInfo = m_AnotoInfo(LBAnotoInfo.SelectedIndex)

        ' The instance count is read from its box first, because the clamp and the end octet both
        ' depend on it.
        AnotoInfo.Instances = TBInstances.Text

        If MEAnotoBeginOct4.Text = "" Then MEAnotoBeginOct4.Text = "0"

        If MEAnotoBeginOct4.Text > 256 - (m_xForm.PageCount * AnotoInfo.Instances) Then
            MEAnotoBeginOct4.Text = 256 - (m_xForm.PageCount * AnotoInfo.Instances)
        End If
        AnotoInfo.BeginOct4 = CInt(MEAnotoBeginOct4.Text)
        LBAnotoEndOct4.Text = MEAnotoBeginOct4.Text + (m_nNumPages * AnotoInfo.Instances) - 1
        AnotoInfo.EndOct4 = CInt(LBAnotoEndOct4.Text)

        UpdateNotebookMode()
        UpdateCurrentPatternRange()
    End Sub

    Private Sub TBInstances_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBInstances.TextChanged
        ' The handler is skipped while the code itself clears the box, and also when several
        ' ranges are selected.
        If Not m_bIgnoreInstancesChange Then

            If LBAnotoInfo.SelectedItems.Count > 1 Then
                Exit Sub
            End If

            Dim AnotoInfo As MFAnotoInfo = m_AnotoInfo(LBAnotoInfo.SelectedIndex)

            ' An empty or zero count becomes 1, so the end octet is at least the begin octet.
            If TBInstances.Text = "" Or TBInstances.Text = "0" Then
                TBInstances.Text = "1"
            End If

            ' When the ranges would pass 255, the instance count is cut to what fits. For example,
            ' with begin 250, 3 pages and 3 instances, 256 − 9 = 247 is below 250, so the count
            ' becomes (256 − 250) \ 3 = 2 and the end becomes 255.
            If MEAnotoBeginOct4.Text > (256 - (m_xForm.PageCount * TBInstances.Text)) Then
                TBInstances.Text = (256 - AnotoInfo.BeginOct4) \ m_xForm.PageCount
            End If
            AnotoInfo.Instances = TBInstances.Text
            LBAnotoEndOct4.Text = MEAnotoBeginOct4.Text + (m_nNumPages * AnotoInfo.Instances) - 1
            AnotoInfo.EndOct4 = CInt(LBAnotoEndOct4.Text)

            UpdateNotebookMode()
            UpdateCurrentPatternRange()
        End If
    End Sub

    Private Sub LBAnotoInfo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBAnotoInfo.SelectedIndexChanged
        Dim bMultiSelect As Boolean = False

        ' UpdateCurrentPatternRange sets this flag while it rewrites the selected item's text, so
        ' the editors are not reloaded from the same range.
        If m_bIgnoreLBAnotoChange Then Exit Sub

        If LBAnotoInfo.SelectedItems.Count > 1 Then
            bMultiSelect = True
        Else
            bMultiSelect = False
        End If

        If LBAnotoInfo.SelectedIndex > -1 Then

            ' With several ranges selected, every editor is disabled and blanked. TBInstances is
            ' cleared under m_bIgnoreInstancesChange so that its handler does not run against a
            ' range.
            If bMultiSelect Then
                Me.MEAnotoBeginOct4.Enabled = False
                Me.TBInstances.Enabled = False
                Me.CBNotebookMode.Enabled = False
                Me.BtnGeneratePS.Enabled = False


                Me.CBNotebookMode.Checked = False
                LBAnotoBeginOct1.Text = String.Empty
                LBAnotoBeginOct2.Text = String.Empty
                LBAnotoBeginOct3.Text = String.Empty
                MEAnotoBeginOct4.Text = String.Empty
                LBAnotoEndOct1.Text = String.Empty
                LBAnotoEndOct2.Text = String.Empty
                LBAnotoEndOct3.Text = String.Empty
                LBAnotoEndOct4.Text = String.Empty
                m_bIgnoreInstancesChange = True
                TBInstances.Text = String.Empty
                m_bIgnoreInstancesChange = False
            Else
                Me.MEAnotoBeginOct4.Enabled = True
                Me.TBInstances.Enabled = True
                Me.CBNotebookMode.Enabled = True

                Dim xInfo As MFAnotoInfo = m_AnotoInfo(LBAnotoInfo.SelectedIndex)

                ' A range without pad data has its range editors disabled.
                If xInfo.PadData = String.Empty Then
                    Me.MEAnotoBeginOct4.Enabled = False
                    Me.TBInstances.Enabled = False
                    Me.CBNotebookMode.Enabled = False
                End If
                LBAnotoBeginOct1.Text = xInfo.BeginOct1
                LBAnotoBeginOct2.Text = xInfo.BeginOct2
                LBAnotoBeginOct3.Text = xInfo.BeginOct3
                MEAnotoBeginOct4.Text = xInfo.BeginOct4
                LBAnotoEndOct1.Text = xInfo.EndOct1
                LBAnotoEndOct2.Text = xInfo.EndOct2
                LBAnotoEndOct3.Text = xInfo.EndOct3
                LBAnotoEndOct4.Text = xInfo.EndOct4
                TBInstances.Text = xInfo.Instances
                CBNotebookMode.Checked = xInfo.NotebookMode
                If xInfo.LicenseFile = "" Then
                    BtnGeneratePS.Enabled = False
                Else
                    BtnGeneratePS.Enabled = True
                End If

                ' On a locked form, the range's own delete and edit lock flags decide the
                ' enabling. This can also re-enable editors that were disabled above for missing
                ' pad data.
                If m_xForm.FormLock.IsLocked Then
                    BtnDelete.Enabled = Not xInfo.FormLock_LockDelete
                    Me.MEAnotoBeginOct4.Enabled = Not xInfo.FormLock_LockEdit
                    Me.TBInstances.Enabled = Not xInfo.FormLock_LockEdit
                    Me.CBNotebookMode.Enabled = Not xInfo.FormLock_LockEdit

                    Me.CBCacheAnotoInk.Enabled = Not xInfo.FormLock_LockEdit
                    Me.TBCacheName.Enabled = Not xInfo.FormLock_LockEdit
                    Me.CBFlushPattern.Enabled = Not xInfo.FormLock_LockEdit
                    Me.BtnGeneratePS.Enabled = Not xInfo.FormLock_LockEdit
                End If
            End If

            ' The flush choices, notebook mode and cache group are refreshed for both single and
            ' multiple selection.
            LoadFlushPattern()
            UpdateNotebookMode()
            UpdateCacheControls()
        Else
            ' With nothing selected, the editors and the PostScript button are disabled.
            BtnGeneratePS.Enabled = False
            Me.MEAnotoBeginOct4.Enabled = False
            Me.TBInstances.Enabled = False
            Me.CBNotebookMode.Enabled = False
        End If
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        If Me.LBAnotoInfo.SelectedIndex > -1 Then
            If LBAnotoInfo.SelectedItems.Count > 1 Then
                Dim MultiSelectIndexStack As New Stack
                ' SelectedIndices lists the indexes in ascending order, so popping them from the
                ' stack removes the highest index first and the remaining indexes stay valid. For
                ' example, selecting 1 and 3 removes 3 and then 1.
                For Each nIndex As Integer In LBAnotoInfo.SelectedIndices
                    MultiSelectIndexStack.Push(nIndex)
                Next

                While MultiSelectIndexStack.Count > 0
                    Dim nIndex As Integer = MultiSelectIndexStack.Pop
                    m_AnotoInfo.RemoveAt(nIndex)
                    LBAnotoInfo.Items.RemoveAt(nIndex)
                End While
            Else
                ' The working list entry is removed while the list item still exists, so
                ' SelectedIndex refers to the same range in both removals.
                m_AnotoInfo.RemoveAt(LBAnotoInfo.SelectedIndex)
                LBAnotoInfo.Items.RemoveAt(LBAnotoInfo.SelectedIndex)
            End If


            LBAnotoBeginOct1.Text = ""
            LBAnotoBeginOct2.Text = ""
            LBAnotoBeginOct3.Text = ""
            MEAnotoBeginOct4.Text = ""
            LBAnotoEndOct1.Text = ""
            LBAnotoEndOct2.Text = ""
            LBAnotoEndOct3.Text = ""
            LBAnotoEndOct4.Text = ""
            ' The instances box is cleared under the ignore flag so that its handler does not look
            ' up a range that is gone.
            m_bIgnoreInstancesChange = True
            TBInstances.Text = ""
            m_bIgnoreInstancesChange = False
            CBNotebookMode.Checked = False
        End If

        LoadFlushPattern()
        UpdateNotebookMode()
        UpdateCacheControls()
    End Sub

    Private Sub BtnAddPadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddPadFile.Click
        Dim strAddStr As String

        Dim Dlg As New OpenFileDialog
        Dlg.RestoreDirectory = True
        ' The initial folder comes from the registry's "OpenPad" directory when one is stored.
        Dlg.Filter = Globals.rm.GetString("FileDlgFilter_pad")

        Dim strDefaultPath As String = RegMgr.ReadDir("OpenPad")
        If strDefaultPath <> "" Then
            Dlg.InitialDirectory = strDefaultPath
        End If

        If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim importedAnotoInfo As New MFAnotoInfo

            Dim strErrMsg As String = "" 'default everything to OK
            ' On a failed import, the message is shown and the handler returns before any refresh.
            ' Nothing is added to either list.
            If Not AnotoFDT.ImportPADFile(Dlg.FileName, m_xForm.PageCount, importedAnotoInfo, strErrMsg) Then
                Globals.MFDMsgBox(strErrMsg, MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' The imported range is appended to the working list and to the list box together,
            ' keeping them index-aligned.
            m_AnotoInfo.Add(importedAnotoInfo)
            strAddStr = BuildRangeString(importedAnotoInfo.BeginOct1, importedAnotoInfo.BeginOct2, importedAnotoInfo.BeginOct3, importedAnotoInfo.BeginOct4, importedAnotoInfo.EndOct4)
            Me.LBAnotoInfo.Items.Add(strAddStr)
        End If
        LoadFlushPattern()
        UpdateNotebookMode()
        UpdateCacheControls()
    End Sub

    Private Sub btnAddOALFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddOALFile.Click
        Dim strAddStr As String

        Dim Dlg As New OpenFileDialog
        Dlg.RestoreDirectory = True
        Dlg.Filter = Globals.rm.GetString("FileDlgFilter_oal")

        Dim strDefaultPath As String = RegMgr.ReadDir("OpenPad")
        If strDefaultPath <> "" Then
            Dlg.InitialDirectory = strDefaultPath
        End If

        If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim importedAnotoInfo As New List(Of MFAnotoInfo)
            Dim strErrMsg As String = ""
            ' An OAL import may produce several ranges. Each one is appended to both lists in the
            ' order ImportOALFile returned them.
            If Not AnotoFDT.ImportOALFile(Dlg.FileName, m_xForm.PageCount, importedAnotoInfo, strErrMsg) Then
                Globals.MFDMsgBox(strErrMsg, MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            For Each ai As MFAnotoInfo In importedAnotoInfo
                m_AnotoInfo.Add(ai)
                strAddStr = BuildRangeString(ai.BeginOct1, ai.BeginOct2, ai.BeginOct3, ai.BeginOct4, ai.EndOct4)
                Me.LBAnotoInfo.Items.Add(strAddStr)
            Next
        End If
        LoadFlushPattern()
        UpdateNotebookMode()
        UpdateCacheControls()
    End Sub

    Private Function BuildRangeString(ByVal bo1 As Integer, ByVal bo2 As Integer, ByVal bo3 As Integer, ByVal bo4 As Integer, ByVal eo4 As Integer) As String
        Dim strRangeString As String =
            bo1 & "." & bo2 & "." & bo3 & "." & bo4

        If eo4 > bo4 Then
            strRangeString &= "-" & eo4
        End If

        Return strRangeString
    End Function

    Private Sub UpdateCurrentPatternRange()
        Dim strRangeString As String
        ' The range text is read back from the editor controls, so they must hold whole numbers
        ' when this runs.
        strRangeString = BuildRangeString(CInt(LBAnotoBeginOct1.Text),
                                          CInt(LBAnotoBeginOct2.Text),
                                          CInt(LBAnotoBeginOct3.Text),
                                          CInt(MEAnotoBeginOct4.Text),
                                          CInt(LBAnotoEndOct4.Text))

        ' The flag guards the selection handler while the selected item's text is replaced.
        m_bIgnoreLBAnotoChange = True
        LBAnotoInfo.BeginUpdate()
        LBAnotoInfo.Items.Item(LBAnotoInfo.SelectedIndex) = strRangeString
        LBAnotoInfo.EndUpdate()
        m_bIgnoreLBAnotoChange = False

        LoadFlushPattern()
    End Sub

    Private Sub UpdateNotebookMode()
        If LBAnotoInfo.SelectedIndex > -1 Then
            ' Notebook mode is forced on and locked when there is more than one range, or a single
            ' range with more than one instance. A single range with one instance leaves the
            ' choice to the user.
            If m_AnotoInfo.Count > 1 Then
                CBNotebookMode.Checked = True
                CBNotebookMode.Enabled = False
            ElseIf m_AnotoInfo.Count = 1 Then
                Dim ainfo As MFAnotoInfo = m_AnotoInfo(0)
                If ainfo.Instances > 1 Then
                    CBNotebookMode.Checked = True
                    CBNotebookMode.Enabled = False
                Else
                    CBNotebookMode.Enabled = True
                End If
            ElseIf m_AnotoInfo.Count = 0 Then
                CBNotebookMode.Checked = False
                CBNotebookMode.Enabled = False
            End If
        Else
            ' With no selection, notebook mode is cleared and disabled.
            CBNotebookMode.Checked = False
            CBNotebookMode.Enabled = False
        End If
    End Sub

    Private Sub CBCacheAnotoInk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles CBCacheAnotoInk.CheckedChanged
        ' The cache name and flush pattern are editable only while caching is on.
        TBCacheName.Enabled = CBCacheAnotoInk.Checked
        CBFlushPattern.Enabled = CBCacheAnotoInk.Checked
    End Sub

    Private Sub LoadFlushPattern()
        Dim strMaxPattern As String
        Dim nEndOct4 As Integer

        CBFlushPattern.BeginUpdate()
        CBFlushPattern.Items.Clear()

        CBFlushPattern.Items.Add(rm.GetString("None"))
        For Each ai As MFAnotoInfo In m_AnotoInfo
            If ai.EndOct4 < 255 Then
                strMaxPattern =
                    ai.EndOct1 & "." & ai.EndOct2 & "." & ai.EndOct3 & "."
                nEndOct4 = ai.EndOct4 + 1
                strMaxPattern = strMaxPattern & nEndOct4.ToString
                CBFlushPattern.Items.Add(strMaxPattern)
            End If
        Next

        ' A saved pattern is reselected when it is still offered. Otherwise the combo shows "None"
        ' and the saved pattern is cleared.
        If m_strFlushPattern <> "" Then
            If CBFlushPattern.Items.Contains(m_strFlushPattern) Then
                CBFlushPattern.SelectedItem = m_strFlushPattern
            Else
                CBFlushPattern.Text = rm.GetString("None")
                m_strFlushPattern = ""
            End If
        Else
            CBFlushPattern.Text = rm.GetString("None")
        End If

        CBFlushPattern.EndUpdate()
    End Sub

    Private Sub CBFlushPattern_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles CBFlushPattern.SelectedIndexChanged
        ' Choosing "None" stores an empty pattern. Any other item is stored as its text.
        If CBFlushPattern.SelectedItem = rm.GetString("None") Then
            m_strFlushPattern = ""
        Else
            m_strFlushPattern = CBFlushPattern.SelectedItem
        End If
    End Sub

#End Region

#Region "Custom Lexica"

    Private Sub LoadLexica(ByRef xform As MFForm)
        Dim cl As MFCustomLexicon

        'make a copy of the list for processing
        For Each cl In xform.CustomLexica
            m_aryCustomLexica.Add(cl)
        Next

        'Build a list of used lexicon names
        Dim objPage As MFFormPage
        Dim objControl As MFFormControl

        ' Collects the custom lexicon names used by freeform and CTextGroup fields that are set to
        ' the Custom lexicon. Each name is added once with the value 1; only the keys are used
        ' here.
        For Each objPage In m_xForm.Pages
            For Each objControl In objPage.ControlList
                If objControl.ShapeType = MFForm.ShapeType.Freeform Then
                    If CType(objControl, MFFreeform).Lexicon = MFCTextGroup.CTextFieldLexicon.Custom Then
                        If Not _xUsedLex.Contains(CType(objControl, MFFreeform).CustomLexicon) Then
                            _xUsedLex.Add(CType(objControl, MFFreeform).CustomLexicon, 1)
                        End If
                    End If
                ElseIf objControl.ShapeType = MFForm.ShapeType.CTextGroup Then
                    If CType(objControl, MFCTextGroup).Lexicon = MFCTextGroup.CTextFieldLexicon.Custom Then
                        If Not _xUsedLex.Contains(CType(objControl, MFCTextGroup).CustomLexicon) Then
                            _xUsedLex.Add(CType(objControl, MFCTextGroup).CustomLexicon, 1)
                        End If
                    End If
                End If
            Next
        Next

        LoadLexicaList()
    End Sub

    ''' <summary>
    ''' The list box is rebuilt in working-list order, so its index matches the m_aryCustomLexica
    ''' index.
    ''' </summary>
    Private Sub LoadLexicaList()
        Dim cl As MFCustomLexicon

        LBLexica.BeginUpdate()
        LBLexica.Items.Clear()
        For Each cl In m_aryCustomLexica
            LBLexica.Items.Add(cl.Name)
        Next
        LBLexica.EndUpdate()
    End Sub

    Private Sub LoadSelectedLexicon()
        Dim cl As MFCustomLexicon

        ' This relies on that alignment: the list index picks the lexicon and is recorded in
        ' m_nSelectedLexicon.
        m_nSelectedLexicon = LBLexica.SelectedIndex
        cl = m_aryCustomLexica.Item(m_nSelectedLexicon)
        TBLexiconName.Visible = True
        LBLexiconName.Visible = True
        TBLexiconName.Text = cl.Name

        TBLexicon.Visible = True
        LBLexicon.Visible = True
        TBLexicon.Text = cl.Wordlist

        CBLexiconType.Visible = True
        LBLexiconType.Visible = True
        ' The type combo index is the lexicon's LexType cast to Integer.
        CBLexiconType.SelectedIndex = CInt(cl.LexType)
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure. The name is required, and a missing type
    ''' fails without a message. An empty text shows the wordlist message for type 0 and the regex
    ''' message for type 1; other types fail silently.
    ''' </summary>
    Private Function ValidateLexicon() As Boolean
        If TBLexiconName.Text = "" Then
            Globals.MFDMsgBox(rm.GetString("ValErr_NameRequired"), MsgBoxStyle.Exclamation)
            Return False
        ElseIf CBLexiconType.SelectedIndex = -1 Then
            Return False
        ElseIf TBLexicon.Text = "" Then
            If CBLexiconType.SelectedIndex = 0 Then
                Globals.MFDMsgBox(rm.GetString("ValErr_LexiconWordlistRequired"), MsgBoxStyle.Exclamation)
            ElseIf CBLexiconType.SelectedIndex = 1 Then
                Globals.MFDMsgBox(rm.GetString("ValErr_LexiconRegexRequired"), MsgBoxStyle.Exclamation)
            End If

            Return False
        Else
            Return True
        End If
    End Function

#End Region

End Class
