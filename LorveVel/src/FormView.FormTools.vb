#Region "Imports statements"

Imports System.IO
Imports System.Drawing.Color
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Web.HttpUtility

#End Region

Partial Public Class FormView
    Inherits System.Windows.Forms.Form


    ' THIS FUNCTION EXPORTS TALROVEL RICH TEXT FIELDS TO A LABEL AND CONVERTS THE CONTROL TO A PLAIN CONTROL
    Overloads Sub ConvertRichTextToPlain()
        Dim eShape As POLARDRAW20Lib.shape
        Dim i As Integer
        Dim shpNew As POLARDRAW20Lib.shape
        Dim DELshapes As ArrayList
        Dim rtbSource As New RichTextBox
        Dim colorCurr As Drawing.Color
        Dim fntCurr As Font
        DELshapes = New ArrayList

        ' Rendering is switched off and one undo step opened, so every added and deleted shape
        ' below undoes together and draws once at the end.
        PDCtl.EnableRendering = False
        BeginUndoStep()

        ' first build a list of the rich text fields on the form
        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            eShape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            ' Only shapes of type 1 with non-empty RTF are exported; all other selected shapes are
            ' left as they are.
            If eShape.Type = 1 Then
                If eShape.Text.RTFText.Length > 0 Then

                    ' is there any visible text to export?
                    rtbSource.Rtf = eShape.Text.RTFText
                    ' The source shape is deleted only when the rich text yields at least one
                    ' line; with no lines nothing is added and the shape is kept.
                    If rtbSource.Lines.Length > 0 Then
                        DELshapes.Add(eShape)
                    End If

                    ' now do the export
                    Dim startIDX As Integer = 0
                    Dim valueLen As Integer = 0

                    ' Min of both edges gives the top-left corner even when a shape's left/right
                    ' or top/bottom are reversed.
                    Dim LL As Integer = System.Math.Min(eShape.Left, eShape.Right)
                    Dim TT As Integer = System.Math.Min(eShape.Top, eShape.Bottom)

                    ' Mono reads the closing paragraph mark back as an empty last line, which gets no text.
                    For Each value As String In rtbSource.Text.TrimEnd(ControlChars.Lf).Split(ControlChars.Lf)
                        shpNew = PDCtl.ActivePage.Shapes.AddText(value, LL, TT)
                        valueLen = value.Length    ' record the length in characters
                        ' startIDX tracks where each line begins in the rich text box's text, so
                        ' only that line's formatting is read. For lines "ab" and "cde":
                        ' select(0,2), then startIDX = 3, select(3,3).
                        rtbSource.Select(startIDX, valueLen)    ' select the text in the rich text box
                        startIDX += (valueLen + 1)    ' +1 for the carriage return
                        colorCurr = rtbSource.SelectionColor
                        fntCurr = rtbSource.SelectionFont
                        If fntCurr Is Nothing Then
                            fntCurr = rtbSource.Font
                        End If
                        ' The line's text colour goes into Fill.Color. ToOle gives the 0x00BBGGRR
                        ' form, so pure red becomes 255.
                        shpNew.Fill.Color = System.Convert.ToUInt32(ColorTranslator.ToOle(colorCurr))
                        shpNew.Text.Font.Name = fntCurr.Name
                        shpNew.Text.Font.Size = fntCurr.Size
                        shpNew.Text.Font.Bold = fntCurr.Bold
                        shpNew.Text.Font.Italic = fntCurr.Italic
                        shpNew.Text.Font.Strikethrough = fntCurr.Strikeout
                        shpNew.Text.Font.Underline = fntCurr.Underline
                        shpNew.SimpleTextFormat = True
                        shpNew.Lock.AgainstResize = True
                        ' The next line goes below this one by 22 per point of font size, so a 10
                        ' pt line moves the next down by 220.
                        TT += (fntCurr.Size * 22)
                    Next

                End If
            End If
        Next

        ' then delete those rich text field shapes from the form
        For Each shpDELETE As POLARDRAW20Lib.shape In DELshapes
            shpDELETE.Delete()
        Next

        FinishUndoStep()
        PDCtl.EnableRendering = True
        PDCtl.Render()

    End Sub

    ' THIS FUNCTION RE-INSTANTIATES ALL CONTROLS FOR THE CURRENT FORM - USED WHEN DEFAULT DRAWING PREFERENCES CHANGE
    Public Sub ReapplyDrawingPrefsToForm()
        For i As Integer = 0 To m_form.PageCount - 1 Step 1
            ' Each page is made current in turn, so after the loop the last page stays current.
            GotoPage(i, False)
            ReapplyDrawingPrefsToPage()
        Next
    End Sub


    ' THIS FUNCTION SETS THE CAPTION OF EACH CONTROL TO BE THE TEXT AFTER THE UNDERSCORE IN THE CONTROL'S NAME
    Public Sub SetCaptionsFromNames()

        ' loop through all the pages of the form
        For Each pageCurr As MFFormPage In m_form.Pages
            ' for each page, loop through all the controls
            For Each ctlCurr As MFFormControl In pageCurr.ControlList
                ' if a control has '' as the title
                If ctlCurr.Caption = "" Then
                    ' set the caption to the name and do string manipulations so the name is more readable
                    Dim tempCaption As String = ctlCurr.Name
                    ' The whole name is used, with every underscore turned into a space.
                    ' "visit_dateOfBirth" becomes "visit date Of Birth". Runs of capitals such as
                    ' "ID" are not split.
                    tempCaption = tempCaption.Replace("_", " ")
                    tempCaption = Regex.Replace(tempCaption, "([a-z])([A-Z])", "$1 $2")
                    ' Only empty captions are filled, so captions already set are kept.
                    ctlCurr.Caption = tempCaption
                End If
            Next
        Next

    End Sub


    ' THIS FUNCTION ALLOWS USER TO SPECIFY VALIDATION RULES VIA A GRID
    Sub EditValidationRules()

        ' 8/10/10 - do lockdown checking here too just for robustness
        If m_form.FormLock.IsLocked = True And _
            m_form.FormLock.ValidationModifyLocked = True Then
            ' Editing is blocked only when the form is locked and the validation-modify lock is
            ' also set.
            Globals.MFDMsgBox(rm.GetString("FrmLock_ValidationModifyLocked"), MsgBoxStyle.Information, "Modify validation rules locked")
            Exit Sub
        End If

        Dim frmVR As New FrmValidationRules
        frmVR.Form = m_form
        If frmVR.ShowDialog() = DialogResult.OK Then
            ' The form is marked dirty only on OK; Cancel leaves the dirty flag as it was.
            Me.Dirty = True
        End If

    End Sub


    ' THIS FUNCTION RE-INSTANTIATES ALL CONTROLS FOR THE CURRENT PAGE - USED WHEN DEFAULT DRAWING PREFERENCES CHANGE
    Public Sub ReapplyDrawingPrefsToPage()

        m_bFreezeFieldList = True
        Me.PDCtl.EnableRendering = False
        BeginUndoStep()
        ' Recording is turned off after the undo step is opened, and at the end it is turned back
        ' on before that step is closed. Keep this order on both sides.
        Me.PDCtl.RecordUndo = False

        Dim shp As POLARDRAW20Lib.shape
        For Each ctl As MFFormControl In m_formPage.ControlList
            Dim ctg As MFCTextGroup
            Dim cbg As MFCheckboxGroup

            If ctl.ShapeType = MFForm.ShapeType.CTextGroup Then
                ctg = ctl
                Try
                    ' ItemFromID throws when the ID is not on the active page; such controls are
                    ' skipped and left unchanged.
                    shp = PDCtl.ActivePage.Shapes.ItemFromID(ctg.ShapeID)
                Catch excp As Exception
                    Continue For
                End Try


                ' The shape is rebuilt only when GetCTGeometry returns True.
                If GetCTGeometry(m_form.DPrefs.CTGeometry, ctg.SizeX, ctg.SizeY, ctg.Inset) Then
                    ' delete the existing shape
                    ctg.InstantiateManagedObjects(m_scratchPD, Me.CreateGraphics, shp.Left, shp.Top, False, m_form.DPrefs)
                    shp.Delete()

                    m_scratchPD.Cut(True)
                    PDCtl.Paste(True)
                    ' This relies on the pasted shape being the first item of the selection.
                    shp = PDCtl.ActivePage.Selection.ShapeRange.Item(1)

                    ' The pasted shape has a new ID, so the control must be mapped to it again.
                    ReplaceManagedShape(ctl, shp.ID)
                End If

            ElseIf ctl.ShapeType = MFForm.ShapeType.CheckboxGroup Then
                cbg = ctl
                Try
                    shp = PDCtl.ActivePage.Shapes.ItemFromID(cbg.ShapeID)
                Catch excp As Exception
                    Continue For
                End Try

                If GetCBGeometry(m_form.DPrefs.CBGeometry, cbg.SizeX, cbg.SizeY, cbg.Inset) Then
                    ' delete the existing shape
                    ' copy & paste this so that we can use reinst function (olortho checkbox reinst won't do what we want because it expects previously existing shape)
                    PDCtl.ActivePage.Selection.Clear()
                    shp.AddToSelection()
                    PDCtl.Copy(True)
                    ' The scratch page is emptied first, so it holds only the copied group when it
                    ' is reinstantiated and cut.
                    m_scratchPD.ActivePage.Shapes.Delete()
                    m_scratchPD.Paste(True)
                    cbg.ReInstantiateManagedObjects(m_scratchPD, Me.CreateGraphics, shp, m_form.DPrefs, 1, 0, True, True)

                    ' The original is deleted only after ReInstantiateManagedObjects, which is
                    ' passed this shape.
                    shp.Delete()
                    m_scratchPD.Cut(True)
                    PDCtl.Paste(True)
                    shp = PDCtl.ActivePage.Selection.ShapeRange.Item(1)

                    ReplaceManagedShape(ctl, shp.ID)
                End If

            End If

        Next

        ' This second pass changes only unmanaged shapes; the managed ones were rebuilt above.
        For shapeNum As Integer = 1 To PDCtl.ActivePage.Shapes.Count Step 1
            ' get current shape
            shp = PDCtl.ActivePage.Shapes.Item(shapeNum)
            ' see if it's an unmanaged shape with text
            If Not shp.Managed Then
                If shp.Type = 136 Then    ' text
                    ' update to fonts
                    Dim fnNew As POLARDRAW20Lib.Font
                    fnNew = shp.Text.Font
                    fnNew.Name = m_form.DPrefs.FontTypeface
                    ' FontStyle is a flag set, so Bold and Italic are tested as separate bits.
                    ' Strikethrough is always cleared and underline is left unchanged.
                    If (m_form.DPrefs.FontStyle And FontStyle.Bold) <> 0 Then
                        fnNew.Bold = True
                    Else
                        fnNew.Bold = False
                    End If
                    If (m_form.DPrefs.FontStyle And FontStyle.Italic) <> 0 Then
                        fnNew.Italic = True
                    Else
                        fnNew.Italic = False
                    End If
                    fnNew.Strikethrough = False
                    fnNew.Size = m_form.DPrefs.FontSize
                    fnNew = Nothing

                    ' update text color
                    shp.Line.Color = System.Convert.ToUInt32(ColorTranslator.ToOle(System.Drawing.Color.FromArgb(m_form.DPrefs.FontColorInt)))
                Else    ' do this for other unmanaged shapes (e.g. the curly braces)
                    ' update line color + width (used for stuff like curly braces)
                    shp.Line.Color = System.Convert.ToUInt32(ColorTranslator.ToOle(System.Drawing.Color.FromArgb(m_form.DPrefs.LineColorInt)))
                    ' Width is the preference times TwipsPerPoint, so a LineWidth of 1.5 gives 30.
                    shp.Line.Width = TwipsPerPoint * m_form.DPrefs.LineWidth
                End If
            End If
        Next


        Me.PDCtl.RecordUndo = True
        FinishUndoStep()
        Me.PDCtl.EnableRendering = True
        PDCtl.Render()

        ' The field list stays frozen for the whole rebuild and is released only here.
        m_bFreezeFieldList = False

    End Sub

    ' dump state of shapes & controls - for diagnostic purposes only
    Public Sub DumpState()
        Dim shpcurr As POLARDRAW20Lib.Shape
        Dim ctlCurr As MFFormControl
        Dim j As Integer

        LogLine("----------------------------------------------------------------------")
        LogLine("CURRENT STATE")
        LogLine("----------------------------------------------------------------------")

        LogLine("Shapes")
        ' Shape indexes start at 1, while ControlList below starts at 0.
        For j = 1 To PDCtl.ActivePage.Shapes.Count
            shpcurr = PDCtl.ActivePage.Shapes.Item(j)
            If shpcurr.Managed Then
                LogLine("  shape " & j & ", id = " & shpcurr.ID & ", name = " & shpcurr.Name & " (managed)")
            Else
                LogLine("  shape " & j & ", id = " & shpcurr.ID & ", name = " & shpcurr.Name)
            End If
        Next

        LogLine("Controls")
        For j = 0 To m_formPage.ControlList.Count - 1
            ctlCurr = m_formPage.ControlList.Item(j)
            LogLine("  " & ctlCurr.Name & ", shape = " & ctlCurr.ShapeID)
        Next

        LogLine("ShapeToControl")
        ' m_shapeToControl is looked up by page number here. Its value is another Hashtable whose
        ' entries map to MFFormControl objects.
        Dim shapeMap As Hashtable = m_shapeToControl.Item(m_form.PageNum)

        For Each de As DictionaryEntry In shapeMap
            LogLine("  " & de.Key & " --> " & CType(de.Value, MFFormControl).Name)
        Next

        If m_aryBrokenGroup.Count > 0 Then
            For j = 0 To m_aryBrokenGroup.Count - 1
            Next
        End If
        If Not m_ctlBrokenGroupCtl Is Nothing Then
            LogLine("Broken control: " & m_ctlBrokenGroupCtl.Name)
        End If

        LogLine("----------------------------------------------------------------------")

    End Sub

    Sub SpellCheckForm()

        g_spell.SpellCheckForm(Me)

    End Sub

    Sub ExportToMOD5()
        Dim defResp As MsgBoxResult = Globals.MFDMsgBox(String.Format(rm.GetString("FAS_UploadToMFServer"), rm.GetBrandedString("ProductFamily")), MsgBoxStyle.YesNoCancel)

        ' Cancel stops everything. No skips the server upload but still exports and offers the
        ' upload dialog.
        If defResp = MsgBoxResult.Cancel Then
            Exit Sub
        ElseIf defResp = MsgBoxResult.Yes Then
            ' First we need to make sure that the form has been uploded to MS
            If Not UploadMFForm() Then    ' they wanted to upload, but the upload
                Exit Sub    ' did not succeed - bail now
            End If

            ' 2016-08-25: Changed how updated_at timestamp is stored on FAS.  (In short, it's now the updated_at
            ' value from MFS rather than MID.  As a result, if form has been uploaded to FAS, but MID's
            ' version of updated_at is more recent than FAS's, want to force update, even if VerID matches.
            m_form.VerLastPubFAS = ""    ' 2016-08-25
            Save()
        End If

        ' 1 export the MFD file to disk
        Dim MODfile As String = IO.Path.GetTempFileName()
        If Not ExportMFForm(MODfile, False) Then
            IO.File.Delete(MODfile)
            Exit Sub
        End If

        ' 2 export the PDF file
        Dim PDFfile As String = ExportPDF(True, True, False, "", Nothing)
        ' An empty path means no PDF was produced, so nothing is uploaded.
        If PDFfile = "" Then
            IO.File.Delete(MODfile)
            Exit Sub
        End If

        ' 3 upload the files
        Dim dlgUpld As New FASUpload
        ' The checkbox is only ever pre-checked from the stored flag. The user's choice is saved
        ' back below before the upload result is known.
        If m_form.FASVerification = True Then
            dlgUpld.cbVerification.Checked = True
        End If

        If dlgUpld.ShowDialog = DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            m_form.FASVerification = dlgUpld.cbVerification.Checked
            Dim UploadResult As Integer
            Dim x As New HPFAS
            UploadResult = x.UploadtoSC(dlgUpld.TBServiceController.Text, dlgUpld.TBServiceControllerPort.Text, dlgUpld.TBUsername.Text, dlgUpld.TBPassword.Text, PDFfile, m_form.FormID, m_form.Version, m_form.Description, dlgUpld.TBFASServer.Text, "8080", dlgUpld.cbVerification.Checked)
            ' A result of 100 records the version, saves, and goes on to the MOD5 upload. A result
            ' of 1 only records the version. Any other result changes nothing.
            If UploadResult = 100 Then
                m_form.VerLastPubFAS = m_form.Version
                Save()

                If x.UploadToMOD5(dlgUpld.TBFASServer.Text, "80", MODfile, PDFfile, m_form.FormID, m_form.Version) Then
                    Cursor.Current = Cursors.Default
                    Globals.MFDMsgBox(String.Format(rm.GetString("FAS_UploadSuccess"), rm.GetBrandedString("ProductFamily")), MsgBoxStyle.Information)
                Else

                    ' On a failed MOD5 upload, this method only restores the cursor.
                    Cursor.Current = Cursors.Default
                End If
            ElseIf UploadResult = 1 Then
                m_form.VerLastPubFAS = m_form.Version
                Save()
            End If
        End If
        IO.File.Delete(MODfile)
    End Sub


    Sub ExportToNOS5()
        Dim defResp As MsgBoxResult = Globals.MFDMsgBox(String.Format(rm.GetString("FAS_UploadToMFServer"), rm.GetBrandedString("ProductFamily")), MsgBoxStyle.YesNoCancel)

        If defResp = MsgBoxResult.Cancel Then
            Exit Sub
        ElseIf defResp = MsgBoxResult.Yes Then

            ' First we need to make sure that the form has been uploded to MS
            If Not UploadMFForm() Then    ' they wanted to upload, but the upload
                Exit Sub    ' did not succeed - bail now
            End If

            ' 2016-08-25: Changed how updated_at timestamp is stored on FAS.  (In short, it's now the updated_at
            ' value from MFS rather than MID.  As a result, if form has been uploaded to FAS, but MID's
            ' version of updated_at is more recent than FAS's, want to force update, even if VerID matches.
            m_form.VerLastPubFAS = ""    ' 2016-08-25
            Save()
        End If

        'Not sure the Temp file will be the right choice here
        Dim MODfile As String = IO.Path.GetTempFileName()
        If Not ExportMFForm(MODfile, False) Then
            IO.File.Delete(MODfile)
            Exit Sub
        End If

        ' 3 upload the files
        Dim dlgUpld As New NOSUpload
        If dlgUpld.ShowDialog = DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            Dim x As New HPFAS

            ' Here the version is recorded and saved only when UploadToNOS5 succeeds.
            If x.UploadToNOS5(dlgUpld.TBFASServer.Text, "80", MODfile, m_form.FormID, m_form.Version) Then
                m_form.VerLastPubFAS = m_form.Version
                Save()
                Cursor.Current = Cursors.Default
                Globals.MFDMsgBox(String.Format(rm.GetString("NOS_UploadSuccess"), rm.GetBrandedString("ProductFamily")), MsgBoxStyle.Information)
            Else
                Cursor.Current = Cursors.Default
            End If
        End If
        IO.File.Delete(MODfile)
    End Sub

    ' THIS FUNCTION AUTOMATICALLY HIDES THE PALETTE WINDOWS
    Sub HidePalette()
        ' Collapsing also needs the splitter moved to the full height first. ShowPalette then sets
        ' its own distance.
        SplitContainer2.SplitterDistance = SplitContainer2.Height
        SplitContainer2.Panel2Collapsed = True
    End Sub


    ' THIS FUNCTION AUTOMATICALLY SHOWS THE DATA PALETTE, BUT DOESN'T REQUIRE THE USER TO RE-ENABLE WINDOW BY USING MENU
    Sub ShowPalette()
        ' Height / 3 is floating division, rounded when assigned. A height of 500 gives 167.
        SplitContainer2.SplitterDistance = SplitContainer2.Height / 3
        SplitContainer2.Panel2Collapsed = False
    End Sub


