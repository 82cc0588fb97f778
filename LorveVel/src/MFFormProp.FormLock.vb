' Edits the form's custom lexica, adjusts options by system version and license level, shows
' per-tab help, and drives the form-lock tab. Lexicon selection changes go through SaveLexicon,
' which commits the edit boxes to the lexicon at m_nSelectedLexicon before another one loads.
' m_bIgnoreLexChange makes the next LBLexica selection event skip that save, so code can change
' the selection itself without saving again. Form-lock checkboxes write straight into
' m_xForm.FormLock and then refresh which property controls are enabled;
' bSkipFormLockFormPropertiesCheck suppresses those handlers. The lock checkboxes stay disabled
' until the password is confirmed.
Imports System
Imports System.Text
Imports TalroVel.MiForms
Imports MiFormsComponent

Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class MFFormProp
    Inherits System.Windows.Forms.Form

#Region "Lexicon Code"

    ''' <summary>
    ''' Commits the name, word list and type boxes to the lexicon at m_nSelectedLexicon and then
    ''' selects nNewSel, or the same index again when nNewSel is -1. Returns False without changing
    ''' the lexicon if the name is taken or ValidateLexicon fails; the caller then restores the old
    ''' selection.
    ''' </summary>
    Private Function SaveLexicon(ByVal nNewSel As Integer) As Boolean
        ' With no lexicon selected there is nothing to save, so any selection change is allowed.
        If m_nSelectedLexicon = -1 Then Return True
        Dim lex As MFCustomLexicon = m_aryCustomLexica(m_nSelectedLexicon)

        ' The lexicon being edited is compared by reference, so it may keep its own name; only
        ' another lexicon with the same name blocks the save.
        For Each lexcompare As MFCustomLexicon In m_aryCustomLexica
            If lex IsNot lexcompare AndAlso lexcompare.Name = TBLexiconName.Text Then
                MFDMsgBox(String.Format(rm.GetString("ValErr_SameLexName"), TBLexiconName.Text), MsgBoxStyle.Exclamation)
                Return False
            End If
        Next

        ' Validation runs only after the name check, so a duplicate name is reported before
        ' content errors.
        If Not ValidateLexicon() Then Return False

        If lex.Name <> TBLexiconName.Text Then
            ' When the old name is recorded as in use, the key is renamed so the delete guard
            ' still finds it. The stored value is reset to 1 rather than carried over.
            If _xUsedLex.Contains(lex.Name) Then
                _xUsedLex.Remove(lex.Name)
                _xUsedLex.Add(TBLexiconName.Text, 1)
            End If

            ' Renames are recorded in pairs, old name then new name, so entries at even positions
            ' are old names and the next entry is the replacement.
            m_aryLexiconNameChanges.Add(lex.Name)
            m_aryLexiconNameChanges.Add(TBLexiconName.Text)
        End If

        lex.Name = TBLexiconName.Text
        lex.Wordlist = TBLexicon.Text.Trim
        lex.LexType = CBLexiconType.SelectedIndex
        ' Rebuilds the list box so the new name shows up before the selection is set again.
        LoadLexicaList()
        ' Makes the selection change below skip LBLexica_SelectedIndexChanged's save, which would
        ' otherwise call this method again.
        m_bIgnoreLexChange = True
        If nNewSel > -1 Then
            LBLexica.SelectedIndex = nNewSel
        Else
            LBLexica.SelectedIndex = m_nSelectedLexicon
        End If
        Return True
    End Function

    Private Sub BtnAddLexicon_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles BtnAddLexicon.Click
        Dim lex As New MFCustomLexicon
        ' Names the new lexicon from the count, e.g. with 2 existing it gets the localized prefix
        ' plus " 3". After a deletion this can repeat an existing name; SaveLexicon rejects that
        ' on the next save.
        lex.Name = rm.GetString("New_Lexicon") + " " + (m_aryCustomLexica.Count + 1).ToString
        m_aryCustomLexica.Add(lex)
        LBLexica.Items.Add(lex.Name)
        ' Changing the selection raises LBLexica_SelectedIndexChanged, which saves the previously
        ' selected lexicon before this one is loaded.
        LBLexica.SelectedIndex = LBLexica.Items.Count - 1
        LoadSelectedLexicon()
    End Sub

    ''' <summary>
    ''' A set m_bIgnoreLexChange is used up by exactly one event. Otherwise the current lexicon is
    ''' saved toward the new index. If that fails, the old index is restored with the flag set so
    ''' the restore does not try to save again.
    ''' </summary>
    Private Sub LBLexica_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LBLexica.SelectedIndexChanged
        If m_bIgnoreLexChange Then
            m_bIgnoreLexChange = False
        Else
            If Not SaveLexicon(LBLexica.SelectedIndex) Then
                m_bIgnoreLexChange = True
                LBLexica.SelectedIndex = m_nSelectedLexicon
            Else
                LoadSelectedLexicon()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width and height can only be typed while a custom size is checked.
    ''' </summary>
    Private Sub CBCustomSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBCustomSize.CheckedChanged
        TBCustomWidth.Enabled = CBCustomSize.Checked
        TBCustomHeight.Enabled = CBCustomSize.Checked
    End Sub

    Private Sub CBSystemVersion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBSystemVersion.SelectedIndexChanged
        AdjustForSystemVersion()
    End Sub

    Private Sub AdjustForSystemVersion()
        ' Business rules belong to 4.x forms; the script options that SaveFormValues writes to the
        ' later versions only.
        Dim b4x As Boolean = CBSystemVersion.SelectedIndex = FormVersionPropertyVersionMapping(MFForm.SystemVersions.Version4_x)
        ' Script options need a non-4.x version, a license above DesignerOnly, and no lock on the
        ' Advanced tab. For example, a later-version form that is locked with the Advanced tab
        ' locked keeps them disabled.
        Dim bScript As Boolean = Not b4x AndAlso FeatureLevel <> LicenseLevel.DesignerOnly AndAlso Not (m_xForm.FormLock.IsLocked AndAlso m_xForm.FormLock.FormAdvancedTabLocked)
        ucbr.Enabled = b4x
        lblCompilerOptions.Enabled = bScript
        TBCompilerOptions.Enabled = bScript
        lblScriptAssembliesPath.Enabled = bScript
        TBScriptAssemblyPath.Enabled = bScript
    End Sub


    ''' <summary>
    ''' Deletion is refused while the lexicon's name is in _xUsedLex; SaveLexicon keeps that name
    ''' current across renames.
    ''' </summary>
    Private Sub BtnDelLexicon_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles BtnDelLexicon.Click
        If LBLexica.SelectedIndex > -1 Then
            Dim nIdx As Integer = LBLexica.SelectedIndex
            Dim lex As MFCustomLexicon = m_aryCustomLexica(nIdx)
            If _xUsedLex.Contains(lex.Name) Then
                MFDMsgBox(rm.GetString("Err_LexiconInUse"), MsgBoxStyle.Exclamation)
            Else
                ' The flag is set before clearing the selection so the handler does not save the
                ' lexicon being removed. Resetting m_nSelectedLexicon to -1 makes a later
                ' SaveLexicon return True straight away.
                m_bIgnoreLexChange = True
                LBLexica.SelectedIndex = -1
                m_nSelectedLexicon = -1
                ' The lexicon list and the list box items are removed at the same index so they
                ' stay aligned position for position.
                m_aryCustomLexica.RemoveAt(nIdx)
                LBLexica.Items.RemoveAt(nIdx)
                ' With nothing selected, the editor fields are hidden until another lexicon is
                ' chosen.
                TBLexiconName.Visible = False
                LBLexiconName.Visible = False
                TBLexicon.Visible = False
                LBLexicon.Visible = False
                CBLexiconType.Visible = False
                LBLexiconType.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the help topic from the tab currently shown; any tab not listed gets the general
    ''' topic.
    ''' </summary>
    Private Sub MFFormProp_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        'determine which tab is being viewed:
        If TabControl1.SelectedTab Is TPGeneral Then
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fp_general.htm")
        ElseIf TabControl1.SelectedTab Is TPDatapath Then
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm")
        ElseIf TabControl1.SelectedTab Is TPAnoto Then
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fp_anoto.htm")
        ElseIf TabControl1.SelectedTab Is TPSessions Then
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fp_sessions.htm")
        ElseIf TabControl1.SelectedTab Is TPSecurity Then
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fp_security.htm")
        ElseIf TabControl1.SelectedTab Is TPAttachments Then
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fp_attachments.htm")
        ElseIf TabControl1.SelectedTab Is TPLexica Then
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fp_customlexica.htm")
        ElseIf TabControl1.SelectedTab Is TPAdvanced Then
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fp_advanced.htm")
        Else
            Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, "fp_general.htm")
        End If
    End Sub

