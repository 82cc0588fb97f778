Imports TD.SandBar

' Menu commands. Each calls the active view's method or opens its dialog; UpdateActionMenuItems
' keeps the commands that need a view disabled while there is none.
Partial Class MainForm

#Region "File"
    ''' <summary>
    ''' CreateView gives a hidden view already registered in m_views, and NewMFForm's result decides
    ''' in FinishView whether it is shown or dropped. The view is not active until it holds a form,
    ''' so nothing can act on it in between.
    ''' </summary>
    Private Sub MnuItmFileNew_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFileNew.Activate
        Dim fv As FormView = CreateView()
        FinishView(fv, fv.NewMFForm())
    End Sub

    Private Sub MnuItmFileOpen_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFileOpen.Activate
        ' AskOpenFile returns "" when the dialog is cancelled. The "OpenForm" key selects the
        ' starting folder stored through RegMgr.
        Dim strFile As String = AskOpenFile(rm.GetString("mfd_files"), "OpenForm")
        If strFile <> "" Then OpenFile(strFile)
    End Sub

    ''' <summary>
    ''' The sender is one of the eight items the constructor made. Its position in m_mru is the same
    ''' as the position of its file in RegMgr.MRUFiles.
    ''' </summary>
    Private Sub MnuItmMRU_Activate(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer = m_mru.IndexOf(DirectCast(sender, MenuButtonItem))
        ' Items past the end of the list do nothing. For example, with three recent files,
        ' positions 3 to 7 fail the test.
        If i < RegMgr.MRUFiles.Count Then OpenFile(CStr(RegMgr.MRUFiles(i)))
    End Sub

    ''' <summary>
    ''' Like most handlers here, this one calls ActiveView with no Nothing check.
    ''' UpdateActionMenuItems disables these items, and the toolbar buttons that mirror them,
    ''' whenever no view is active.
    ''' </summary>
    Private Sub MnuItmFileClose_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFileClose.Activate
        ActiveView.Close()
    End Sub

    Private Sub MnuItmFileSave_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFileSave.Activate
        ActiveView.Save()
    End Sub

    Private Sub MnuItmFileSaveAs_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFileSaveAs.Activate
        ActiveView.SaveAs()
    End Sub

    Private Sub MnuItmImportTELEform_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmImportTELEform.Activate
        ' The file and the options are both chosen before any view exists, so cancelling either
        ' step returns without creating a view.
        Dim strFile As String = AskOpenFile(rm.GetString("xml_files"), "OpenForm")
        If strFile = "" Then Return
        Dim dlg As New TELEformImportFrm()
        If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
        Dim fv As FormView = CreateView()
        ' The importer works on the new view's ScratchPD, and ImportFormXML then receives the view
        ' itself.
        Dim imp As New TELEFormImporter(fv.ScratchPD)
        ' The progress dialog is shown modeless, so the import runs while it stays up. The Finally
        ' block closes it whether or not ImportFormXML throws.
        imp.ProgressDlg = New GenericProgressDlg()
        imp.ProgressDlg.Show(Me)
        Try
            ' The four checkboxes go over in the dialog's order: delete boxes, adjust insets,
            ' delete invisible, float rich text.
            imp.ImportFormXML(strFile, fv, dlg.CBDeleteBoxes.Checked, dlg.CBAdjustInsets.Checked, dlg.CBDeleteInvisible.Checked, dlg.CBFloatRich.Checked)
        Finally
            imp.ProgressDlg.Close()
        End Try
        ' ImportFormXML returns False even on success, so the view counts as made once it holds a form.
        FinishView(fv, fv.Form IsNot Nothing)
    End Sub

    Private Sub MnuItmImportXTF_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmImportXTF.Activate
        Dim strFile As String = AskOpenFile("FormBridge files (*.xtf)|*.xtf|All files (*.*)|*.*", "OpenForm")
        If strFile = "" Then Return
        ' Unlike the TELEform import, the view is created before the dialog because XTFImporterFrm
        ' is given the view to fill.
        Dim fv As FormView = CreateView()
        Dim dlg As New XTFImporterFrm()
        dlg.FormView = fv
        dlg.File = strFile
        dlg.ShowDialog(Me)
        ' FinishView keeps the view only when dlg.Result is True. Otherwise the view is closed and
        ' removed from m_views.
        FinishView(fv, dlg.Result)
    End Sub

    Private Sub MnuItmExportMFT_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmExportMFT.Activate
        ' AskSaveFile proposes the form's own file name with this extension. For example,
        ' "Survey.mfd" becomes "Survey.mft".
        Dim strFile As String = AskSaveFile("MFT templates (*.mft)|*.mft", ".mft")
        If strFile <> "" Then ActiveView.ExportMFForm(strFile, False)
    End Sub

    Private Sub MnuItmExportWPF_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmExportWPF.Activate
        ' WPF export shares the .mft filter and extension with the MFT export; only the view
        ' method called differs.
        Dim strFile As String = AskSaveFile("MFT templates (*.mft)|*.mft", ".mft")
        If strFile <> "" Then ActiveView.ExportWPF(strFile)
    End Sub

    Private Sub MnuItmExportPDF_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmExportPDF.Activate
        ' No file is asked for here; any path handling is left to the view. The two PDF items
        ' differ only in the second argument.
        ActiveView.ExportPDF(False, False, True)
    End Sub

    Private Sub MnuItmExportPDFForm_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmExportPDFForm.Activate
        ' Same call as the plain PDF export with the second flag set to True.
        ActiveView.ExportPDF(False, True, True)
    End Sub

    Private Sub MnuItmExportHTML_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmExportHTML.Activate
        ' ".html" is given as the extension for the proposed name, even though the filter also
        ' accepts .htm.
        Dim strFile As String = AskSaveFile("HTML files (*.html;*.htm)|*.html;*.htm", ".html")
        If strFile <> "" Then ActiveView.ExportHTMLForm(strFile)
    End Sub

    Private Sub MnuItmExportFieldReport_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmExportFieldReport.Activate
        ' The report is written to the chosen file; a cancelled dialog leaves strFile empty and
        ' nothing is exported.
        Dim strFile As String = AskSaveFile("Text files (*.txt)|*.txt|All files (*.*)|*.*", ".txt")
        If strFile <> "" Then ActiveView.ExportFieldReport(strFile)
    End Sub

    Private Sub MnuItmFileUpload_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFileUpload.Activate
        ActiveView.UploadMFForm()
    End Sub

    Private Sub MnuItmFilePublishFAS_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFilePublishFAS.Activate
        ' The Publish FAS item calls ExportToMOD5 on the view; no file is asked for at this level.
        ActiveView.ExportToMOD5()
    End Sub

    Private Sub MnuItmFilePublishNOS_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFilePublishNOS.Activate
        ' The Publish NOS item likewise leaves every choice to the view's ExportToNOS5.
        ActiveView.ExportToNOS5()
    End Sub

    Private Sub MnuItmFilePageSetup_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFilePageSetup.Activate
        ' PageSetup receives True from the menu; the view handles the dialog itself.
        ActiveView.PageSetup(True)
    End Sub

    Private Sub MnuItmFilePrintPreview_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFilePrintPreview.Activate
        ActiveView.PrintPreview()
    End Sub

    Private Sub MnuItmFilePrint_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFilePrint.Activate
        ActiveView.Print()
    End Sub

    Private Sub MnuItmFileExit_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFileExit.Activate
        ' Closing the main window raises FormClosed, which disposes the autosave timer and
        ' unregisters the recent-file items from RegMgr.
        Close()
    End Sub