#Region "Menu commands for Attributes"
    ' Handles the loading of an ODM files, which provides meta data for attributes
    Sub LoadCDISC_XML()
        Dim odmPalette As New CDISCDataPalette

        ' Both geometry preferences must be set before anything is loaded or replaced.
        If m_form.DPrefs.CTGeometry = "" Then
            Globals.MFDMsgBox(rm.GetString("Err_NoCTGeometry"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If m_form.DPrefs.CBGeometry = "" Then
            Globals.MFDMsgBox(rm.GetString("Err_NoCBGeometry"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim curDataPalette As CDISCDataPalette = Nothing

        For Each curDP As DataPalette In m_form.DataPalettes
            If TypeOf curDP Is CDISCDataPalette Then
                ' Every existing CDISC palette asks the user. No on any of them aborts the load.
                ' If Yes is given for several, only the last one is replaced.
                Dim msgBoxResponse As MsgBoxResult = Globals.MFDMsgBox(rm.GetString("Replace_CDISCDataPalette_Question"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, rm.GetString("Replace_DataPalette"))
                If msgBoxResponse = MsgBoxResult.Yes Then
                    Dim aCDISCdataPalette As CDISCDataPalette = curDP
                    curDataPalette = aCDISCdataPalette

                Else
                    'exit sub the whole thing if they say no.
                    Exit Sub
                End If
            End If
        Next

        If curDataPalette IsNot Nothing Then
            ' hold properties of the data palette so they are not lost
            odmPalette.AutoExport = curDataPalette.AutoExport
            odmPalette.ExportFilename = curDataPalette.ExportFilename
            odmPalette.Scope = curDataPalette.Scope
            ' The old palette is removed later, only once the new one has been built.
        End If

        Dim ofd As New OpenFileDialog
        ofd.RestoreDirectory = True
        ofd.Filter = rm.GetString("xml_files")

        Dim tryRead As String = RegMgr.ReadDir("OpenCDISC_XML")
        If tryRead <> "" Then
            ofd.InitialDirectory = tryRead
        End If


        Dim xmlParse As New CDISC_DataPalette.CDISC_XMLparser
        Dim odmData As New CDISC_DataPalette.OperationalDataModel
        Dim paletteCreator As New CDISCPaletteCreator
        Dim popOdmTree As New CDISC_DataPalette.ODMtree
        Dim CDISCcaseReport As New CDISC_DataPalette.CaseReportForm


        Try
            If ofd.ShowDialog = DialogResult.OK Then

                Dim tmp As String = Globals.GetLongName(ofd.FileName)
                RegMgr.WriteDir("OpenCDISC_XML", tmp)

                ' deal with the fact that the filter for this dlog is all files.
                ' But, if the file isn't xml, return without doing anything
                If tmp.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) = False Then
                    Globals.MFDMsgBox(rm.GetString("Non_CDISCodmFile"), MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

                ' instantiate the OperationalDataModel stuff
                odmData = xmlParse.parse(tmp)

                If odmData Is Nothing Then
                    Globals.MFDMsgBox(rm.GetString("Err_Parse_CDISCodm"), MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

                ' pass the odm file to the tree for display purposes
                popOdmTree.odm = odmData

                ' Exit sub if they click cancel on the popOdmTree form
                If popOdmTree.ShowDialog = DialogResult.OK And Not CDISC_DataPalette.ODMtree.SelectedCRF Is Nothing Then
                    CDISCcaseReport = CDISC_DataPalette.ODMtree.SelectedCRF
                Else
                    Exit Sub
                End If

                ' Remove those goofy OID prefixes before we set up the data palette.
                TrimIG_OIDs(True, CDISCcaseReport)

                odmPalette = paletteCreator.DP_creator(CDISCcaseReport)
                If curDataPalette IsNot Nothing Then
                    ' restore the properties held from the replaced data palette
                    odmPalette.AutoExport = curDataPalette.AutoExport
                    odmPalette.ExportFilename = curDataPalette.ExportFilename
                    odmPalette.Scope = curDataPalette.Scope
                    RemoveDataPalette(curDataPalette, False)
                End If
                odmPalette.ODM = odmData    'Need to let the data palette know what the ODM is that encompases the patttern

                ' Put the odm file in the mfd file
                Dim ad As New MFAttachmentData()
                ad.LoadData(tmp)              ''This moves the odm to the mfd's folder file
                ad.Name = IO.Path.GetFileName(tmp)
                ad.Internal = True
                ad.Locked = True
                m_form.AddAttachmentData(ad)

                ' This ID ties the palette to the ODM file stored in the form.
                odmPalette.AttachmentID = ad.ID

                ' display the new form
                Dim datapaletteDialog As New DataPaletteDlg
                ' The dialog is tracked in _DataPaletteWindows. DataPaletteClosed is handed each
                ' one when it closes.
                _DataPaletteWindows.Add(datapaletteDialog)
                datapaletteDialog.Form = m_form
                datapaletteDialog.DataPalette = odmPalette
                datapaletteDialog.FormView = Me

                AddHandler datapaletteDialog.FormClosed, AddressOf Me.DataPaletteClosed
                m_form.DataPalettes.Add(odmPalette)
                datapaletteDialog.Show(Me)

                BringRequiredODMHiddenFields(CDISCcaseReport, odmData)

            Else
                Exit Sub
            End If
        Catch ex As Exception
            Globals.MFDMsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

#End Region


End Class
