' Handles the form designer's view, page, save and PDF-export operations: inserting images as
' picture-filled shapes, toggling the grid, ruler and guides, zooming, inserting and deleting
' pages, validating, saving, and exporting to PDF. Loaded page drawing controls sit in m_PDCtls,
' with m_shapeToControl beside them, both keyed by page index, and page insertion and deletion
' re-key both maps in step. CommitVectorRepresentations copies each loaded control's drawing into
' its page's bytes; saving calls it before serializing and export calls it before printing. Saving
' writes a gzip-compressed serialization to a numbered backup file and replaces the target only
' after that file is complete, under a named mutex. Export prints to PostScript through the
' Acrobat driver, distils it, optionally builds form fields, and copies the PDF to the chosen
' path.
Option Strict Off
Option Explicit On


Imports TalroVel.MiForms.CDISC

Imports POLARDRAW20Lib
Imports stdole
Imports ACRODISTXLib
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading

Imports System.Text.RegularExpressions
Imports TalroVel.MiForms.Designer.Utilities
Imports TalroVel.MiForms.Designer.ExpBuilder

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

#Region "Class-Level Declarations"

#End Region


#Region "Insert Picture Support"
    'Added this code for image insertion

    Public Sub AddPicture(ByVal x As Integer, ByVal y As Integer, Optional ByVal strFilename As String = "")

        ' An empty strFilename falls back to m_strPictureFilename. Rendering is paused, resumed
        ' and the directory is remembered only when m_strPictureFilename is set, so a call with an
        ' explicit file name and no pending picture changes none of these.
        Dim bm As Bitmap
        Dim pic As StdPicture
        Dim shp As Shape

        ' Any failure below, including a file the Bitmap constructor cannot read, jumps to
        ' ErrHandler.
        On Error GoTo ErrHandler


        Cursor.Current = Cursors.WaitCursor

        If strFilename = "" Then
            strFilename = m_strPictureFilename
        End If


        bm = New Bitmap(strFilename)
        If Not m_strPictureFilename Is Nothing Then
            Me.PDCtl.EnableRendering = False
        End If


        'Add PDImage to the collection and insert image into it
        BeginUndoStep()
        ' The shape starts as a 100-unit placeholder square at (x, y) and is resized to the image
        ' on the next two lines.
        shp = PDCtl.ActivePage.Shapes.Add(polShapeType.polShapeArt, x, y, x + 100, y + 100)
        ' Pixels divided by DPI give inches, and times 1440 gives twips. For example, a
        ' 300-pixel-wide image at 96 DPI gives 300 / 96 * 1440 = 4500.
        shp.Right = shp.Left + (bm.Width / bm.HorizontalResolution * 1440)
        shp.Bottom = shp.Top + (bm.Height / bm.VerticalResolution * 1440)

        'Set currently active image to shp (the one just added)
        shp.Select()

        ' The fill takes an OLE picture object, so the GDI+ bitmap is converted first.
        pic = ImageConverter.ImageToIPicture(bm)

        shp.IsFilled = True
        shp.Fill.SetPictureFromObject(pic)
        shp.Lock.AgainstRotation = True
        shp.HasLine = False

        If Not m_strPictureFilename Is Nothing Then
            Me.PDCtl.EnableRendering = True
            Me.PDCtl.Render()
            RegMgr.WriteDir("OpenImage", m_strPictureFilename)            'Change the current image directory for the current user to the last directory visited.
            Cursor.Current = Cursors.Default
        End If

        ' Cleared on both the success and error paths, so a later call without a file name cannot
        ' reuse a stale picture.
        m_strPictureFilename = Nothing

        FinishUndoStep()
        Return

ErrHandler:
        ' The undo step, begun only once the bitmap has loaded, is closed on failure too, so
        ' begin and finish calls stay paired; paused rendering is resumed.
        If Not bm Is Nothing Then FinishUndoStep()
        If Not m_strPictureFilename Is Nothing Then Me.PDCtl.EnableRendering = True
        m_strPictureFilename = Nothing
        Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_CouldNotOpen"), strFilename), MsgBoxStyle.OkOnly)
        Cursor.Current = Cursors.Default
        Return

    End Sub