#End Region

#Region "Edit"
    Private Sub MnuItmEditUndo_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditUndo.Activate
        ' Undo and redo run on the active view; the undo commands the views record live in the
        ' UndoBuffer this window shares between them.
        ActiveView.Undo()
    End Sub

    Private Sub MnuItmEditRedo_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditRedo.Activate
        ActiveView.Redo()
    End Sub

    Private Sub MnuItmEditCut_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditCut.Activate
        ' The clipboard is the Hashtable on MainForm that all views share, so a cut in one form
        ' can be pasted into another.
        ActiveView.CutToClipboard()
    End Sub

    Private Sub MnuItmEditCopy_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditCopy.Activate
        ActiveView.CopyToClipboard()
    End Sub

    Private Sub MnuItmEditPaste_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditPaste.Activate
        ActiveView.PasteFromClipboard()
    End Sub

    ' Deletes as the canvas's own Delete key does, so the view takes each field out of the form
    ' and queues its undo.
    Private Sub MnuItmEditDelete_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditDelete.Activate
        ActiveView.PDCtl.PressKey(Keys.Delete)
        ' Deleting changes the selection count, so menus and buttons are refreshed. Cut, Copy and
        ' Delete go disabled once nothing is selected.
        UpdateActionMenuItems()
    End Sub

    Private Sub MnuItmEditGroup_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditGroup.Activate
        ' This is enabled only when at least two shapes are selected (n > 1 in
        ' UpdateActionMenuItems).
        ActiveView.Group()
    End Sub

    Private Sub MnuItmEditUngroup_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditUngroup.Activate
        ' Ungroup and Ungroup All need at least one selected shape.
        ActiveView.UnGroup()
    End Sub

    Private Sub MnuItmEditUngroupAll_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditUngroupAll.Activate
        ActiveView.UnGroupAll()
    End Sub

    Private Sub MnuItmAlignLeft_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmAlignLeft.Activate
        ' Every align command is enabled only with two or more shapes selected.
        ActiveView.AlignLeft()
    End Sub

    Private Sub MnuItmAlignCenter_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmAlignCenter.Activate
        ActiveView.AlignCenter()
    End Sub

    Private Sub MnuItmAlignRight_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmAlignRight.Activate
        ActiveView.AlignRight()
    End Sub

    Private Sub MnuItmAlignTop_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmAlignTop.Activate
        ActiveView.AlignTop()
    End Sub

    Private Sub MnuItmAlignMiddle_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmAlignMiddle.Activate
        ' The Middle item maps to the view's VAlignCenter, not to AlignCenter, which is the
        ' horizontal one.
        ActiveView.VAlignCenter()
    End Sub

    Private Sub MnuItmAlignBottom_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmAlignBottom.Activate
        ActiveView.AlignBottom()
    End Sub

    Private Sub MnuItmDistributeH_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmDistributeH.Activate
        ' Distributing needs three or more shapes (n > 2). The two direction flags pick horizontal
        ' or vertical, and the alignment arguments are the same for both items.
        ActiveView.DistributeObjects(True, False, FormView.HorizontalAlignmentType.Center, FormView.VerticalAlignmentType.Middle)
    End Sub

    Private Sub MnuItmDistributeV_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmDistributeV.Activate
        ActiveView.DistributeObjects(False, True, FormView.HorizontalAlignmentType.Center, FormView.VerticalAlignmentType.Middle)
    End Sub

    ' Matched to the largest shape of the selection.
    Private Sub MnuItmSameSize_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmSameWidth.Activate, MnuItmSameHeight.Activate, MnuItmSameSize.Activate
        ' The two flags follow from which item was the sender. Same Width gives (True, False),
        ' Same Height gives (False, True), and Same Size, being neither, gives (True, True).
        ActiveView.MatchObjectSize(sender IsNot MnuItmSameHeight, sender IsNot MnuItmSameWidth, True)
    End Sub

    Private Sub MnuItmEditRichToPlain_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditRichToPlain.Activate
        ActiveView.ConvertRichTextToPlain()
    End Sub

    Private Sub MnuItmEditCaptions_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmEditCaptions.Activate
        ActiveView.SetCaptionsFromNames()
        ' The view is marked changed here so that autosave, which skips views that are not Dirty,
        ' picks up the new captions.
        ActiveView.Dirty = True
    End Sub
