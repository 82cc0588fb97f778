Imports System.Xml
Imports AxPOLARDRAW20Lib
Imports TalroVel.ElroVel.ElroVelComponent
Imports TalroVel.ElroVel.Storage

Partial Public Class FormView
    Inherits System.Windows.Forms.Form
    'This contains implementation for the ElroVel Designer.  IT IS A PARTIAL CLASS
    'AND IS ADDITIVE WITH THE FORMSERVER.  THIS WAY WE HAVE ONE FORM LIBRARY -- BOTH
    'since essentially designer is the superset that includes server browsing

    Private Function BuildPDFForm(ByVal strFilename As String, ByVal bFAS As Boolean, ByVal bInsertDLD As Boolean, ByRef frmStatus As FrmUploadStatus) As Boolean

        Dim avDoc As Acrobat.CAcroAVDoc
        Dim pdfDoc As Acrobat.CAcroPDDoc
        Dim fasOps As New HPFAS
        Dim formFields As AFORMAUTLib.Fields
        Dim formsApp As AFORMAUTLib.AFormApp
        Dim strDLDfile As String
        Dim strFormCopy As String

        'check if we need to insert a DLD page
        If bInsertDLD Then
            If Not frmStatus Is Nothing Then
                frmStatus.lblStatus.Text = rm.GetString("PDFStatus_InsertingDLD")
                frmStatus.lblStatus.Update()
            End If
            ' The blank DLD file is chosen by page count, so a 3-page form uses fdk_blank3.pdf.
            ' One such file must exist for every page count exported.
            strDLDfile = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & "fdk_blank" & m_form.PageCount & ".pdf"

            ' The caller's file is first copied aside, because the next step overwrites it with
            ' the blank DLD file.
            strFormCopy = System.IO.Path.GetTempFileName()
            Try
                System.IO.File.Copy(strFilename, strFormCopy, True)
            Catch excp As Exception
                MFDMsgBox(String.Format(rm.GetString("Err_PDFCopyFile"), strFilename, strFormCopy, excp.ToString))
                Return False
            End Try
            Try
                System.IO.File.Copy(strDLDfile, strFilename, True)
            Catch ioexcp As IO.IOException
                MFDMsgBox(String.Format(rm.GetString("Err_FileToPDFFailed_IO"), strDLDfile, strFilename, ioexcp.Message), MsgBoxStyle.Critical)
                DumpException(ioexcp)
                Return False
            Catch excp As Exception
                MFDMsgBox(String.Format(rm.GetString("Err_PDFCopyFile"), strDLDfile, strFilename, excp.ToString))
                DumpException(excp)
                Return False
            End Try
            ' The form ID and version are stamped into the blank copy before Acrobat opens it.
            fasOps.AdjustFormID(strFilename, m_form.FormID, m_form.Version)
            avDoc = CreateObject("AcroExch.AVDoc")
            avDoc.Open(strFilename, "")

            pdfDoc = avDoc.GetPDDoc
            Dim formAvDoc As Acrobat.CAcroAVDoc
            Dim formPdDoc As Acrobat.CAcroPDDoc
            formAvDoc = CreateObject("AcroExch.AVDoc")
            formAvDoc.Open(strFormCopy, "")
            formPdDoc = formAvDoc.GetPDDoc
            ' Inserting at -1 puts the form's pages ahead of the blank DLD pages. The form pages
            ' keep indexes 0 to PageCount-1, and the later delete can remove the upper half.
            pdfDoc.InsertPages(-1, formPdDoc, 0, formPdDoc.GetNumPages, 0)

            ' Save(1, ...) does a full save. The temp document is then closed with 1, so Acrobat
            ' does not prompt to save it.
            pdfDoc.Save(1, strFilename)
            formAvDoc.Close(1)
            ReleaseComObject(formAvDoc)
            ReleaseComObject(formPdDoc)
            If Not frmStatus Is Nothing Then
                frmStatus.pbStatus.PerformStep()
            End If
        Else
            avDoc = CreateObject("AcroExch.AVDoc")
            avDoc.Open(strFilename, "")
            pdfDoc = avDoc.GetPDDoc
            avDoc.BringToFront()
        End If

        Try
            formsApp = CreateObject("AFormAut.App")
            formFields = formsApp.Fields
            ' m_form fills the Acrobat field collection from the scratch drawing control. The
            ' AFormAut app is released once the fields are built.
            m_form.BuildPDFForm(formFields, m_scratchPD, frmStatus)
            ReleaseComObject(formsApp)

            If bInsertDLD Then
                'add DLD annotations
                If Not frmStatus Is Nothing Then
                    frmStatus.lblStatus.Text = rm.GetString("PDFStatus_InsertingDLD")
                    frmStatus.lblStatus.Update()
                End If

                fasOps.CopyDLDAnnotations(pdfDoc, m_form)

                'actuate the changes
                pdfDoc.Save(1, strFilename)
                ' The copied annotations are saved and the document closed before reopening, so
                ' the page deletion works on the file that already holds them.
                avDoc.Close(1)
                ReleaseComObject(avDoc)
                ReleaseComObject(pdfDoc)

                'reopen the new form and delete the temp pages
                avDoc = CreateObject("AcroExch.AVDoc")
                avDoc.Open(strFilename, "")

                pdfDoc = avDoc.GetPDDoc
                ' After InsertPages the file holds the form's own pages followed by the blank DLD
                ' pages, so deleting zero-based pages PageCount to PageCount*2-1 drops the blanks.
                ' With 3 pages that removes pages 3 to 5 of 6. This only works if the blank file
                ' has exactly PageCount pages.
                Dim pgCnt As Integer = pdfDoc.GetNumPages

                ' Make sure all the pages are being deleted.
                pdfDoc.DeletePages(m_form.PageCount, m_form.PageCount * 2 - 1)

                If Not frmStatus Is Nothing Then
                    frmStatus.pbStatus.PerformStep()
                End If
            End If
            If Not frmStatus Is Nothing Then
                frmStatus.lblStatus.Text = rm.GetString("PDFStatus_Saving")
                frmStatus.lblStatus.Update()
            End If
            'actuate the changes
            pdfDoc.Save(1, strFilename)
            avDoc.Close(1)

            ReleaseComObject(avDoc)
            ReleaseComObject(pdfDoc)
            If Not frmStatus Is Nothing Then
                frmStatus.pbStatus.PerformStep()
            End If
        Catch ex As Exception
            ' The error is shown and the caller told that the PDF was left incomplete.
            MFDMsgBox(String.Format(rm.GetString("Err_FileToPDFFailed_AcroExch"), ex.Message), MsgBoxStyle.Critical)
            DumpException(ex)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Writes the current form to an XML file in MFT format
    ''' </summary>
    ''' <param name="xfile">XML file to write form in MFT format to</param>
    ''' <remarks></remarks>
    Private Function WriteMFForm(ByRef xfile As XmlTextWriter, ByRef frmStatus As FrmUploadStatus, ByVal wpfExport As Boolean) As Boolean
        xfile.Indentation = 4
        xfile.Formatting = Formatting.Indented
        ' A missing, empty or zero resolution falls back to 300 and is written back, so the registry
        ' holds a value after the first export.
        Dim res As Long = Val(RegMgr.ReadStrValue("MFTImageResolution", ""))
        If res = 0 Then
            res = 300
            RegMgr.WriteStrValue("MFTImageResolution", res, "")
        End If
        Dim useTiff As Boolean = False
        ' Only "1" turns on TIFF output. An empty value is stored as "0".
        Dim tiff As String = RegMgr.ReadStrValue("MFTUseTIFF", "")
        If tiff = "" Then
            tiff = "0"
            RegMgr.WriteStrValue("MFTUseTIFF", tiff, "")
        End If
        If tiff = "1" Then
            useTiff = True
        End If

        Dim xPDFAttachmentList As New ArrayList
        ' The PDF attachments created here are removed again after writing. They end up in the
        ' exported file but not in the open form. A failed check closes the writer and fails the
        ' export.
        If Not CheckForPDFDatatpaths(xPDFAttachmentList) Then
            xfile.Close()
            Return False
        End If

        m_form.WriteXML(xfile, m_scratchPD, res, useTiff, frmStatus, wpfExport)
        ' The writer is closed here, so the caller must not write to it afterwards.
        xfile.Close()

        For Each data As String In xPDFAttachmentList
            m_form.RemoveAttachmentData(data)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Checks form for any datapaths of type PDF and re-exports if necessary; returns true if all PDF datapaths are processed successfully
    ''' </summary>
    ''' <param name="xPDFAttachmentList">A list that will be populated with all attachments loaded for PDF datapaths</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckForPDFDatatpaths(ByRef xPDFAttachmentList As ArrayList) As Boolean
        Dim hasVectorDatapaths As Boolean = False
        For Each datapath As MFDatapath In m_form.Datapaths
            If datapath.PDFType = MFDatapath.PDFTypeEnum.Vector Then
                hasVectorDatapaths = True
            End If
        Next

        If hasVectorDatapaths And (AcrobatPrintDriverName = "") Then ' Can only do vector graphics for MFT and dpk file with the Acrobat PDF Writer.
            MFDMsgBox(rm.GetString("Err_ExportMFTWithPDFs"), MsgBoxStyle.Exclamation)
            Return False
        End If

        'Look for PDF datapaths
        For Each datapath As MFDatapath In m_form.Datapaths
            If datapath.Type = MFDatapath.DPType.PDF AndAlso datapath.PDFType = MFDatapath.PDFTypeEnum.Vector Then
                'create the actual PDF file
                Dim tmpfname As String = System.IO.Path.GetTempFileName()
                ' GetTempFileName creates an empty file. It is deleted, and only its name is
                ' reused with a .pdf extension for ExportPDF.
                System.IO.File.Delete(tmpfname)
                tmpfname = tmpfname & ".pdf"
                Dim tmpPageList As ArrayList = Nothing
                Dim errors As String = ""
                ' The first datapath with an invalid page range stops the check, and the method
                ' returns False.
                If Not MFDatapath.ValidatePDFPageRange(datapath.PDFPageRange, m_form, tmpPageList, errors) Then
                    MFDMsgBox(rm.GetString("Err_CreatePDFDatapath") & vbCr & errors, MsgBoxStyle.Exclamation)
                    Return False
                End If
                Try
                    Me.ExportPDF(False, False, False, tmpfname, tmpPageList)
                Catch ex As Exception
                    MFDMsgBox(String.Format(rm.GetString("Err_ExportMFTWithPDFsFailed"), ex.Message), MsgBoxStyle.Exclamation)
                    Return False
                End Try
                ' Any earlier attachment of this datapath is dropped before the new one replaces
                ' it, so each datapath points to at most one attachment.
                If datapath.PDFAttachmentID <> "" Then
                    m_form.RemoveAttachmentData(datapath.PDFAttachmentID)
                    datapath.PDFAttachmentID = ""
                End If

                'load the PDF attachment data pointing to it
                Dim data As New MFAttachmentData
                ' If LoadData fails, the datapath is left with an empty PDFAttachmentID. The temp
                ' file is deleted either way.
                If data.LoadData(tmpfname) Then
                    datapath.PDFAttachmentID = data.ID
                    'keep track of the attachments we create so we can remove them later
                    xPDFAttachmentList.Add(data.ID)

                    data.Locked = True
                    m_form.AddAttachmentData(data)
                End If
                System.IO.File.Delete(tmpfname)
            End If
        Next
        Return True
    End Function

    Public Sub ExportFieldReport(ByRef filename As String)
        Dim rep As New FieldReport
        If Not rep.Export(filename, m_form) Then
            MFDMsgBox(rm.GetString("Err_FieldReportExportFailed"))
        End If
    End Sub

    Public Sub ExportHTMLForm(ByRef filename As String)
        Dim html As New HTMLForm
        If Not CommitVectorRepresentations() Then Return
        If Not html.Export(filename, m_form, m_scratchPD, m_form.DPrefs) Then
            MFDMsgBox(rm.GetString("Err_HTMLFormExportFailed"))
        End If
    End Sub

    Private Sub CreateXFDDataMap(ByVal palette As DataPalette, ByVal path As MFDatapath)
        For Each page As DataPalettePage In palette.Pages
            For Each item As DataPaletteItem In page.Items
                ' FormControlID 0 marks a palette item bound to no form control, and such items
                ' get no mapping.
                If item.FormControlID <> 0 Then
                    If item.Image <> "" Then
                        'this is an image
                        Dim im As New MFImagemap
                        im.MiField = m_form.GetFormControlByID(item.FormControlID).Name
                        ' Custom field names take the form "page.item", so page Patient with item
                        ' Photo gives Patient.Photo.
                        im.CustField = page.Name & "." & item.Image
                        im.Type = MFImagemap.IMType.Field
                        ' Image fields are always exported as 300 dpi PNG blobs, whatever the
                        ' MFTImageResolution setting.
                        im.Resolution = 300
                        im.Format = MFImagemap.IMFormat.PNG
                        im.OutputType = MFImagemap.IMOutputType.Blob
                        path.Imagemaps.Add(im)
                    ElseIf item.SubItems.Count = 0 Then
                        Dim dm As New MFDatamap
                        dm.MiField = m_form.GetFormControlByID(item.FormControlID).Name
                        dm.CustField = page.Name & "." & item.Name
                        path.Datamaps.Add(dm)
                    Else
                        Dim ind As Int32 = 0
                        For Each xsubitem As DataPaletteItem In item.SubItems
                            Dim dm As New MFDatamap
                            ' Sub-items are matched to checkboxes by position. The palette's
                            ' sub-item order must match the group's checkbox order, and the
                            ' control must be an MFCheckboxGroup or CType throws.
                            dm.MiField = CType(m_form.GetFormControlByID(item.FormControlID), MFCheckboxGroup).Checkboxes(ind).Name
                            dm.CustField = page.Name & "." & xsubitem.Name
                            path.Datamaps.Add(dm)
                            ind += 1
                        Next
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub CreateCDISCodmDataMap(ByVal palette As DataPalette, ByVal path As MFDatapath)
        ' Null page or item lists are skipped rather than treated as errors.
        If Not palette.Pages Is Nothing Then

            For Each page As DataPalettePage In palette.Pages
                If Not page.Items Is Nothing Then

                    For Each item As DataPaletteItem In page.Items
                        'For CDISC odm, we don't export subitems or fields meant for Markup Region PopUps
                        If item.FormControlID <> 0 AndAlso item.SubItems.Count = 0 Then
                            Dim dm As New MFDatamap
                            dm.MiField = m_form.GetFormControlByID(item.FormControlID).Name
                            dm.CustField = page.Name & "." & item.Name
                            dm.GroupID = item.Group     'is important for when you export data from a form to CDISC format (in anoter program, for example)
                                                        ' such that the data collectors know which group a datamap maps to.
                            path.Datamaps.Add(dm)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    Private Sub CreateDataPathsFromDataPalettes()
        For Each palette As DataPalette In m_form.DataPalettes
            If palette.AutoExport Then
                Dim path As New MFDatapath
                If TypeOf palette Is XFDDataPalette Then
                    'this is the WPF datapath.  We need to generate the datamappings.
                    Dim sAttach As MFAttachmentData
                    sAttach = Nothing
                    ' The lookup keeps the last matching attachment. The palette must reference an
                    ' existing attachment, because sAttach.ID is read without a check.
                    For Each att As MFAttachmentData In m_form.AttachmentData
                        If att.ID = palette.AttachmentID Then
                            sAttach = att
                        End If
                    Next
                    path.PDFAttachmentID = sAttach.ID
                    CreateXFDDataMap(palette, path)
                    path.Name = rm.GetString("DPType_WorkplaceForms") & " (" & sAttach.Name & ")"
                    path.Type = MFDatapath.DPType.WorkplaceForms
                ElseIf TypeOf palette Is XSDDataPalette Then
                    path.Name = rm.GetString("DPType_XPath") & " (" & palette.Name & ")"
                    path.Type = MFDatapath.DPType.XPath
                ElseIf TypeOf palette Is CDISCDataPalette Then
                    Dim sAttach As MFAttachmentData
                    sAttach = Nothing
                    For Each att As MFAttachmentData In m_form.AttachmentData
                        If att.ID = palette.AttachmentID Then
                            sAttach = att
                        End If
                    Next
                    path.PDFAttachmentID = sAttach.ID
                    CreateCDISCodmDataMap(palette, path)
                    path.Name = rm.GetString("DPType_CDISC_ODM") & " (" & palette.Name & ") "
                    path.Type = MFDatapath.DPType.CDISC
                End If
                If Not palette.ExportFilename.Equals(String.Empty) Then
                    path.DatabaseName = palette.ExportFilename
                End If

                path.Scope = palette.Scope
                m_form.Datapaths.Add(path)
                ' Recording the new path ID on the palette is what lets
                ' RemoveDataPathsFromDataPalettes take these temporary datapaths out again.
                palette.DataPathID = path.ID
            End If
        Next
    End Sub

    Private Sub RemoveDataPathsFromDataPalettes()
        For Each palette As DataPalette In m_form.DataPalettes
            If palette.DataPathID <> "" Then
                Dim tdp As MFDatapath = Nothing
                For Each xdp As MFDatapath In m_form.Datapaths
                    If xdp.ID = palette.DataPathID Then
                        tdp = xdp
                    End If
                Next
                palette.DataPathID = 0
                ' The match is removed only after the loop, because removing from Datapaths while
                ' enumerating it would throw.
                If Not tdp Is Nothing Then
                    m_form.Datapaths.Remove(tdp)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes EPS files of the form pages
    ''' </summary>
    Private Function CreateEPSFiles() As Boolean
        Dim pageSettingsBackup As Drawing.Printing.PageSettings = Nothing
        Try
            'Backup the printer settings
            pageSettingsBackup = m_PrintDoc.DefaultPageSettings
            Me.PageSetup(False)

            ' StandardPrintController prints without showing the progress dialog.
            m_PrintDoc.PrintController = New System.Drawing.Printing.StandardPrintController
            Dim epsPrinterName As String = RegMgr.ReadStrValue("EPSPrinter", "")
            ' Without a configured EPS printer nothing is printed. The page settings are restored
            ' and the export is refused.
            If epsPrinterName Is Nothing OrElse epsPrinterName = "" Then
                m_PrintDoc.DefaultPageSettings = pageSettingsBackup
                Return False
            End If
            m_PrintDoc.PrinterSettings.PrinterName = RegMgr.ReadStrValue("EPSPrinter", "")
            Dim portType As Type = GetType(Drawing.Printing.PrinterSettings)
            m_PrintDoc.PrinterSettings.PrintToFile = True

            ' PrinterSettings has no public member for the output file, so its private outputPort
            ' field is set by reflection. PrintToFile must be True for that port to be used.
            Dim info As System.Reflection.FieldInfo = portType.GetField("outputPort", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

            m_PrintDoc.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages
            Dim page As Integer = 1
            For Each xpage As MFFormPage In m_form.Pages
                m_PrintDoc.PrinterSettings.FromPage = page
                m_PrintDoc.PrinterSettings.ToPage = page
                ' Each page is printed as its own job to its own temp .eps file. FromPage, ToPage
                ' and _PrintPageList all hold this one 1-based page number.
                Dim ztmp As String = System.IO.Path.GetTempFileName
                Dim zfile As String = ztmp & ".eps"
                If info Is Nothing Then m_PrintDoc.PrinterSettings.PrintFileName = zfile Else info.SetValue(m_PrintDoc.PrinterSettings, zfile) ' Mono has no outputPort
                _PrintPageList = New ArrayList
                _PrintPageList.Add(page)
                m_PrintDoc.Print()
                page += 1

                'Read in the eps data
                Dim EPSfs As New IO.FileStream(zfile, IO.FileMode.Open, IO.FileAccess.Read)
                Dim lng As Integer = EPSfs.Length
                Dim EPSBytes(lng - 1) As Byte
                EPSfs.Read(EPSBytes, 0, lng)
                EPSfs.Close()
                System.IO.File.Delete(ztmp)
                xpage.EPSData = EPSBytes
            Next
            _PrintPageList = Nothing
            m_PrintDoc.DefaultPageSettings = pageSettingsBackup
            Me.PageSetup(False)
            ' A fresh PrintDocument replaces the one whose printer settings were changed for EPS
            ' output.
            m_PrintDoc = New Drawing.Printing.PrintDocument()
            Return True
        Catch ex As Exception
            If pageSettingsBackup Is Nothing Then
            Else
                m_PrintDoc.DefaultPageSettings = pageSettingsBackup
            End If
            ' As on success, the page list is cleared and the EPS printer settings are dropped.
            _PrintPageList = Nothing
            m_PrintDoc = New Drawing.Printing.PrintDocument()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exports the form in MFT format
    ''' </summary>
    ''' <param name="filename">Name of MFT file to save</param>
    ''' <returns>True if successful; false otherwise</returns>
    ''' <remarks></remarks>
    Public Function ExportMFForm(ByRef filename As String, wpfExport As Boolean) As Boolean
        If Not CommitVectorRepresentations() Then Return False ' the pages are written from their stored drawings
        Dim frmStatus As New FrmUploadStatus
        frmStatus.Owner = Me
        frmStatus.Show()
        frmStatus.lblStatus.Text = String.Format(rm.GetString("MFTStatus_Export"), rm.GetBrandedString("ProductFamily")) 'if this string is ever modified, OpenFile method 'needs to be updated with new string.
        frmStatus.lblStatus.Update()
        frmStatus.pbStatus.Minimum = 0
        ' The bar's maximum is 3 plus the page count. This method takes four steps itself and
        ' passes frmStatus on to the writer.
        frmStatus.pbStatus.Maximum = 3 + m_form.PageCount
        frmStatus.pbStatus.Step = 1
        frmStatus.pbStatus.PerformStep()

        Cursor.Current = Cursors.WaitCursor
        PBSaveIcon.Visible = True
        PBSaveIcon.Update()

        ' Every field named by a validation rule must exist on the form. The first missing one
        ' aborts the export before anything is written.
        For Each rule As MFValidationRule In m_form.ValidationRules
            For Each fname As String In rule.RelevantFields
                If (m_form.GetFormControlByName(fname) Is Nothing) Then
                    Dim strShowWarning As String = rm.GetString("ValidationRule_MissingField")
                    strShowWarning = String.Format(strShowWarning, rule.ID, fname)
                    MFDMsgBox(strShowWarning, MsgBoxStyle.Exclamation, rm.GetString("ValidationRule_MissingField_Title"))
                    frmStatus.Close()
                    Cursor.Current = Cursors.Default
                    Return False
                End If
            Next
        Next

        'check to see if we need to try to recompile the script for export
        If Not m_form.Script Is Nothing Then
            Dim errors As String = ""
            ' A script that fails to compile aborts the export before any file is created.
            If Not m_form.Script.Compile(m_form, errors, True) Then
                frmStatus.Close()
                MFDMsgBox(rm.GetString("Err_ScriptCompileFailed"), MsgBoxStyle.Exclamation)
                Cursor.Current = Cursors.Default
                Return False
            End If
        End If

        'and for script watermark
        If Not m_form.ScriptWM Is Nothing Then
            Dim errors As String = ""
            If Not m_form.ScriptWM.Compile(m_form, errors, True) Then
                frmStatus.Close()
                MFDMsgBox(rm.GetString("Err_ScriptWMCompileFailed"), MsgBoxStyle.Exclamation)
                Cursor.Current = Cursors.Default
                Return False
            End If
        End If

        'make the Eps for Print on demand
        Dim EpsErrString As String = ""
        Dim EpsErrFileList As String = ""
        ' EPS data is only generated for print-on-demand forms, and a failure there aborts the
        ' export.
        If m_form.POD Then
            If Not Me.CreateEPSFiles() Then
                frmStatus.Close()
                Dim outstr As String = String.Format(rm.GetString("Err_EPSFiles"), EpsErrFileList, EpsErrString)
                MFDMsgBox(outstr, MsgBoxStyle.Exclamation)
                Cursor.Current = Cursors.Default
                Return False
            End If
        End If

        'Create datapaths
        Me.CreateDataPathsFromDataPalettes()

        'Validate page ranges of pdf datapaths
        For Each path As MFDatapath In m_form.Datapaths
            ' The validation result is not checked here. The call is used to fill PDFPageList for
            ' every PDF datapath, including those just generated from palettes.
            If path.Type = MFDatapath.DPType.PDF Then
                Dim errors As String = ""
                MFDatapath.ValidatePDFPageRange(path.PDFPageRange, m_form, path.PDFPageList, errors)
            End If
        Next
        frmStatus.pbStatus.PerformStep()

        'Save the form
        Dim xfile As XmlTextWriter
        Try
            Dim utf8WithoutBOM As New System.Text.UTF8Encoding(False)
            xfile = New XmlTextWriter(filename, utf8WithoutBOM)
            'additional parameter of encoder object 'utf8WithoutBOM' creates UTF-8 file without BOM signature. 
        Catch ex As UnauthorizedAccessException
            Me.RemoveDataPathsFromDataPalettes()
            frmStatus.Close()
            MFDMsgBox(rm.GetString("Err_FileExportReadOnly"), MsgBoxStyle.Critical)
            Return False
        Catch ex As Exception
            Me.RemoveDataPathsFromDataPalettes()
            frmStatus.Close()
            MFDMsgBox(String.Format(rm.GetString("Err_FileExportFailed"), ex.ToString), MsgBoxStyle.Critical)
            Return False
        Finally
            ' This Finally also runs on success, so the save icon is hidden before the write
            ' starts.
            PBSaveIcon.Visible = False
            Cursor.Current = Cursors.Default
        End Try
        frmStatus.pbStatus.PerformStep()
        Try
            ' The Finally removes the palette-generated datapaths whether writing succeeds or
            ' fails.
            If Not WriteMFForm(xfile, frmStatus, wpfExport) Then
                frmStatus.Close()
                Return False
            End If
        Catch ex As Exception
            frmStatus.Close()
            MFDMsgBox(String.Format(rm.GetString("Err_FileExportFailed"), ex.ToString), MsgBoxStyle.Critical)
            DumpException(ex)
            Return False
        Finally
            'Remove datapaths again
            Me.RemoveDataPathsFromDataPalettes()
            PBSaveIcon.Visible = False
            Cursor.Current = Cursors.Default
        End Try
        frmStatus.pbStatus.PerformStep()
        frmStatus.Close()
        Return True
    End Function

    Public Function UploadMFForm() As Boolean
        Dim servup As New ServerUpload
        ' Cancelling the dialog or a failed export still returns True. Only a failed SubmitRequest
        ' returns False.
        If servup.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            Dim uploader As New Uploader
            Dim tmpFname As String = System.IO.Path.GetTempFileName()
            Dim wpfExport As Boolean = False 'This causes PDF datapaths to be exported XFA style
            ' ExportMFForm overwrites the empty temp file created by GetTempFileName.
            If ExportMFForm(tmpFname, wpfExport) Then
                Dim uploadstatus As New FrmUploadStatus
                uploadstatus.pbStatus.Minimum = 0
                uploadstatus.pbStatus.Maximum = 3
                uploadstatus.pbStatus.Step = 1
                uploadstatus.Show()
                uploadstatus.lblStatus.Text = rm.GetString("UploadStatus_Preparing")
                uploadstatus.lblStatus.Update()
                uploadstatus.pbStatus.PerformStep()
                uploadstatus.lblStatus.Text = rm.GetString("UploadStatus_Uploading")
                uploadstatus.lblStatus.Update()
                uploadstatus.pbStatus.PerformStep()
                ' On success the form's version is taken from the server's major version.
                If uploader.SubmitRequest(servup.Username, servup.Password, tmpFname) Then
                    ' Update the version info used on the Page 1 ribbon.
                    m_form.Version = uploader.MajorVersion
                    ' Ditto for the MFDM version information.
                    MFDMsgBox(String.Format(rm.GetString("Form_version_updated"), m_form.Version))
                Else
                    'delete the temp file that got created before
                    'we opened the status.
                    Try
                        System.IO.File.Delete(tmpFname)
                    Catch ex As Exception
                    End Try
                    uploadstatus.Close()
                    Return False
                End If

                uploadstatus.pbStatus.PerformStep()
                System.IO.File.Delete(tmpFname)

                Cursor.Current = Cursors.Default
                uploadstatus.Close()
            End If
        End If
        Return True
    End Function

    Private Function LoadPDRepresentation() As Boolean
        ' Modified to store shapeID->formControl mappings in separate hash tables for each page.
        ' That's because ShapeIDs are not unique within a form, but are within a page.

        If Not m_formPage.LoadVectorRepresentation(Me.PDCtl) Then Return False

        ' m_shapeToControl holds one Hashtable per page number, and the entry for the current page
        ' must already exist. It is cleared and rebuilt from this page's controls.
        Dim xMap As Hashtable = m_shapeToControl(m_form.PageNum)

        xMap.Clear()
        For x As Integer = 0 To m_formPage.ControlList.Count - 1
            Dim fc As MFFormControl = m_formPage.ControlList(x)
            ' Hashtable.Add throws if two controls on the same page share a ShapeID.
            xMap.Add(fc.ShapeID, fc)
            ' Now that we have a mapping, lock the shape if it has an assoc. control
            ' that's locked.
            FormLock_LockShapeItem(m_form.PageNum, fc)
        Next

        Return True
    End Function

End Class
