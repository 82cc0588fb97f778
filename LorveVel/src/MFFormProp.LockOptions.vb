' Event handlers on the form-properties dialog copy each lock checkbox's state into
' m_xForm.FormLock and, for some locks, push that value onto every datapath, pattern-range entry,
' page or field control. Form-level option handlers are gated by bSkipFormLockFormPropertiesCheck
' and end by calling UpdateFormLockFormProperties. Page and field handlers are instead gated by
' their own bWait flags and never call that update. The page and move/resize/edit/delete field
' handlers also switch off PDCtl rendering, ask m_FormView to reapply locks page by page or
' control by control, and then switch rendering back on. Entering the attachments tab reloads the
' attachment list from the same m_xForm.
#Region "Imports"

Imports TalroVel.MiForms.CDISC

#End Region

Partial Public Class MFFormProp
    Inherits System.Windows.Forms.Form

#Region "Private Variables"

#End Region

    ''' <summary>
    ''' When bSkipFormLockFormPropertiesCheck is True, the checkbox changes without writing to
    ''' FormLock or refreshing, so code that sets Checked itself can raise that flag first to keep
    ''' the model from being overwritten.
    ''' </summary>
    Private Sub cbLockCustomPageSize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockCustomPageSize.CheckedChanged
        If Me.bSkipFormLockFormPropertiesCheck = False Then
            ' For example, ticking the box with the flag False sets FormCustomPageSizeLocked to
            ' True, and only then does UpdateFormLockFormProperties run, so the refresh sees the
            ' new value.
            Me.m_xForm.FormLock.FormCustomPageSizeLocked = Me.cbLockCustomPageSize.Checked
            Me.UpdateFormLockFormProperties()
        End If
    End Sub

    Private Sub cbLockBGImageResolutions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockBGImageResolutions.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormBGImageResolutionsLocked = Me.cbLockBGImageResolutions.Checked
            Me.UpdateFormLockFormProperties()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the simpler handlers, the FormLock value is written before any flag is checked, so
    ''' the model follows the checkbox even when propagation or refresh is suppressed.
    ''' </summary>
    Private Sub cbLockRemoveDatapath_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockRemoveDatapath.CheckedChanged

        Me.m_xForm.FormLock.FormRemoveDatapathLocked = Me.cbLockRemoveDatapath.Checked

        If Me.bWaitFormLockRemoveDP = False Then

            Me.m_xForm.FormLock.FormRemoveDatapathLocked = Me.cbLockRemoveDatapath.Checked

            Dim xDP As MFDatapath

            ' Every datapath in ucd.Datapaths receives the same form-wide value, so after ticking
            ' the box each one has FormLock_LockDelete True, and after unticking each has False;
            ' per-datapath differences are not kept.
            For Each xDP In Me.ucd.Datapaths

                xDP.FormLock_LockDelete = Me.m_xForm.FormLock.FormRemoveDatapathLocked

            Next xDP

        End If

        ' Here the skip flag only controls the refresh; the FormLock assignment above has already
        ' happened regardless.
        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    ''' <summary>
    ''' Same shape as the remove-datapath handler: the model is always updated, the per-datapath
    ''' copy depends on bWaitFormLockEditDP, and the refresh depends on the skip flag.
    ''' </summary>
    Private Sub cbLockEditCurrentDatapaths_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockEditCurrentDatapaths.CheckedChanged

        Me.m_xForm.FormLock.FormEditCurrentDatapathsLocked = Me.cbLockEditCurrentDatapaths.Checked

        If Me.bWaitFormLockEditDP = False Then

            Me.m_xForm.FormLock.FormEditCurrentDatapathsLocked = Me.cbLockEditCurrentDatapaths.Checked

            Dim xDP As MFDatapath

            For Each xDP In Me.ucd.Datapaths

                xDP.FormLock_LockEdit = Me.m_xForm.FormLock.FormEditCurrentDatapathsLocked

            Next xDP

            ' Setting SelectedIndex to -1 leaves no datapath selected in the list once the edit
            ' locks have changed.
            Me.ucd.LBDatapaths.SelectedIndex = -1

        End If

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    Private Sub cbLockAddDatapath_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockAddDatapath.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormAddDatapathLocked = Me.cbLockAddDatapath.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    ''' <summary>
    ''' Pattern-range entries in m_AnotoInfo follow the same pattern as datapaths, with
    ''' bWaitLockDeletePatternRange suppressing only the per-entry copy.
    ''' </summary>
    Private Sub cbLockDeletePatternRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockDeletePatternRange.CheckedChanged

        Me.m_xForm.FormLock.FormDeletePatternRangeLocked = Me.cbLockDeletePatternRange.Checked

        If Me.bWaitLockDeletePatternRange = False Then

            Me.m_xForm.FormLock.FormDeletePatternRangeLocked = Me.cbLockDeletePatternRange.Checked

            Dim xPtr As MFAnotoInfo

            ' Each MFAnotoInfo entry gets the form-wide delete lock; an empty m_AnotoInfo just
            ' leaves the loop without changes.
            For Each xPtr In Me.m_AnotoInfo

                xPtr.FormLock_LockDelete = Me.m_xForm.FormLock.FormDeletePatternRangeLocked

            Next

        End If

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    Private Sub cbLockEditCurrentPatternRanges_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockEditCurrentPatternRanges.CheckedChanged

        Me.m_xForm.FormLock.FormEditCurrentPatternRangesLocked = Me.cbLockEditCurrentPatternRanges.Checked

        ' With bWaitLockEditCurrentPatternRanges False, every entry's FormLock_LockEdit is
        ' overwritten and the LBAnotoInfo selection is cleared.
        If Me.bWaitLockEditCurrentPatternRanges = False Then

            Me.m_xForm.FormLock.FormEditCurrentPatternRangesLocked = Me.cbLockEditCurrentPatternRanges.Checked

            Dim xPtr As MFAnotoInfo

            For Each xPtr In Me.m_AnotoInfo

                xPtr.FormLock_LockEdit = Me.m_xForm.FormLock.FormEditCurrentPatternRangesLocked

            Next xPtr

            Me.LBAnotoInfo.SelectedIndex = -1

        End If

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    ''' <summary>
    ''' The add-PAD-file lock has no per-item copy; it only changes the form-wide flag and
    ''' refreshes.
    ''' </summary>
    Private Sub cbLockAddPADFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockAddPADFile.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormAddPADFileLocked = Me.cbLockAddPADFile.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    ''' <summary>
    ''' Print-on-demand locking likewise touches only FormPODFunctionalityLocked before the refresh.
    ''' </summary>
    Private Sub cbLockPrintOnDemandFunctionality_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockPrintOnDemandFunctionality.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormPODFunctionalityLocked = Me.cbLockPrintOnDemandFunctionality.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    ''' <summary>
    ''' The tab-lock handlers from here on share one gated pattern, each writing its own FormLock
    ''' property, so a new tab lock needs its own property and a handler wired with Handles.
    ''' </summary>
    Private Sub cbLockSubFormsTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockSubFormsTab.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormSubFormsTabLocked = Me.cbLockSubFormsTab.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    Private Sub cbLockSessionsTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockSessionsTab.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormSessionsTabLocked = Me.cbLockSessionsTab.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    Private Sub cbLockSecurityTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockSecurityTab.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormSecurityTabLocked = Me.cbLockSecurityTab.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    Private Sub cbLockAttachmentsTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockAttachmentsTab.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormAttachmentsTabLocked = Me.cbLockAttachmentsTab.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    Private Sub cbLockLexicaTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockLexicaTab.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormLexicaTabLocked = Me.cbLockLexicaTab.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

    ''' <summary>
    ''' The advanced-tab lock is the last of the gated form-level handlers that end with
    ''' UpdateFormLockFormProperties.
    ''' </summary>
    Private Sub cbLockAdvancedTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockAdvancedTab.CheckedChanged

        If Me.bSkipFormLockFormPropertiesCheck = False Then
            Me.m_xForm.FormLock.FormAdvancedTabLocked = Me.cbLockAdvancedTab.Checked
            Me.UpdateFormLockFormProperties()
        End If

    End Sub