#End Region

#Region "View"
    Private Sub MnuItmViewZoomIn_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewZoomIn.Activate
        ActiveView.ZoomIn()
    End Sub

    Private Sub MnuItmViewZoomOut_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewZoomOut.Activate
        ActiveView.ZoomOut()
    End Sub

    Private Sub MnuItmViewFitWidth_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewFitWidth.Activate
        ActiveView.FitToWidth()
    End Sub

    Private Sub MnuItmViewFitHeight_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewFitHeight.Activate
        ActiveView.FitToHeight()
    End Sub

    Private Sub MnuItmViewFitWindow_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewFitWindow.Activate
        ActiveView.FitToWindow()
    End Sub

    Private Sub MnuItmViewCenter_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewCenter.Activate
        ActiveView.Center()
    End Sub

    Private Sub MnuItmViewGrid_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewGrid.Activate
        ' Each toggle is followed by a refresh so the menu check marks, and the toolbar buttons
        ' copying them, show the view's new state.
        ActiveView.ToggleShowGrid()
        UpdateActionMenuItems()
    End Sub

    Private Sub MnuItmViewGuidelines_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewGuidelines.Activate
        ActiveView.ToggleShowGuidelines()
        UpdateActionMenuItems()
    End Sub

    Private Sub MnuItmViewSnap_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewSnap.Activate
        ActiveView.ToggleSnapGrid()
        UpdateActionMenuItems()
    End Sub

    Private Sub MnuItmViewRulers_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewRulers.Activate
        ActiveView.ToggleShowRuler()
        UpdateActionMenuItems()
    End Sub

    Private Sub MnuItmViewGridSettings_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewGridSettings.Activate
        ' This opens the view's settings for the grid and ruler; the toggles above only switch
        ' them on or off.
        ActiveView.GridRulerSettings()
    End Sub

    Private Sub MnuItmViewNextPage_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewNextPage.Activate
        ' Next is enabled only while PageNum < NumPages - 1. For example, with 3 pages it is
        ' enabled on pages 0 and 1 only.
        ActiveView.NextPage()
    End Sub

    Private Sub MnuItmViewPrevPage_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmViewPrevPage.Activate
        ActiveView.PrevPage()
    End Sub