#End Region


#Region "View Operations"

    ''' <summary>
    ''' The m_b field, not the control, decides the next state; if the two ever differ, one toggle
    ''' brings them back in line. The other toggles below follow the same pattern.
    ''' </summary>
    Public Sub ToggleShowGrid()
        If m_bShowGrid Then
            PDCtl.ShowGrid = False
            m_bShowGrid = False
        Else
            PDCtl.ShowGrid = True
            m_bShowGrid = True
        End If
    End Sub


    Public Sub ToggleShowGuidelines()
        If m_bShowGuidelines Then
            PDCtl.ShowGuidelines = False
            m_bShowGuidelines = False
        Else
            PDCtl.ShowGuidelines = True
            m_bShowGuidelines = True
        End If
    End Sub


    Public Sub ToggleSnapGrid()
        If m_bSnapGrid Then
            PDCtl.SnapToGrid = False
            m_bSnapGrid = False
        Else
            PDCtl.SnapToGrid = True
            m_bSnapGrid = True
        End If
    End Sub


    ''' <summary>
    ''' Both rulers are always shown or hidden together.
    ''' </summary>
    Public Sub ToggleShowRuler()
        If m_bShowRuler Then
            PDCtl.ShowHorizontalRuler = False
            PDCtl.ShowVerticalRuler = False
            m_bShowRuler = False
        Else
            PDCtl.ShowHorizontalRuler = True
            PDCtl.ShowVerticalRuler = True
            m_bShowRuler = True
        End If
    End Sub


    ''' <summary>
    ''' Clearing any fit-to mode first keeps the explicit zoom from being overridden. Rendering is
    ''' paused only around the mode change.
    ''' </summary>
    Public Sub ZoomTo(ByVal z As Integer)
        PDCtl.EnableRendering = False
        PDCtl.ActiveWindow.FitTo(polFitType.polFitNone)
        PDCtl.EnableRendering = True
        PDCtl.Zoom = z
        Zoom = z
    End Sub


    Public Sub ZoomIn()

        Dim i As Integer

        ' Picks the first level strictly above m_zoom, which assumes m_zoomLevels is ascending.
        ' For example, with levels 50, 75, 100, 150 and m_zoom 80, the result is 100. At or above
        ' the top level nothing changes, and the current zoom is simply reapplied below.
        For i = 0 To m_numZoomLevels - 1
            If m_zoom < m_zoomLevels(i) Then
                Zoom = CInt(m_zoomLevels(i))
                Exit For
            End If
        Next

        PDCtl.EnableRendering = False
        PDCtl.ActiveWindow.FitTo(polFitType.polFitNone)
        PDCtl.EnableRendering = True
        PDCtl.Zoom = CInt(m_zoom)
        UpdateStatusBar()

    End Sub


    Public Sub ZoomOut()

        Dim i As Integer

        ' Scans downward for the first level strictly below m_zoom. With the same levels and
        ' m_zoom 80, the result is 75; at or below the lowest level nothing changes.
        For i = m_numZoomLevels - 1 To 0 Step -1
            If m_zoom > m_zoomLevels(i) Then
                Zoom = CInt(m_zoomLevels(i))
                Exit For
            End If
        Next

        PDCtl.EnableRendering = False
        PDCtl.ActiveWindow.FitTo(polFitType.polFitNone)
        PDCtl.EnableRendering = True
        PDCtl.Zoom = CInt(m_zoom)
        UpdateStatusBar()

    End Sub


    ''' <summary>
    ''' The control computes the fitted zoom, and it is read back so the form's Zoom matches it.
    ''' FitToHeight and FitToWindow do the same.
    ''' </summary>
    Public Sub FitToWidth()
        PDCtl.ActiveWindow.FitTo(polFitType.polFitWidth)
        Zoom = PDCtl.Zoom
    End Sub


    Public Sub FitToHeight()
        PDCtl.ActiveWindow.FitTo(polFitType.polFitHeight)
        Zoom = PDCtl.Zoom
    End Sub


    Public Sub Center()
        PDCtl.ActiveWindow.CenterPage()
    End Sub


    Public Sub FitToWindow()
        PDCtl.ActiveWindow.FitTo(polFitType.polFitWindow)
        Zoom = PDCtl.Zoom
    End Sub

#End Region


#Region "Page-Related Operations"

    Public Sub InsertPage(ByRef inserttype As PageInsertType)

        Dim pagenum As Integer
        Dim newpage As Integer
        Dim info As MFAnotoInfo

        ' Each InsertPage call returns the new page's index. A value matching none of the four
        ' types leaves newpage at 0 with no page added.
        If inserttype = PageInsertType.First Then
            newpage = m_form.InsertPageFirst()
        ElseIf inserttype = PageInsertType.Last Then
            newpage = m_form.InsertPageLast()
        ElseIf inserttype = PageInsertType.Before Then
            newpage = m_form.InsertPageBefore()
        ElseIf inserttype = PageInsertType.After Then
            newpage = m_form.InsertPageAfter()
        End If

        'Shift the loaded pages behind the new page up by one
        For pagenum = m_form.PageCount - 1 To newpage Step -1
            ' Runs from the top index down, so each entry moves into a slot already vacated. For
            ' example, with four pages and an insert before page 1, PageCount is 5, the loop runs
            ' 4..1, entries 3→4, 2→3 and 1→2 move, and slot 1 is left free for the new page.
            If m_PDCtls.Contains(pagenum) Then
                m_shapeToControl(pagenum + 1) = m_shapeToControl(pagenum)
                m_shapeToControl.Remove(pagenum)
                m_PDCtls(pagenum + 1) = m_PDCtls(pagenum)
                m_PDCtls.Remove(pagenum)
            End If
        Next

        For Each info In m_form.AnotoInfo
            ' Only entries with empty PadData are told the new page count; the others are left
            ' unchanged.
            If String.IsNullOrEmpty(info.PadData) Then
                info.UpdatePageChange(m_form.PageCount)
            End If
        Next

        Dirty = True

        ' Any GotoPage failure is reported, and the field list is refreshed only on success.
        If Not GotoPage(newpage, True) Then
            Globals.MFDMsgBox(Globals.rm.GetString("Err_GotoPageLoadPD"), MsgBoxStyle.OkOnly)
        Else
            RefreshFieldList(Nothing)
        End If

    End Sub


    Public Sub DeletePage()

        Dim pagenum As Integer
        Dim curpage As Integer
        Dim newpage As Integer
        Dim info As MFAnotoInfo

        ' A form always keeps at least one page.
        If m_form.PageCount < 2 Then
            Return
        End If

        If Globals.MFDMsgBox(Globals.rm.GetString("Ques_ConfirmDelPage"), MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            Return
        End If

        curpage = m_form.PageNum
        ' After deleting the last page, the view moves to the previous one; otherwise it stays at
        ' the same index, which now holds the following page. For example, with 3 pages, deleting
        ' index 2 goes to 1 and deleting index 0 goes to 0.
        If curpage = m_form.Pages.Count - 1 Then
            newpage = curpage - 1
        Else
            newpage = curpage
        End If

        ' The deleted page's control is dropped before the shift, so the entry from the next page
        ' can take its key.
        m_PDCtls.Remove(curpage)

        'Shift the loaded pages behind the deleted page down by one
        For pagenum = curpage To m_form.Pages.Count - 1
            ' Ascending order moves each entry down into a key already freed. The last pass probes
            ' Pages.Count, which is never loaded, so it does nothing.
            If m_PDCtls.Contains(pagenum + 1) Then
                m_shapeToControl(pagenum) = m_shapeToControl(pagenum + 1)
                m_shapeToControl.Remove(pagenum + 1)
                m_PDCtls(pagenum) = m_PDCtls(pagenum + 1)
                m_PDCtls.Remove(pagenum + 1)
            End If
        Next

        ' The page is removed only after the maps are re-keyed, then name lookups are rebuilt from
        ' the remaining pages.
        m_form.Pages.RemoveAt(curpage)
        RebuildNameHash()

        For Each info In m_form.AnotoInfo
            If String.IsNullOrEmpty(info.PadData) Then
                info.UpdatePageChange(m_form.PageCount)
            End If
        Next

        Dirty = True

        If Not GotoPage(newpage, False) Then
            Globals.MFDMsgBox(Globals.rm.GetString("Err_GotoPageLoadPD"), MsgBoxStyle.OkOnly)
        Else
            RefreshFieldList(Nothing)
        End If

    End Sub


    Private Sub StorePDRepresentation(ByVal pagenum As Integer)

        Dim strTmpFilename As String
        Dim pd As AxPOLARDRAW20Lib.AxPOLARDraw
        Dim pg As MFFormPage
        Dim f As FileStream
        Dim b() As Byte
        Dim lngLength As Integer

        ' Writes the control's drawing to a temp file and reads it back as bytes. Write failures
        ' propagate to the caller, which reports them.
        strTmpFilename = System.IO.Path.GetTempFileName

        pd = m_PDCtls.Item(pagenum)
        pg = m_form.Pages(pagenum)

        Try
            pd.Write(strTmpFilename, 1)
        Catch ex As Exception
            Throw ex
        End Try

        ' The whole file is read into one array sized from the stream length and assigned as the
        ' page's VectorRepresentation.
        f = New FileStream(strTmpFilename, FileMode.Open, FileAccess.Read)
        lngLength = f.Length
        ReDim b(0 To lngLength - 1)
        f.Read(b, 0, lngLength)
        pg.VectorRepresentation = b

        f.Close()
        File.Delete(strTmpFilename)

    End Sub


    ''' <summary>
    ''' Checks name, ID and description in that order, and stops at the first missing one with its
    ''' own message. A descriptor is required, and must pass ValidateDescriptor, only when at least
    ''' one page has controls.
    ''' </summary>
    Public Function ValidateMFForm() As Boolean

        Dim tmppg As MFFormPage
        Dim x As Integer
        Dim blnData As Boolean


        If Me.m_form.Name = "" Then
            Globals.MFDMsgBox(Globals.rm.GetString("ValErr_FormNameRequired"), MsgBoxStyle.OkOnly)
            ValidateMFForm = False
        ElseIf Me.m_form.FormID = "" Then
            Globals.MFDMsgBox(Globals.rm.GetString("ValErr_FormIDRequired"), MsgBoxStyle.OkOnly)
            ValidateMFForm = False
        ElseIf Me.m_form.Description = "" Then
            Globals.MFDMsgBox(Globals.rm.GetString("ValErr_FormDescriptionRequired"), MsgBoxStyle.OkOnly)
            ValidateMFForm = False
        Else

            blnData = False
            For x = 0 To Me.m_form.Pages.Count - 1
                tmppg = Me.m_form.Pages(x)
                If Not (tmppg.ControlList.Count = 0) Then
                    blnData = True
                End If
            Next

            If blnData Then
                If Me.m_form.Descriptor = "" Then
                    Globals.MFDMsgBox(Globals.rm.GetString("ValErr_FormDescriptorRequired"), MsgBoxStyle.OkOnly)
                    Return False

                ElseIf Not Me.m_form.ValidateDescriptor(Me.m_form.Descriptor) Then
                    Globals.MFDMsgBox(Globals.rm.GetString("ValErr_FormDescriptorBadFormat"), MsgBoxStyle.OkOnly)
                    Return False

                End If
            End If

            ValidateMFForm = True
        End If

    End Function


    Private Function CommitVectorRepresentations() As Boolean

        Dim pagenum As Integer

        ' Only pages with a loaded control are stored; the rest keep their existing bytes. On the
        ' first failure the 1-based page number is reported and False is returned, and pages
        ' stored before it keep their new bytes.
        For pagenum = 0 To m_form.PageCount - 1
            If m_PDCtls.Contains(pagenum) Then
                Try
                    StorePDRepresentation(pagenum)
                Catch ex As Exception
                    Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_SaveStorePD"), pagenum + 1) & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
                    Me.PBSaveIcon.Visible = False
                    Return False
                End Try
            End If
        Next
        Return True
    End Function


    Public Function SaveMFForm(ByRef filename As String, ByVal bAutoSave As Boolean) As Boolean

        Dim fs As Stream
        Dim bakname As String
        Dim mtx As System.Threading.Mutex

        Cursor.Current = Cursors.WaitCursor

        If Not bAutoSave Then
            PBSaveIcon.Visible = True
            PBSaveIcon.Update()
        End If

        ' Script IDE contents are pushed back first so the serialized form includes them.
        ReSyncWithIDEs()

        'Delete any unreferenced objects from our object cache.
        Me.m_form.DeleteUnreferencedObjects()
        Me.m_form.PrepareForVersionedSave()

        RepackageVSNetProject()
        If Not Me.m_form.XMLTree Is Nothing Then
            Me.m_form.XMLTree.PreSerialize()
        End If

        ' SaveCount rises on every attempt, so each save writes its own backup name. For example,
        ' "form.mfd" with SaveCount going to 3 gives "form.mfd.bak3".
        Me.m_form.SaveCount += 1

        bakname = filename & ".bak" & Me.m_form.SaveCount

        Try
            ' A missing directory gets its own message. Every failure here returns before the
            ' target file is touched.
            fs = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(File.Create(bakname))
        Catch ex As DirectoryNotFoundException
            Globals.MFDMsgBox(Globals.rm.GetString("Err_FileSaveDirNotFound"), MsgBoxStyle.Critical)
            If Not bAutoSave Then
                PBSaveIcon.Visible = False
            End If
            Return False
        Catch ex As Exception
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_FileSaveFailed"), ex.ToString), MsgBoxStyle.Critical)
            If Not bAutoSave Then
                PBSaveIcon.Visible = False
            End If
            Return False
        End Try

        ' Runs after the stream opens and before serializing, so loaded pages store their current
        ' drawing; pages without a loaded control keep the bytes they already hold. A page that
        ' cannot be stored stops the save, which leaves the existing file untouched.
        If Not CommitVectorRepresentations() Then
            fs.Close()
            Return False
        End If

        Try
            ' PostSerialize runs in Finally, so it follows PreSerialize whether or not
            ' serialization succeeds.
            m_xmlser.Serialize(fs, Me.m_form)
        Catch ex As Exception
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_SaveSerialize")), MsgBoxStyle.Critical)

            Utils.DumpException(ex)

            fs.Flush()
            fs.Close()

            If Not bAutoSave Then
                PBSaveIcon.Visible = False
            End If

            Return False
        Finally
            If Me.m_form.XMLTree IsNot Nothing Then Me.m_form.XMLTree.PostSerialize()
        End Try


        ' Serializes the file-replacement step among holders of the same name. Backslashes are
        ' replaced because in a kernel object name they mark a namespace prefix.
        mtx = New Mutex(False, filename.Replace("\", "_"))
        mtx.WaitOne()

        Try
            ' Closing completes the gzip output, so the backup holds the whole stream before it is
            ' copied or moved.
            fs.Flush()
            fs.Close()
            ' File.Move fails if the destination exists, so the old file is deleted first. When
            ' SaveBackups is "1", Copy keeps the numbered backup beside it.
            File.Delete(filename)
            If RegMgr.ReadStrValue("SaveBackups", "") = "1" Then
                File.Copy(bakname, filename, True)
            Else
                File.Move(bakname, filename)
            End If

        Catch ex As UnauthorizedAccessException
            Globals.MFDMsgBox(Globals.rm.GetString("Err_FileSaveReadOnly"), MsgBoxStyle.Critical)
            Return False
        Catch ex As Exception
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_FileSaveFailed"), ex.ToString), MsgBoxStyle.Critical)
            If Not bAutoSave Then
                PBSaveIcon.Visible = False
            End If
            Return False
        Finally
            mtx.ReleaseMutex()
        End Try


        ' An autosave leaves Dirty, the recent-files list and m_filename alone, so saving
        ' elsewhere does not change which file the view represents.
        If Not bAutoSave Then
            Me.Dirty = False
        End If

        If Not bAutoSave Then
            RegMgr.AddMRUFilename(filename)          'Update the MRU list
        End If

        Cursor.Current = Cursors.Default

        If Not bAutoSave Then
            m_filename = filename
        End If

        If Not bAutoSave Then
            PBSaveIcon.Visible = False
        End If

        SetWindowTitle()

        Return True

    End Function


    Public Sub ReSyncWithIDEs()
        ' Exceptions from the script push are swallowed, so a failing IDE sync never blocks a
        ' save.
        If Not _JSIDE Is Nothing Then
            Try
                EmitUpdatedCombinedDesignerJSIDEScripts(_JSIDE.Script)
            Catch ex As Exception

            End Try
        End If
    End Sub


#End Region


#Region "PDF Export"

    Public Function ExportPDF(ByVal bFAS As Boolean, ByVal bPDFForm As Boolean, ByVal bShow As Boolean, Optional ByVal strFilename As String = "", Optional ByVal xPageAry As ArrayList = Nothing) As String

        Dim bMakeFAS As Boolean
        Dim frmStatus As New FrmUploadStatus()
        Dim fi As System.Reflection.FieldInfo
        Dim strResult As String = ""
        Dim acroApp As Acrobat.CAcroApp
        Dim strPSFile As String
        Dim strPDFFile As String
        Dim strTmp As String
        Dim t As Type
        Dim procs() As Process
        Dim dlg As SaveFileDialog
        Dim strDefaultName As String
        Dim avDoc As Acrobat.CAcroAVDoc
        Dim lngRet As Integer

        ' Returns the written PDF path, or an empty string on cancellation or any failure.
        If bFAS Then
            bShow = False
        End If

        bMakeFAS = False
        ' The extra bMakeFAS work runs only for forms with at most 25 pages; with more pages, only
        ' bShow is suppressed.
        If bFAS And m_form.PageCount < 26 Then
            bMakeFAS = True
        End If

        If bMakeFAS Then
            ' Every running Acrobat process is killed, and only with the user's consent; declining
            ' cancels the export.
            procs = Process.GetProcessesByName("acrobat")
            If procs.Length > 0 Then
                If Globals.MFDMsgBox(Globals.rm.GetString("Close_Acrobat"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    For Each proc As Process In procs
                        proc.Kill()
                    Next
                Else
                    Return strResult
                End If
            End If
        End If

        strPSFile = Path.GetTempFileName()
        strPDFFile = Path.GetTempFileName()

        If strFilename = "" Then
            dlg = New SaveFileDialog()
            dlg.Filter = Globals.rm.GetString("pdf_files")
            strTmp = RegMgr.ReadDir("OpenForm")
            If strTmp <> "" Then
                dlg.InitialDirectory = strTmp
            End If
            If FileName <> "" Then
                ' Case-insensitive, so "Intake.MFD" suggests "Intake.pdf". The pattern is not
                ' anchored, so every ".mfd" in the name is replaced.
                strDefaultName = Regex.Replace(FileName, "\.mfd", ".pdf", RegexOptions.IgnoreCase)
                dlg.FileName = strDefaultName
            End If
            If dlg.ShowDialog() <> DialogResult.OK Then
                Return strResult
            End If
            strFilename = dlg.FileName
        End If

        frmStatus.pbStatus.Minimum = 0
        ' One step per page plus six, and two more for bMakeFAS. For example, 4 pages with
        ' bMakeFAS gives 12. This method performs five steps itself, and frmStatus is also passed
        ' to BuildPDFForm.
        frmStatus.pbStatus.Maximum = 6 + m_form.PageCount
        If bMakeFAS Then
            frmStatus.pbStatus.Maximum += 2
        End If
        frmStatus.pbStatus.Step = 1
        frmStatus.Show()

        frmStatus.lblStatus.Text = "Creating PDF"
        frmStatus.lblStatus.Update()
        frmStatus.pbStatus.PerformStep()

        frmStatus.lblStatus.Text = Globals.rm.GetString("PDFStatus_Initializing")
        frmStatus.lblStatus.Update()

        Try
            ' The export needs Acrobat's COM automation server; without it, the export stops
            ' before any file is written.
            acroApp = CreateObject("AcroExch.App")
        Catch ex As Exception
            frmStatus.Close()
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_FileToPDFFailed_AcroExch"), ex.Message), MsgBoxStyle.Critical)
            Utils.DumpException(ex)
            PBSaveIcon.Visible = False
            Cursor.Current = Cursors.Default
            Return strResult
        End Try

        acroApp.CloseAllDocs()
        frmStatus.pbStatus.PerformStep()

        frmStatus.lblStatus.Text = Globals.rm.GetString("PDFStatus_PrintingPDF")
        frmStatus.lblStatus.Update()

        Cursor.Current = Cursors.WaitCursor
        PBSaveIcon.Visible = True
        PBSaveIcon.Update()

        If Not CommitVectorRepresentations() Then ' the pages print from their stored drawings
            frmStatus.Close()
            Return strResult
        End If
        'Print the form to a PostScript file through the Acrobat print driver
        m_PrintDoc.PrintController = New StandardPrintController()
        ' StandardPrintController, set just above, shows no print-progress dialog. Output goes to
        ' the Acrobat driver as a file rather than paper.
        m_PrintDoc.PrinterSettings.PrinterName = Globals.AcrobatPrintDriverName
        t = GetType(PrinterSettings)
        m_PrintDoc.PrinterSettings.PrintToFile = True
        ' Sets the private outputPort field by reflection so the driver writes to strPSFile. When
        ' the field is absent, the public PrintFileName is used instead.
        fi = t.GetField("outputPort", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        If fi Is Nothing Then m_PrintDoc.PrinterSettings.PrintFileName = strPSFile Else fi.SetValue(m_PrintDoc.PrinterSettings, strPSFile) ' Mono has no outputPort

        ' With EmptyPDFs set to "1", this print omits the form background. The flag is restored
        ' once printing succeeds.
        strTmp = RegMgr.ReadStrValue("EmptyPDFs", "")
        If strTmp = "1" Then
            m_bPrintFormBackground = False
        End If

        ' Resets the print page counter and passes the optional page selection to the print
        ' handlers. _PrintPageList is cleared on every exit from the print step.
        m_nCurrPrintPage = 0
        _PrintPageList = xPageAry

        Try
            m_PrintDoc.Print()
            _PrintPageList = Nothing
        Catch ex As System.ComponentModel.Win32Exception
            frmStatus.Close()
            Globals.MFDMsgBox(Globals.rm.GetString("Err_PDFPrint"), MsgBoxStyle.Exclamation)
            PBSaveIcon.Visible = False
            _PrintPageList = Nothing
            Return strResult
        Catch ex As Exception
            frmStatus.Close()
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_PrintToPSFailed"), strPSFile, ex.ToString), MsgBoxStyle.Critical)
            Utils.DumpException(ex)
            PBSaveIcon.Visible = False
            _PrintPageList = Nothing
            Return strResult
        End Try

        frmStatus.pbStatus.PerformStep()
        m_bPrintFormBackground = True

        ' The PostScript temp file is deleted only after a successful conversion.
        If Not ConvertPStoPDF(strPSFile, strPDFFile) Then
            PBSaveIcon.Visible = False
            frmStatus.Close()
            Return strResult
        End If

        File.Delete(strPSFile)
        frmStatus.pbStatus.PerformStep()

        frmStatus.lblStatus.Text = Globals.rm.GetString("PDFStatus_BuildingPDF")
        frmStatus.lblStatus.Update()

        ' Form building is skipped when bPDFForm is False; when it runs and fails, Acrobat is
        ' closed and the export ends with an empty result.
        If bPDFForm AndAlso Not BuildPDFForm(strPDFFile, bFAS, bMakeFAS, frmStatus) Then
            acroApp.Exit()
            frmStatus.Close()
            PBSaveIcon.Visible = False
            Cursor.Current = Cursors.Default
            Return strResult
        End If

        acroApp.Exit()

        Try
            ' File.Copy without overwrite fails on an existing file, so the target is deleted
            ' first. strResult is set only once the copy succeeds.
            File.Delete(strFilename)
            File.Copy(strPDFFile, strFilename)
            strResult = strFilename
        Catch ex As Exception
            frmStatus.Close()
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_FileToPDFFailed_IO"), strPDFFile, strFilename, ex.Message), MsgBoxStyle.Critical)
            Utils.DumpException(ex)
            PBSaveIcon.Visible = False
            Cursor.Current = Cursors.Default
            Return strResult
        End Try

        frmStatus.lblStatus.Text = Globals.rm.GetString("PDFStatus_CleaningUp")
        frmStatus.lblStatus.Update()

        ' Showing the PDF starts a fresh Acrobat instance and opens the exported file in it;
        ' otherwise Acrobat is told to exit.
        If bShow Then
            acroApp = CreateObject("AcroExch.App")
            avDoc = CreateObject("AcroExch.AVDoc")
            avDoc.Open(strFilename, "")
            acroApp.Show()
            ReleaseComObject(avDoc)
        Else
            lngRet = acroApp.Exit()
        End If

        ReleaseComObject(acroApp)

        frmStatus.pbStatus.PerformStep()
        frmStatus.Close()

        PBSaveIcon.Visible = False
        Cursor.Current = Cursors.Default

        Return strResult

    End Function


    ''' <summary>
    ''' Makes sure the form's Version is above the last published FAS version. Both strings must
    ''' contain a dot, because IndexOf returns -1 otherwise and Substring(0, -1) throws. The method
    ''' returns early when nothing has been published.
    ''' </summary>
    Public Sub CheckFASVersion()

        Dim nPos As Integer
        Dim strMajor As String
        Dim strMinor As String
        Dim strFASMajor As String
        Dim strFASMinor As String
        Dim nMajor As Integer
        Dim nMinor As Integer

        If m_form.VerLastPubFAS = "" Then
            Return
        End If

        nPos = m_form.Version.IndexOf(".")
        strMinor = m_form.Version.Substring(nPos + 1, m_form.Version.Length - nPos - 1)
        strMajor = m_form.Version.Substring(0, nPos)
        nMajor = CInt(strMajor)
        nMinor = CInt(strMinor)

        nPos = m_form.VerLastPubFAS.IndexOf(".")
        strFASMinor = m_form.VerLastPubFAS.Substring(nPos + 1, m_form.VerLastPubFAS.Length - nPos - 1)
        strFASMajor = m_form.VerLastPubFAS.Substring(0, nPos)

        ' A higher major version is kept unchanged. With an equal major, a minor at or below the
        ' published one becomes published + 1, so "2.3" against "2.5" gives "2.6". A lower major
        ' takes the published major and minor + 1, so "1.9" against "2.0" gives "2.1".
        If nMajor > Val(strFASMajor) Then
            Return
        End If

        If nMajor = Val(strFASMajor) Then
            If nMinor <= Val(strFASMinor) Then
                ' The minor is rebuilt numerically, so a published "05" yields "6", not "06".
                strMinor = CStr(CDbl(strFASMinor) + 1)
            End If
        ElseIf nMajor < Val(strFASMajor) Then
            strMajor = strFASMajor
            strMinor = CStr(CDbl(strFASMinor) + 1)
        End If

        m_form.Version = strMajor & "." & strMinor

    End Sub


    ''' <summary>
    ''' Converts PostScript to PDF with Acrobat Distiller's COM object. The distiller is released on
    ''' every path, and the method returns False after reporting any failure.
    ''' </summary>
    Private Function ConvertPStoPDF(ByVal strPSFile As String, ByVal strPDFFile As String) As Boolean

        Dim distiller As PdfDistiller

        distiller = New PdfDistiller()

        Try
            ' The target temp file already exists from GetTempFileName, so it is removed before
            ' distilling. IO failures get their own message.
            File.Delete(strPDFFile)
            distiller.FileToPDF(strPSFile, strPDFFile, "")
        Catch ex As IOException
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_FileToPDFFailed_IO"), strPSFile, strPDFFile, ex.ToString), MsgBoxStyle.Critical)
            Utils.DumpException(ex)
            ReleaseComObject(distiller)
            Return False
        Catch ex As Exception
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_FileToPDFFailed"), strPSFile, strPDFFile, ex.ToString), MsgBoxStyle.Critical)
            Utils.DumpException(ex)
            ReleaseComObject(distiller)
            Return False
        End Try

        ReleaseComObject(distiller)

        Return True

    End Function

#End Region


#Region "Private Methods"


#End Region

End Class