#End Region

    Private Sub MFFormProp_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Checking print-on-demand needs an EPS printer name in the registry. If none is stored, the
    ''' user picks one in EPSSelectorFrm. Cancelling unchecks the box, which raises this event again
    ''' and runs the Else branch.
    ''' </summary>
    Private Sub cbPOD_CheckedChanged(sender As Object, e As EventArgs) Handles cbPOD.CheckedChanged
        If cbPOD.Checked Then
            Dim xPrinter As String = regMgr.ReadStrValue("EPSPrinter", "")

            ' When a printer name is already stored, checking the box changes nothing else here.
            If xPrinter = "" Then
                Dim xpFrm As New EPSSelectorFrm
                If xpFrm.ShowDialog = DialogResult.OK Then
                    regMgr.WriteStrValue("EPSPrinter", xpFrm.m_strPrinterName, "")
                Else
                    cbPOD.Checked = False
                    Exit Sub
                End If
            End If

        Else
            ' Unchecking re-enables the pattern file buttons and the Anoto info list.
            BtnAddPadFile.Enabled = True
            BtnAddLicenseFile.Enabled = True
            BtnDelete.Enabled = True
            LBAnotoInfo.Enabled = True
        End If
    End Sub

    Private Sub MFFormProp_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LBSystemVersion.Text = rm.GetBrandedString("ProductFamily") + " Version"
        ' Feature trimming runs on load, after the designer has built every tab, so tabs can be
        ' removed by reference.
        DisableFeatures()
        HandleAppRebrand()
    End Sub

    Private Sub HandleAppRebrand()


    End Sub

    ''' <summary>
    ''' Only DesignerOnly trims the UI; every other license level leaves all tabs and controls as
    ''' built. AdjustForSystemVersion also checks DesignerOnly, so the script fields stay disabled
    ''' when the version changes.
    ''' </summary>
    Private Sub DisableFeatures()
        Select Case FeatureLevel

            Case LicenseLevel.DesignerOnly
                ' Removing a TabPage hides it completely. Later loops over TabControl1.TabPages,
                ' as in UpdateFormLockFormProperties, no longer see it.
                TabControl1.TabPages.Remove(TPAnoto)
                TabControl1.TabPages.Remove(TPSecurity)
                TabControl1.TabPages.Remove(TPSessions)
                TabControl1.TabPages.Remove(TPLexica)

                lblAutoAnotoInk.Enabled = False
                CBAutoAnotoInk.Enabled = False
                lblPicklistExpired.Enabled = False
                CBPicklistExpired.Enabled = False
                lblRelease.Enabled = False
                CBRelease.Enabled = False
                DTRelease.Enabled = False
                lblScriptAssembliesPath.Enabled = False
                TBScriptAssemblyPath.Enabled = False
                lblCompilerOptions.Enabled = False
                TBCompilerOptions.Enabled = False
                cbPrecompile.Enabled = False

                ' Disable form lock:
                TabControl1.TabPages.Remove(tpFormLock)
                TabControl1.TabPages.Remove(tpSubforms)
                tbFormLock.Enabled = False
                pbFormLock.Enabled = False

        End Select
    End Sub

    ''' <summary>
    ''' Copies the lock checkbox states into the form's FormLock, one flag per checkbox listed here.
    ''' </summary>
    Private Sub SaveFormLockProperties(ByRef xform As MFForm)
        xform.FormLock.IsLocked = cbLockForm.Checked

        xform.FormLock.FormIDLocked = cbLockFormID.Checked
        xform.FormLock.FormNameLocked = cbLockFormName.Checked
        xform.FormLock.FormDescriptionLocked = cbLockFormDescription.Checked
        xform.FormLock.FormDescriptorLocked = cbLockFormDescriptor.Checked
        xform.FormLock.FormRevisionLocked = cbLockFormRevision.Checked
        xform.FormLock.FormCustomPageSizeLocked = cbLockCustomPageSize.Checked
        xform.FormLock.FormBGImageResolutionsLocked = cbLockBGImageResolutions.Checked
        xform.FormLock.FormAddDatapathLocked = cbLockAddDatapath.Checked
        xform.FormLock.FormAddPADFileLocked = cbLockAddPADFile.Checked
        xform.FormLock.FormPODFunctionalityLocked = cbLockPrintOnDemandFunctionality.Checked
        xform.FormLock.FormSubFormsTabLocked = cbLockSubFormsTab.Checked
        xform.FormLock.FormSessionsTabLocked = cbLockSessionsTab.Checked
        xform.FormLock.FormSecurityTabLocked = cbLockSecurityTab.Checked
        xform.FormLock.FormAttachmentsTabLocked = cbLockAttachmentsTab.Checked
        xform.FormLock.FormAdvancedTabLocked = cbLockAdvancedTab.Checked
        xform.FormLock.FormLexicaTabLocked = cbLockLexicaTab.Checked

        xform.FormLock.PageAddNewLocked = cbLockAddNewPage.Checked
        xform.FormLock.PageEditCurrentLocked = cbLockEditCurrentPages.Checked
        xform.FormLock.PageDeleteCurrentLocked = cbLockDeleteCurrentPages.Checked
        xform.FormLock.PageOrderLocked = cbLockCurrentPageOrder.Checked

        xform.FormLock.FieldAddNewFieldsLocked = cbLockAddNewFields.Checked
        xform.FormLock.FieldMoveCurrentFieldsLocked = cbLockMoveCurrentFields.Checked
        xform.FormLock.FieldEditCurrentFieldsLocked = cbLockEditCurrentFields.Checked
        xform.FormLock.FieldDeleteCurrentFieldsLocked = cbLockDeleteCurrentFields.Checked
        xform.FormLock.FieldTabOrderCurrentFieldsLocked = cbLockCurrentTabOrder.Checked

        xform.FormLock.ScriptingModifyLocked = cbLockScriptingModify.Checked
        xform.FormLock.ValidationModifyLocked = cbLockValidationModify.Checked
    End Sub

    ''' <summary>
    ''' Enables or disables form property controls from the current FormLock flags. When locked,
    ''' each control is enabled unless its own flag is set. When unlocked, the listed controls are
    ''' all re-enabled.
    ''' </summary>
    Private Sub UpdateFormLockFormProperties()
        If m_xForm.FormLock.IsLocked Then
            TBName.Enabled = Not m_xForm.FormLock.FormNameLocked
            MEFormID.Enabled = Not m_xForm.FormLock.FormIDLocked
            TBDescription.Enabled = Not m_xForm.FormLock.FormDescriptionLocked
            CBDescriptor.Enabled = Not m_xForm.FormLock.FormDescriptorLocked
            TBVersion.Enabled = Not m_xForm.FormLock.FormRevisionLocked
            CBCustomSize.Enabled = Not m_xForm.FormLock.FormCustomPageSizeLocked
            TBCustomHeight.Enabled = Not m_xForm.FormLock.FormCustomPageSizeLocked
            TBCustomWidth.Enabled = Not m_xForm.FormLock.FormCustomPageSizeLocked
            CBBGRes72.Enabled = Not m_xForm.FormLock.FormBGImageResolutionsLocked
            CBBGRes96.Enabled = Not m_xForm.FormLock.FormBGImageResolutionsLocked
            CBBGRes125.Enabled = Not m_xForm.FormLock.FormBGImageResolutionsLocked
            CBBGRes150.Enabled = Not m_xForm.FormLock.FormBGImageResolutionsLocked
            CBBGRes200.Enabled = Not m_xForm.FormLock.FormBGImageResolutionsLocked
            CBBGRes300.Enabled = Not m_xForm.FormLock.FormBGImageResolutionsLocked
            CBBGRes600.Enabled = Not m_xForm.FormLock.FormBGImageResolutionsLocked
            ucd.BtnDPAddNew.Enabled = Not m_xForm.FormLock.FormAddDatapathLocked
            ' The datapath and Anoto selections are cleared whenever the form is locked.
            ucd.LBDatapaths.SelectedIndex = -1
            BtnAddPadFile.Enabled = Not m_xForm.FormLock.FormAddPADFileLocked
            cbPOD.Enabled = Not m_xForm.FormLock.FormPODFunctionalityLocked
            LBAnotoInfo.SelectedIndex = -1

            ' Tabs are matched by their exact Text caption ("Sub-Forms", "Sessions" and so on). A
            ' tab whose caption differs is left as it is, and every direct child control of a
            ' matched tab follows that tab's flag.
            For Each tab As TabPage In TabControl1.TabPages
                If tab.Text = "Sub-Forms" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = (Not m_xForm.FormLock.FormSubFormsTabLocked)
                    Next
                ElseIf tab.Text = "Sessions" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = Not m_xForm.FormLock.FormSessionsTabLocked
                    Next
                ElseIf tab.Text = "Security" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = Not m_xForm.FormLock.FormSecurityTabLocked
                    Next
                ElseIf tab.Text = "Attachments" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = Not m_xForm.FormLock.FormAttachmentsTabLocked
                    Next
                ElseIf tab.Text = "Lexica" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = Not m_xForm.FormLock.FormLexicaTabLocked
                    Next
                ElseIf tab.Text = "Advanced" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = Not m_xForm.FormLock.FormAdvancedTabLocked
                    Next
                End If
            Next
        Else
            ' This branch does not touch TBCustomWidth, TBCustomHeight or cbPOD, so they keep
            ' whatever state they already had.
            TBName.Enabled = True
            MEFormID.Enabled = True
            TBDescription.Enabled = True
            CBDescriptor.Enabled = True
            TBVersion.Enabled = True
            CBCustomSize.Enabled = True
            CBBGRes72.Enabled = True
            CBBGRes96.Enabled = True
            CBBGRes125.Enabled = True
            CBBGRes150.Enabled = True
            CBBGRes200.Enabled = True
            CBBGRes300.Enabled = True
            CBBGRes600.Enabled = True
            ucd.BtnDPAddNew.Enabled = True
            BtnAddPadFile.Enabled = True
            For Each tab As TabPage In TabControl1.TabPages
                If tab.Text = "Sub-Forms" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = True
                    Next
                ElseIf tab.Text = "Sessions" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = True
                    Next
                ElseIf tab.Text = "Security" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = True
                    Next
                ElseIf tab.Text = "Attachments" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = True
                    Next
                ElseIf tab.Text = "Lexica" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = True
                    Next
                ElseIf tab.Text = "Advanced" Then
                    For Each ctrl As Control In tab.Controls
                        ctrl.Enabled = True
                    Next
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' Image index 1 marks a locked form and index 0 an unlocked one; the status text says the
    ''' same.
    ''' </summary>
    Private Sub UpdateFormLockStatus()
        If m_xForm.FormLock.IsLocked Then
            pbFormLock.Image = ImageList1.Images(1)
            tbFormLock.Text = "This form is currently locked."
        Else
            pbFormLock.Image = ImageList1.Images(0)
            tbFormLock.Text = "This form is currently unlocked."
        End If
    End Sub

    ''' <summary>
    ''' Locks or unlocks the whole form. IsLocked is stored first, then every page's items and every
    ''' control on each page are passed to the view's lock routines, indexed by page number.
    ''' </summary>
    Private Sub cbLockForm_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbLockForm.CheckedChanged
        If bSkipFormLockFormPropertiesCheck Then Exit Sub
        ' Enable or disable the entire form
        m_xForm.FormLock.IsLocked = cbLockForm.Checked

        ' This can take a while, so disable rendering while we perform the lock/unlock of items
        Try
            ' Rendering is turned off around the per-item loop and back on afterwards;
            ' Invalidate(True) then repaints the control and its children once.
            m_FormView.PDCtl.EnableRendering = False
            For i As Integer = 0 To m_xForm.PageCount - 1
                Dim xPage As MFFormPage = m_xForm.Pages(i)
                m_FormView.FormLock_LockPageItems(i)
                For Each cntrl As MFFormControl In xPage.ControlList
                    m_FormView.FormLock_LockShapeItem(i, cntrl)
                Next
            Next
            m_FormView.PDCtl.EnableRendering = True
            m_FormView.PDCtl.Invalidate(True)
            ' Status and property controls are refreshed only after all items are processed. An
            ' exception skips them and shows its message, but IsLocked has already been changed.
            UpdateFormLockStatus()
            UpdateFormLockFormProperties()
        Catch ex As Exception
            MFDMsgBox("Error: " & ex.Message, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    ''' <summary>
    ''' The entered text must equal the stored password exactly to enable the lock checkboxes; a
    ''' mismatch disables them. The box is cleared either way.
    ''' </summary>
    Private Sub btnConfirmPassword_Click(sender As System.Object, e As System.EventArgs) Handles btnConfirmPassword.Click
        If tbPassword.Text = m_xForm.FormLock.Password Then
            EnableFormLockTabControls(True)
        Else
            EnableFormLockTabControls(False)
        End If

        tbPassword.Text = String.Empty
    End Sub

    ''' <summary>
    ''' The dialog starts from the current password and its result is stored only on OK.
    ''' </summary>
    Private Sub btnEditPassword_Click(sender As System.Object, e As System.EventArgs) Handles btnEditPassword.Click
        Dim xDlg As New FormLockEditPasswordDlg

        xDlg.CurrentPassword = m_xForm.FormLock.Password
        If xDlg.ShowDialog = DialogResult.OK Then
            m_xForm.FormLock.Password = xDlg.CurrentPassword

            ' A non-empty new password locks the checkboxes until it is confirmed. An empty one
            ' leaves them as they are, and an empty password box then matches on confirm.
            If m_xForm.FormLock.Password <> String.Empty Then
                ' Clear any password entered for settings changed at this point:
                tbPassword.Text = String.Empty

                ' Disable all form lock tab options until the password has been reauthenticated:
                EnableFormLockTabControls(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies one enabled state to every lock checkbox on the tab, including some whose flags
    ''' SaveFormLockProperties does not copy.
    ''' </summary>
    Private Sub EnableFormLockTabControls(ByVal bEnable As Boolean)
        UpdateCheckboxState(cbLockForm, bEnable)

        UpdateCheckboxState(cbLockFormID, bEnable)
        UpdateCheckboxState(cbLockFormName, bEnable)
        UpdateCheckboxState(cbLockFormDescription, bEnable)
        UpdateCheckboxState(cbLockFormDescriptor, bEnable)
        UpdateCheckboxState(cbLockFormRevision, bEnable)
        UpdateCheckboxState(cbLockCustomPageSize, bEnable)
        UpdateCheckboxState(cbLockBGImageResolutions, bEnable)
        UpdateCheckboxState(cbLockAddDatapath, bEnable)
        UpdateCheckboxState(cbLockEditCurrentDatapaths, bEnable)
        UpdateCheckboxState(cbLockRemoveDatapath, bEnable)
        UpdateCheckboxState(cbLockAddPADFile, bEnable)
        UpdateCheckboxState(cbLockEditCurrentPatternRanges, bEnable)
        UpdateCheckboxState(cbLockDeletePatternRange, bEnable)
        UpdateCheckboxState(cbLockPrintOnDemandFunctionality, bEnable)
        UpdateCheckboxState(cbLockSubFormsTab, bEnable)
        UpdateCheckboxState(cbLockSessionsTab, bEnable)
        UpdateCheckboxState(cbLockSecurityTab, bEnable)
        UpdateCheckboxState(cbLockAttachmentsTab, bEnable)
        UpdateCheckboxState(cbLockLexicaTab, bEnable)
        UpdateCheckboxState(cbLockAdvancedTab, bEnable)

        UpdateCheckboxState(cbLockDeleteCurrentPages, bEnable)
        UpdateCheckboxState(cbLockEditCurrentPages, bEnable)
        UpdateCheckboxState(cbLockAddNewPage, bEnable)
        UpdateCheckboxState(cbLockCurrentPageOrder, bEnable)
        UpdateCheckboxState(cbLockAddNewFields, bEnable)
        UpdateCheckboxState(cbLockMoveCurrentFields, bEnable)
        UpdateCheckboxState(cbLockResizeCurrentFields, bEnable)
        UpdateCheckboxState(cbLockEditCurrentFields, bEnable)
        UpdateCheckboxState(cbLockDeleteCurrentFields, bEnable)
        UpdateCheckboxState(cbLockCurrentTabOrder, bEnable)
        UpdateCheckboxState(cbLockScriptingModify, bEnable)
        UpdateCheckboxState(cbLockValidationModify, bEnable)
    End Sub


    ''' <summary>
    ''' Sets Enabled and rewrites CheckState from Checked. Checked is also True for Indeterminate,
    ''' so an indeterminate box becomes Checked and the box always ends up two-state.
    ''' </summary>
    Private Sub UpdateCheckboxState(ByRef cb As System.Windows.Forms.CheckBox, ByVal bEnable As Boolean)
        cb.Enabled = bEnable
        If cb.Checked Then
            cb.CheckState = CheckState.Checked
        Else
            cb.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Each lock-flag handler follows the same pattern: skip while bSkipFormLockFormPropertiesCheck
    ''' is set, write the flag to FormLock, then refresh the property controls. This one governs
    ''' MEFormID.
    ''' </summary>
    Private Sub cbLockFormID_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbLockFormID.CheckedChanged
        If bSkipFormLockFormPropertiesCheck Then Exit Sub

        m_xForm.FormLock.FormIDLocked = cbLockFormID.Checked
        UpdateFormLockFormProperties()

    End Sub

    ''' <summary>
    ''' Governs whether TBName is enabled while the form is locked.
    ''' </summary>
    Private Sub cbLockFormName_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbLockFormName.CheckedChanged
        If bSkipFormLockFormPropertiesCheck Then Exit Sub

        m_xForm.FormLock.FormNameLocked = cbLockFormName.Checked
        UpdateFormLockFormProperties()

    End Sub

    ''' <summary>
    ''' Governs whether TBDescription is enabled while the form is locked.
    ''' </summary>
    Private Sub cbLockFormDescription_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbLockFormDescription.CheckedChanged
        If bSkipFormLockFormPropertiesCheck Then Exit Sub

        m_xForm.FormLock.FormDescriptionLocked = cbLockFormDescription.Checked
        UpdateFormLockFormProperties()

    End Sub

    ''' <summary>
    ''' Governs whether CBDescriptor is enabled while the form is locked.
    ''' </summary>
    Private Sub cbLockFormDescriptor_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbLockFormDescriptor.CheckedChanged
        If bSkipFormLockFormPropertiesCheck Then Exit Sub

        m_xForm.FormLock.FormDescriptorLocked = cbLockFormDescriptor.Checked
        UpdateFormLockFormProperties()

    End Sub

    ''' <summary>
    ''' Governs whether TBVersion is enabled while the form is locked.
    ''' </summary>
    Private Sub cbLockFormRevision_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbLockFormRevision.CheckedChanged
        If bSkipFormLockFormPropertiesCheck Then Exit Sub

        m_xForm.FormLock.FormRevisionLocked = cbLockFormRevision.Checked
        UpdateFormLockFormProperties()

    End Sub

End Class