#End Region

#Region "Insert (tools) and Page"
    ' Each tool item carries its FormView.FPMode in Tag; the picture tool asks for the file first.
    Private Sub MnuItmIns_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmInsSel.Activate, MnuItmInsRotate.Activate, MnuItmInsCTextGroup.Activate, MnuItmInsCheckboxGroup.Activate, MnuItmInsFreeform.Activate, MnuItmInsPicklist.Activate, MnuItmInsGPS.Activate, MnuItmInsBarcode.Activate, MnuItmInsHotspot.Activate, MnuItmInsInkEdit.Activate, MnuItmInsAudioAnnotation.Activate, MnuItmInsHidden.Activate, MnuItmInsDynamicLabel.Activate, MnuItmInsImageAnnotation.Activate, MnuItmInsGrid.Activate, MnuItmInsRegion.Activate, MnuItmInsRectangle.Activate, MnuItmInsRoundRectangle.Activate, MnuItmInsEllipse.Activate, MnuItmInsLine.Activate, MnuItmInsPolygon.Activate, MnuItmInsText.Activate, MnuItmInsTextBox.Activate, MnuItmInsRichText.Activate, MnuItmInsPicture.Activate
        ' Every Insert item must carry an FPMode in Tag, because ShowMode casts every item's Tag
        ' too. Toolbar clicks reach this handler with the menu item as sender, so the Tag read is
        ' always the menu item's.
        Dim m As FormView.FPMode = CType(DirectCast(sender, MenuButtonItem).Tag, FormView.FPMode)
        ' The picture tool goes through AddPicture, which switches the mode only after a file has
        ' been chosen. Every other tool is set at once on the window and the active view.
        If m = FormView.FPMode.AddPicture Then AddPicture() Else SetMode(m)
    End Sub

    Private Sub MnuItmPageInsFirst_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPageInsFirst.Activate
        ' All four insert commands call one method and differ only in the PageInsertType they
        ' pass.
        ActiveView.InsertPage(FormView.PageInsertType.First)
    End Sub

    Private Sub MnuItmPageInsLast_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPageInsLast.Activate
        ActiveView.InsertPage(FormView.PageInsertType.Last)
    End Sub

    Private Sub MnuItmPageInsBefore_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPageInsBefore.Activate
        ActiveView.InsertPage(FormView.PageInsertType.Before)
    End Sub

    Private Sub MnuItmPageInsAfter_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPageInsAfter.Activate
        ActiveView.InsertPage(FormView.PageInsertType.After)
    End Sub

    Private Sub MnuItmPageDelete_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPageDelete.Activate
        ' Delete Page is enabled only when the form has more than one page, so a form can never be
        ' left with none.
        ActiveView.DeletePage()
    End Sub

    Private Sub MnuItmPageOrder_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPageOrder.Activate
        ActiveView.PageOrder()
    End Sub