#Region "Pages"

    ''' <summary>
    ''' Page handlers ignore bSkipFormLockFormPropertiesCheck and never call
    ''' UpdateFormLockFormProperties; the FormLock assignment sits inside the bWait gate, so when
    ''' the flag is set the model is not updated either.
    ''' </summary>
    Private Sub cbLockEditCurrentPages_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockEditCurrentPages.CheckedChanged

        If Me.bWaitLockEditCurrentPages = False Then

            Me.m_xForm.FormLock.PageEditCurrentLocked = Me.cbLockEditCurrentPages.Checked

            Dim xPage As MFFormPage

            For Each xPage In Me.m_xForm.Pages

                xPage.FormLock_LockEdit = Me.m_xForm.FormLock.PageEditCurrentLocked

            Next xPage

            ' Rendering is switched off while the view reapplies locks to every page, then
            ' switched back on, so the pages are not redrawn one at a time.
            Me.m_FormView.PDCtl.EnableRendering = False

            Dim i As Integer

            ' Indices run from 0 to PageCount - 1; with zero pages the loop body never runs and
            ' only the rendering toggle happens.
            For i = 0 To Me.m_xForm.PageCount - 1

                Me.m_FormView.FormLock_LockPageItems(i)

            Next i

            Me.m_FormView.PDCtl.EnableRendering = True

            ' Invalidate(True) requests a repaint of PDCtl and its child controls now that
            ' rendering is enabled again.
            Me.m_FormView.PDCtl.Invalidate(True)

        End If

    End Sub

    ''' <summary>
    ''' Same steps as the edit handler, but with the delete lock on each page, and it ends after
    ''' re-enabling rendering without calling Invalidate.
    ''' </summary>
    Private Sub cbLockDeleteCurrentPages_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockDeleteCurrentPages.CheckedChanged

        If Me.bWaitLockDeleteCurrentPages = False Then

            Me.m_xForm.FormLock.PageDeleteCurrentLocked = Me.cbLockDeleteCurrentPages.Checked

            Dim xPage As MFFormPage

            For Each xPage In Me.m_xForm.Pages

                xPage.FormLock_LockDelete = Me.m_xForm.FormLock.PageDeleteCurrentLocked

            Next xPage

            Me.m_FormView.PDCtl.EnableRendering = False

            Dim i As Integer

            For i = 0 To Me.m_xForm.PageCount - 1

                Me.m_FormView.FormLock_LockPageItems(i)

            Next i

            Me.m_FormView.PDCtl.EnableRendering = True

        End If

    End Sub

    ''' <summary>
    ''' Page order is only stored on the pages; the view is not asked to reapply locks and rendering
    ''' is not toggled.
    ''' </summary>
    Private Sub cbLockCurrentPageOrder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockCurrentPageOrder.CheckedChanged

        If Me.bWaitLockPageOrderCurrentPages = False Then

            Me.m_xForm.FormLock.PageOrderLocked = Me.cbLockCurrentPageOrder.Checked

            Dim xPage As MFFormPage

            For Each xPage In Me.m_xForm.Pages

                xPage.FormLock_LockPageOrder = Me.m_xForm.FormLock.PageOrderLocked

            Next xPage

        End If

    End Sub

#End Region

#Region "Fields"

    ''' <summary>
    ''' Field handlers loop over pages by index because FormLock_LockShapeItem needs the page index
    ''' together with the control.
    ''' </summary>
    Private Sub cbLockMoveCurrentFields_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockMoveCurrentFields.CheckedChanged

        If Me.bWaitLockMoveCurrentFields = False Then

            Me.m_xForm.FormLock.FieldMoveCurrentFieldsLocked = Me.cbLockMoveCurrentFields.Checked

            Me.m_FormView.PDCtl.EnableRendering = False

            Dim xPage As MFFormPage
            Dim xFC As MFFormControl
            Dim i As Integer

            ' For two pages with three controls each, this makes six FormLock_LockShapeItem calls,
            ' each right after that control's flag is set.
            For i = 0 To Me.m_xForm.Pages.Count - 1

                xPage = Me.m_xForm.Pages.Item(i)

                For Each xFC In xPage.ControlList

                    xFC.FormLock_LockMove = Me.m_xForm.FormLock.FieldMoveCurrentFieldsLocked

                    ' The view is updated per control inside the loop, so the control's flag must
                    ' already be set when this call is made.
                    Me.m_FormView.FormLock_LockShapeItem(i, xFC)

                Next xFC

            Next i

            Me.m_FormView.PDCtl.EnableRendering = True

        End If

    End Sub

    ''' <summary>
    ''' Resize locking mirrors the move handler, changing FormLock_LockResize on each control before
    ''' the view updates it.
    ''' </summary>
    Private Sub cbLockResizeCurrentFields_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockResizeCurrentFields.CheckedChanged

        If Me.bWaitLockResizeCurrentFields = False Then

            Me.m_xForm.FormLock.FieldResizeCurrentFieldsLocked = Me.cbLockResizeCurrentFields.Checked

            Me.m_FormView.PDCtl.EnableRendering = False

            Dim xPage As MFFormPage
            Dim xFC As MFFormControl
            Dim i As Integer

            For i = 0 To Me.m_xForm.Pages.Count - 1

                xPage = Me.m_xForm.Pages.Item(i)

                For Each xFC In xPage.ControlList

                    xFC.FormLock_LockResize = Me.m_xForm.FormLock.FieldResizeCurrentFieldsLocked

                    Me.m_FormView.FormLock_LockShapeItem(i, xFC)

                Next

            Next i

            Me.m_FormView.PDCtl.EnableRendering = True

        End If

    End Sub

    ''' <summary>
    ''' Edit locking mirrors the move handler, using FieldEditCurrentFieldsLocked and each control's
    ''' FormLock_LockEdit.
    ''' </summary>
    Private Sub cbLockEditCurrentFields_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockEditCurrentFields.CheckedChanged

        If Me.bWaitLockEditCurrentFields = False Then

            Me.m_xForm.FormLock.FieldEditCurrentFieldsLocked = Me.cbLockEditCurrentFields.Checked

            Me.m_FormView.PDCtl.EnableRendering = False

            Dim xPage As MFFormPage
            Dim xFC As MFFormControl
            Dim i As Integer

            For i = 0 To Me.m_xForm.Pages.Count - 1

                xPage = Me.m_xForm.Pages.Item(i)

                For Each xFC In xPage.ControlList

                    xFC.FormLock_LockEdit = Me.m_xForm.FormLock.FieldEditCurrentFieldsLocked

                    Me.m_FormView.FormLock_LockShapeItem(i, xFC)

                Next

            Next i

            Me.m_FormView.PDCtl.EnableRendering = True

        End If

    End Sub

    ''' <summary>
    ''' Delete locking mirrors the move handler, using FieldDeleteCurrentFieldsLocked and each
    ''' control's FormLock_LockDelete.
    ''' </summary>
    Private Sub cbLockDeleteCurrentFields_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockDeleteCurrentFields.CheckedChanged

        If Me.bWaitLockDeleteCurrentFields = False Then

            Me.m_xForm.FormLock.FieldDeleteCurrentFieldsLocked = Me.cbLockDeleteCurrentFields.Checked

            Me.m_FormView.PDCtl.EnableRendering = False

            Dim xPage As MFFormPage
            Dim xFC As MFFormControl
            Dim i As Integer

            For i = 0 To Me.m_xForm.Pages.Count - 1

                xPage = Me.m_xForm.Pages.Item(i)

                For Each xFC In xPage.ControlList

                    xFC.FormLock_LockDelete = Me.m_xForm.FormLock.FieldDeleteCurrentFieldsLocked

                    Me.m_FormView.FormLock_LockShapeItem(i, xFC)

                Next xFC

            Next i

            Me.m_FormView.PDCtl.EnableRendering = True

        End If

    End Sub

    ''' <summary>
    ''' Tab order only sets each control's flag; no view update is needed, so pages are walked with
    ''' For Each and rendering is not toggled.
    ''' </summary>
    Private Sub cbLockCurrentTabOrder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLockCurrentTabOrder.CheckedChanged

        If Me.bWaitLockTabOrderCurrentFields = False Then

            Me.m_xForm.FormLock.FieldTabOrderCurrentFieldsLocked = Me.cbLockCurrentTabOrder.Checked

            Dim xPage As MFFormPage
            Dim xFC As MFFormControl

            For Each xPage In Me.m_xForm.Pages

                For Each xFC In xPage.ControlList

                    xFC.FormLock_LockTabOrder = Me.m_xForm.FormLock.FieldTabOrderCurrentFieldsLocked

                Next xFC

            Next xPage

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Attachments are reloaded from m_xForm every time the tab is entered, so the list reflects
    ''' the form's current state and not a copy taken when the dialog opened.
    ''' </summary>
    Private Sub TPAttachments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPAttachments.Enter

        Me.ucatt.LoadAttachments(Me.m_xForm)

    End Sub

    Private Sub MFFormProp_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim i As Integer = 5

    End Sub

End Class