#End Region

#Region "Form"
    Private Sub MnuItmFormProperties_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormProperties.Activate
        ActiveView.FormProperties()
    End Sub

    Private Sub MnuItmFormTabOrder_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormTabOrder.Activate
        ActiveView.SetTabOrder()
    End Sub

    Private Sub MnuItmFormValidation_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormValidation.Activate
        ActiveView.EditValidationRules()
    End Sub

    Private Sub MnuItmFormScript_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormScript.Activate
        ' The same editor is opened for both script items; the Windows Mobile item passes True.
        ActiveView.EditScript(False)
    End Sub

    Private Sub MnuItmFormScriptWM_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormScriptWM.Activate
        ActiveView.EditScript(True)
    End Sub

    Private Sub MnuItmFormJSIDE_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormJSIDE.Activate
        ActiveView.DisplayJSIDE()
    End Sub

    ' The plain-text editor of the form's JavaScript (Mobile Web) script.
    Private Sub MnuItmFormScriptJS_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormScriptJS.Activate
        Dim fv As FormView = ActiveView
        ' The plain And evaluates both properties, and only a form that is locked and also has
        ' scripting locked is refused.
        If fv.Form.FormLock.IsLocked And fv.Form.FormLock.ScriptingModifyLocked Then
            MFDMsgBox(rm.GetString("FrmLock_ScriptingModifyLocked"), MsgBoxStyle.Information)
            Return
        End If
        Using dlg As New FrmScriptJS()
            ' A Nothing source becomes "", so the dialog always receives a string and the
            ' comparison below is defined.
            Dim strOld As String = If(fv.Form.ScriptJS.Source, "")
            dlg.Script = strOld
            ' The source is written, and the form marked changed, only if the user confirms and
            ' the text differs. Confirming an unchanged script, including "" against a Nothing
            ' source, changes nothing.
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso dlg.Script <> strOld Then
                fv.Form.ScriptJS.Source = dlg.Script
                fv.Dirty = True
            End If
        End Using
    End Sub

    Private Sub MnuItmFormXMLSchema_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormXMLSchema.Activate
        ActiveView.EditXMLSchema()
    End Sub

    Private Sub MnuItmFormSpell_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormSpell.Activate
        ActiveView.SpellCheckForm()
    End Sub

    Private Sub MnuItmFormSections_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormSections.Activate
        ActiveView.AutoSetSections()
    End Sub

    Private Sub MnuItmFormColumns_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormColumns.Activate
        ActiveView.AutoSetColumnsAndRows()
    End Sub

    Private Sub MnuItmFormReapplyForm_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormReapplyForm.Activate
        ActiveView.ReapplyDrawingPrefsToForm()
    End Sub

    Private Sub MnuItmFormReapplyPage_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormReapplyPage.Activate
        ActiveView.ReapplyDrawingPrefsToPage()
    End Sub

    Private Sub MnuItmFormFASVersion_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFormFASVersion.Activate
        ActiveView.CheckFASVersion()
    End Sub
#End Region

#Region "Data palettes"
    ' The view rebuilds the menu: the Add and Remove items, then one item per palette it holds.
    Private Sub MnuDataPalettes_BeforePopup(ByVal sender As Object, ByVal e As MenuPopupEventArgs) Handles MnuDataPalettes.BeforePopup
        ' The menu is rebuilt each time it opens, so it lists the palettes of whichever view is
        ' active. The check covers the case where no view is active.
        If ActiveView IsNot Nothing Then ActiveView.UpdateDataPaletteMenu(MnuDataPalettes, MnuItmAddPalette, MnuItmRemovePalette)
    End Sub

    Private Sub MnuItmPaletteXSD_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPaletteXSD.Activate
        ' Each palette type has its own handler on the view; the new palette then appears the next
        ' time the menu opens.
        ActiveView.HandleNewXSDDataPalette()
    End Sub

    Private Sub MnuItmPaletteXFD_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPaletteXFD.Activate
        ActiveView.HandleNewXFDDataPalette()
    End Sub

    Private Sub MnuItmPaletteODBC_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPaletteODBC.Activate
        ActiveView.HandleNewODBCDataPalette()
    End Sub

    Private Sub MnuItmPaletteCDISC_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPaletteCDISC.Activate
        ActiveView.HandleNewCDISCDataPalette()
    End Sub

    Private Sub MnuItmPaletteMCA_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmPaletteMCA.Activate
        ActiveView.HandleNewMCADataPalette()
    End Sub
#End Region

#Region "Tools, Window, Help"
    ' The active form's preferences, or with no form open the defaults new forms copy.
    Private Sub MnuItmToolsDrawingPrefs_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmToolsDrawingPrefs.Activate
        Dim fv As FormView = ActiveView
        ' Without an open form, the global dprefs is edited. InitGlobals guarantees it exists, and
        ' new forms copy it.
        Dim prefs As DrawingPrefs = If(fv Is Nothing, dprefs, fv.Form.DPrefs)
        Using dlg As New DrawingPrefsFrm()
            dlg.LoadFormData(prefs)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            ' SaveFormData writes into the same object that was loaded, so the form's or the
            ' global preferences change in place. Cancelling returns before anything is written or
            ' marked dirty.
            dlg.SaveFormData(prefs)
        End Using
        If fv IsNot Nothing Then fv.Dirty = True
    End Sub

    Private Sub MnuItmToolsOptions_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmToolsOptions.Activate
        Using dlg As New OptionsDlg()
            ' Settings are re-read only after OK. ReadAutoSaveSettings stops and restarts the
            ' timer, so a new interval counts from now.
            If dlg.ShowDialog(Me) = DialogResult.OK Then ReadAutoSaveSettings()
        End Using
    End Sub

    Private Sub MnuItmWindowCascade_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmWindowCascade.Activate
        ' The three window commands only arrange the MDI children; they need no active view.
        LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub MnuItmWindowTileH_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmWindowTileH.Activate
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub MnuItmWindowTileV_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmWindowTileV.Activate
        LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub MnuItmHelpTopics_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmHelpTopics.Activate
        ' Help opens the file GetHelpFile names, with this window as its parent.
        Help.ShowHelp(Me, GetHelpFile())
    End Sub

    ' AboutDlg may install a new licence, so the feature level is read again afterwards.
    Private Sub MnuItmHelpAbout_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmHelpAbout.Activate
        ' Without a licence the About box is not shown at all.
        If _License Is Nothing Then Return
        Using dlg As New AboutDlg()
            dlg.License = _License
            dlg.ShowDialog(Me)
        End Using
        ' ApplyLicense runs after the dialog closes so that any licence change made there sets POD
        ' and FeatureLevel.
        ApplyLicense()
    End Sub
#End Region

End Class
