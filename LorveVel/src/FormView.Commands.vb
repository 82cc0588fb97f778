#Region "Imports"

Imports TalroVel.MiForms.Schema
Imports TalroVel.MiForms.Designer.ExpBuilder

Imports System
Imports System.Math
Imports System.Drawing.Printing
Imports System.Collections.Generic
Imports System.Text

Imports TD.SandBar
Imports POLARDRAW20Lib
Imports TalroVel.MiForms.Designer.UnitConversion
Imports System.IO

#End Region

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

#Region "Controls :: Form"
#End Region

#Region "Fields :: Form"

    '' Used for Printing, Preview Printing, and ClipboardCopy clones

    ' Used as a scratch (temporary) POLARDraw Control for various CxtMenu-triggered operations.
    ' Dictionary of "managed" shapes in the 
    ' PolarDraw Control.  Each FormControl will 
    ' need to have a corresponding PolarDraw 
    ' shape which will be contained in this 
    ' Hashtable.

    'under all conditions.
    'under all conditions.

    ' Use these to keep the Field List from doing unnecessary work while we add
    ' multiple controls...  (e.g. in the Paste() method)

#End Region

#Region "Constants"
#End Region

    Public Function AddCTextGroup(ByVal x As Long, _
                                  ByVal y As Long, _
                        Optional ByRef xctg As MFCTextGroup = Nothing, _
                                  Optional ByVal bCreateCaption As Boolean = False, _
                                  Optional ByVal bShowDialog As Boolean = False, _
                                  Optional ByVal nRows As Integer = 1) As DialogResult
        Dim lctl As MFCTextGroup = Nothing
        Dim lshape As Shape
        Try
            ' The dialog runs when no control is passed in or when bShowDialog is set. A
            ' control passed in without a dialog is only given a unique name. Cancel and any
            ' exception both return Cancel, with nothing added to the page.
            If (xctg Is Nothing Or bShowDialog) Then
                Dim ctgfp As MFCTextGroupProp
                ctgfp = New MFCTextGroupProp

                If xctg Is Nothing Then
                    lctl = New MFCTextGroup
                    lctl.SetForm(m_form)
                    lctl.Name = Me.FindUniqueName(rm.GetString("FN_CTextGroup"))
                    lctl.Caption = lctl.Name
                Else
                    lctl = xctg
                End If

                ctgfp.LoadFormValues(lctl, m_form, Me)

                ' Set the Units for the RulerDropDown to be the current
                ' default ruler units for the form (set by the BMI).
                ctgfp.Units = GetRulerUnitsName()
                ctgfp.SetupForNewField(m_form.DPrefs)

                If ctgfp.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    Return DialogResult.Cancel
                End If
                ctgfp.SaveFormValues(lctl)
                ' The user's choice in the dialog replaces the bCreateCaption argument.
                bCreateCaption = ctgfp.CBCreateCapLabel.Checked
            Else
                xctg.Name = FindUniqueName(xctg.Name)
                lctl = xctg
            End If

            Dim g As Graphics
            g = CreateGraphics()

            ' The control is built on the scratch canvas first. It is then cut and pasted into
            ' PDCtl, so it arrives as one selection on the real page.
            lctl.InstantiateManagedObjects(m_scratchPD, g, x, y, bCreateCaption, m_form.DPrefs)

            ' Cutting empties the scratch canvas, so the next add starts from an empty scratch
            ' control.
            m_scratchPD.Cut(True)

            PDCtl.Paste(True)

            ' This relies on the pasted shape being the active selection right after Paste;
            ' the first selected shape is taken as the new group.
            lshape = PDCtl.ActivePage.Selection.ShapeRange.Item(1)
            ' The text group shape is locked so it can be moved but not resized or rotated.
            lshape.Lock.AgainstResize = True
            lshape.Lock.AgainstRotation = True
            Dim nShapeID As Integer = lshape.ID
            AddManagedShape(lctl, nShapeID)

        Catch ex As Exception
            MFDMsgBox(ex.ToString)
            DumpException(ex)
            Return DialogResult.Cancel

        End Try

        Return DialogResult.OK
    End Function

    ''' <summary>Adds a new simple shape (i.e. not a compound shape - 
    ''' one that has only one Shape) to the current Form.</summary>
    ''' <param name="xctl">Reference to the FormControl that will be added.</param>
    ''' <param name="strBaseName">The base name for the control.  This will
    ''' be the root name (lowercase) used to generate a unique FormControl.Name.</param>
    ''' <param name="l">Left position of new shape on the PolarDraw Control.</param>
    ''' <param name="t">Top position of new shape on the PolarDraw Control.</param>
    ''' <param name="r">Right position of new shape on the PolarDraw Control.</param>
    ''' <param name="b">Bottom position of new shape on the PolarDraw Control.</param>
    ''' <param name="bNonInteractive">Prevents the shape's Property Form from
    ''' displaying to the user.</param>
    ''' <returns>True on success (_
    ''' Dialog Box was not cancelled) or _
    ''' False (control was cancelled by the user).</returns>
    Public Function AddBasicShape(ByRef xctl As MFFormControl, _
                    ByVal strBaseName As String, _
                    ByVal l As Long, _
                    ByVal t As Long, _
                    ByVal r As Long, _
                    ByVal b As Long, _
                    Optional ByVal bNonInteractive As Boolean = False, _
                    Optional ByVal bCreateCaption As Boolean = False) _
                    As Boolean

        ' The form and the unique name are set first because the picklist datamap below copies
        ' xctl.Name. If the order is swapped, the datamap would hold the old name.
        xctl.SetForm(m_form)
        xctl.Name = FindUniqueName(strBaseName)

        ' A picklist gets a static datapath whose single datamap maps the field to itself, by
        ' the control's own name.
        If xctl.ShapeType = MFForm.ShapeType.Picklist Then
            Dim m As MFDatapath = New MFDatapath
            Dim dm As MFDatamap = New MFDatamap

            dm.MiField = xctl.Name
            dm.CustField = xctl.Name
            m.Datamaps.Add(dm)

            m.Name = rm.GetString("Picklist_Source")
            m.Type = MFDatapath.DPType.DPStatic

            xctl.Datapaths.Add(m)
        End If

        If Not bNonInteractive Then

            Dim fp As MFFormControlProp = Nothing
            Select Case xctl.ShapeType
                Case MFForm.ShapeType.Freeform
                    fp = New MFFreeformProp

                Case MFForm.ShapeType.Hotspot
                    fp = New MFHotspotProp

                Case MFForm.ShapeType.InkEdit
                    fp = New MFInkEditProp

                Case MFForm.ShapeType.DynamicLabel
                    fp = New MFDynamicLabelProp

                Case MFForm.ShapeType.Picklist
                    fp = New MFPicklistProp

                Case MFForm.ShapeType.GPS
                    fp = New MFGPSProp

                Case MFForm.ShapeType.Barcode
                    fp = New MFBarcodeProp

                Case MFForm.ShapeType.AudioAnnotation
                    fp = New MFAudioAnnotationProp

                Case MFForm.ShapeType.ImageAnnotation
                    fp = New MFImageAnnotationProp

                Case MFForm.ShapeType.Grid
                    fp = New MFGridProp

                Case MFForm.ShapeType.Region
                    fp = New MFRegionProp

            End Select

            ' An empty caption falls back to the unique name, so the dialog never opens with a
            ' blank caption.
            If xctl.Caption = "" Then
                xctl.Caption = xctl.Name
            End If

            fp.LoadFormValues(xctl, m_form, Me)

            ' Default to creating the CapLabel (if one exists for this Field type)
            fp.CBCreateCapLabel.Visible = True
            fp.CBCreateCapLabel.Checked = True

            Try

                ' On cancel, xctl has already been renamed and, for a picklist, given its
                ' datapath. No shape is created.
                If fp.ShowDialog = DialogResult.Cancel Then
                    Return False
                End If

                fp.SaveFormValues(xctl)
                bCreateCaption = fp.CBCreateCapLabel.Checked

            Catch ex As Exception
                ' An error inside the dialog is reported, and the shape is still created with
                ' the values xctl holds at that point.
                DumpException(ex)
                MFDMsgBox("Error: " & ex.Message)
            End Try

        End If

        xctl.InstantiateManagedObjects(m_scratchPD, l, t, r, b, bCreateCaption, m_form.DPrefs, False, True, 9639167UI)
        m_scratchPD.Cut(True)

        PDCtl.Paste(True)

        ' As in AddCTextGroup, the pasted shape is expected to be the first item of the active
        ' selection.
        Dim lshape As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(1)

        Dim nShapeID As Integer = lshape.ID

        AddManagedShape(xctl, nShapeID)

        Return True

    End Function

    Private Sub ReplaceManagedShape(ByVal xctl As MFFormControl, _
                                    ByVal xshapeid As Integer)
        ' The old ShapeID is removed before xctl.ShapeID is overwritten. With the order
        ' reversed, the old key could not be found and would stay in the map.
        Me.m_shapeToControl(m_form.PageNum).Remove(xctl.ShapeID)
        m_shapeToControl(m_form.PageNum).Add(xshapeid, xctl)
        xctl.ShapeID = xshapeid
    End Sub

    ''' <summary>Common code for all of the AddShape functions.  Adds the  _
    ''' Shape and corresponding FormControl to the appropriate managed data _
    ''' structures (m_form, m_formPage, m_shapeToControl).</summary>
    Private Sub AddManagedShape(ByVal xctl As MFFormControl, _
                                 ByVal xshapeid As Integer)
        ' Both structures are keyed by the current page (m_form.PageNum), so the target page
        ' must already be active.
        m_formPage.AddFormControl(xctl)

        Try
            ' Hashtable.Add throws on a duplicate shape ID, which is ignored here. The
            ' existing entry stays, and the control is still added to the page and given the
            ' new ID.
            m_shapeToControl(m_form.PageNum).Add(xshapeid, xctl)

        Catch ex As Exception
        End Try

        RebuildNameHash()

        xctl.ShapeID = xshapeid

        ' If m_bFreezeFieldList is set (cut, paste, undo, redo), this flag tells that caller
        ' to do one refresh at the end.
        m_bFieldListDirty = True
        RefreshFieldList(xctl)
    End Sub

    ''' <summary>Removes the FormControl specified by <paramref name="xctl"/>
    ''' from the Form and PolarDraw hierarchy.  This is the visual interface
    ''' to give the user the ability to delete a FormControl.</summary>
    Public Sub RemoveFormControl(ByVal nPageNum As Integer, ByVal xctl As MFFormControl)
        ' The page is switched first because RemoveManagedShape and m_formPage work on the
        ' current page only.
        GotoPage(nPageNum, False)
        Dim nShapeID As Integer = xctl.ShapeID
        Dim lshape As Shape
        Try
            ' If the shape ID is not on the page, the method returns without touching the
            ' form, the map or the data palettes.
            lshape = PDCtl.ActivePage.Shapes.ItemFromID(nShapeID)

        Catch ex As Exception
            Return
        End Try

        ' The PolarDraw shape is deleted here; RemoveManagedShape only updates the managed
        ' data structures.
        lshape.Delete()
        RemoveManagedShape(xctl, nShapeID)

        ' The control is also dropped from every data palette by FormControlID, not only from
        ' the page.
        For Each dp As DataPalette In m_form.DataPalettes
            dp.RemoveFormControl(xctl.FormControlID)
        Next

        UpdateDataPaletteWindows()
    End Sub

    ''' <summary>The complement to AddShape, this function removes the <paramref name="xctl"/>
    ''' and <paramref name="xshapeid"/> from our (MFForm) _
    ''' data structures.  It does not actually delete the PolarDraw Shape.</summary>
    Private Sub RemoveManagedShape(ByRef xctl As MFFormControl, ByRef xshapeid As Integer)
        Me.m_shapeToControl(m_form.PageNum).Remove(xshapeid)

        m_formPage.RemoveFormControl(xctl)
        RebuildNameHash()

        m_bFieldListDirty = True
        RefreshFieldList(Nothing)
    End Sub

    Public Function SaveAs() As Boolean
        Return Save(True)
    End Function

    Public Function Save() As Boolean
        Return Save(False)
    End Function

    ''' <summary>Saves the Form when the user selects <b>Save</b> or _
    ''' <b>Save As</b> from the <b>File</b> menu.</summary>
    Public Function Save(ByVal PerformSaveAs As Boolean) As Boolean
        Dim fn As String

        fn = m_filename
        ' An invalid form opens the Form Properties dialog. Cancelling it aborts the save.
        ' Otherwise the save goes ahead without checking the form again.
        If Not ValidateMFForm() Then
            If Not FormProperties() Then
                Return False
            End If
        End If

        ' Save As, or a missing or whitespace-only filename, asks for a path. The dialog is
        ' preset with the current filename.
        If PerformSaveAs Or String.IsNullOrWhiteSpace(fn) Then
            ' The Document has never been saved before so we need a FileName.
            SaveFileDialog1.Filter = rm.GetString("mfd_files")
            SaveFileDialog1.FileName = fn
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return SaveMFForm(SaveFileDialog1.FileName, False)
            Else
                Return False
            End If
        Else
            Return SaveMFForm(fn, False)

        End If

    End Function

    Public Sub PrintPreview()
        ' Force a redraw of all the Pages
        Dim PageCount As Integer
        ' Only pages that have a control in m_PDCtls are stored. The first failure aborts with
        ' the 1-based page number (page index 0 is shown as 1).
        For PageCount = 0 To m_form.PageCount - 1
            If m_PDCtls.Contains(PageCount) Then
                Try
                    StorePDRepresentation(PageCount)
                Catch ex As Exception
                    MFDMsgBox(String.Format(rm.GetString("Err_PrintStorePD"), PageCount + 1) + vbCrLf + ex.Message)
                    Exit Sub
                End Try
            End If
        Next

        ' The page counter used by the print handler restarts at 0 for every preview or print
        ' run.
        m_nCurrPrintPage = 0       '  Reset our counter

        Dim PPdlg As PrintPreviewDialog


        PPdlg = New PrintPreviewDialog
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormView))
        PPdlg.AutoScrollMargin = New System.Drawing.Size(0, 0)
        PPdlg.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        PPdlg.ClientSize = New System.Drawing.Size(400, 300)
        PPdlg.Enabled = True
        PPdlg.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        PPdlg.Location = New System.Drawing.Point(129, 17)
        PPdlg.MinimumSize = New System.Drawing.Size(375, 250)
        PPdlg.TransparencyKey = System.Drawing.Color.Empty
        PPdlg.Visible = False
        PPdlg.UseAntiAlias = True
        PPdlg.ClientSize = New System.Drawing.Size(800, 600)
        PPdlg.Name = "Print Preview"

        PPdlg.Document = m_PrintDoc

        ' This flag selects the preview branch of the print handler. It must be set before
        ' ShowDialog starts rendering pages.
        m_bPrintPreview = True

        Try
            PPdlg.ShowDialog()
        Catch ex As System.Drawing.Printing.InvalidPrinterException
            ' If printers are installed, the failure is reported as a missing default printer.
            ' Otherwise the exception's own message is shown.
            If PrinterSettings.InstalledPrinters.Count > 0 Then
                MFDMsgBox(rm.GetString("Err_NoDefaultPrinter"), MsgBoxStyle.Exclamation)
            Else
                MFDMsgBox(ex.Message)
            End If
            PPdlg.Close()
        Catch ex As Exception
            DumpException(ex)
            MFDMsgBox(String.Format(rm.GetString("Err_PrintPreview"), ex.ToString))
            PPdlg.Close()
        End Try

    End Sub

    Public Sub Print()
        Dim dlgResult As DialogResult
        Dim PageCount As Integer

        ' Force a redraw of all the Pages
        For PageCount = 0 To m_form.PageCount - 1
            If m_PDCtls.Contains(PageCount) Then
                Try
                    StorePDRepresentation(PageCount)
                Catch ex As Exception
                    MFDMsgBox(String.Format(rm.GetString("Err_PrintStorePD"), PageCount + 1) + vbCrLf + ex.Message)
                    Exit Sub
                End Try
            End If
        Next

        PrintDialog1.Document = m_PrintDoc

        ' Allow the user to pick a custom subset of Pages.
        PrintDialog1.AllowSomePages = True
        PrintDialog1.AllowSelection = True
        ' The offered range is the whole form, from page 1 to PageCount.
        PrintDialog1.PrinterSettings.FromPage = 1
        PrintDialog1.PrinterSettings.ToPage = m_form.PageCount

        dlgResult = PrintDialog1.ShowDialog

        If dlgResult = Windows.Forms.DialogResult.OK Then
            m_nCurrPrintPage = 0    '  Reset our counter
            m_bPrintPreview = False
            ' This replaces the default status-dialog controller, so no printing progress
            ' dialog appears.
            m_PrintDoc.PrintController = New StandardPrintController

            Try
                m_PrintDoc.Print()
            Catch ex As Exception
                DumpException(ex)
                MFDMsgBox(String.Format(rm.GetString("Err_Print"), ex.ToString))
            End Try
        End If

    End Sub


    ''' <summary>Sets the Page Size for the CurrentPage.</summary>
    Public Sub SetPageSize(ByVal xPDCtl As AxPOLARDRAW20Lib.AxPOLARDraw)
        Dim w, h As Long
        Dim bl, bt, br, bb As Single
        Dim bIPSLandscape As Boolean
        Dim pl, pr, pt, pb As Single
        Dim PSDlg As PageSetupDialog

        ' Width and height are swapped for a landscape page, as w and h are swapped below, so
        ' the change test compares values of the same orientation.
        Dim currLandscape As Long = xPDCtl.ActivePage.Width
        Dim currPortrait As Long = xPDCtl.ActivePage.Height

        bl = m_formPage.LMargin
        br = m_formPage.RMargin
        bt = m_formPage.TMargin
        bb = m_formPage.BMargin

        If xPDCtl.ActivePage.Landscape Then
            Dim tmp As Long = currLandscape
            currLandscape = currPortrait
            currPortrait = tmp
        End If

        PSDlg = Nothing

        ' PSDlg stays Nothing in custom page size mode, and that Nothing is the custom-mode
        ' test for the rest of the method.
        If Not m_form.CustomPageSize Then
            PSDlg = PageSetupDialog1

        End If

        If PSDlg Is Nothing Then
            ' We are in custom page size mode.
            m_formPage.PaperSizeName = "Custom " & rm.GetBrandedString("ProductFamily")
            m_formPage.PaperSizeWidth = m_form.CustomWidth
            m_formPage.PaperSizeHeight = m_form.CustomHeight

            w = m_form.CustomWidth
            h = m_form.CustomHeight
            bIPSLandscape = False
            pl = 0
            pr = 0     ' FUTURE: Custom Margins
            pt = 0
            pb = 0
        Else
            ' Paper width and height are stored as reported, in hundredths of an inch.
            ' PageSetup later matches printer paper sizes on these two values.
            m_formPage.PaperSizeName = PSDlg.PrinterSettings.DefaultPageSettings.PaperSize.PaperName
            m_formPage.PaperSizeWidth = PSDlg.PrinterSettings.DefaultPageSettings.PaperSize.Width
            m_formPage.PaperSizeHeight = PSDlg.PrinterSettings.DefaultPageSettings.PaperSize.Height

            ' Hundredths of an inch to twips: a width of 850 gives 850 * 1440 / 100 = 12240.
            w = PSDlg.PrinterSettings.DefaultPageSettings.PaperSize.Width * 1440 / 100
            h = PSDlg.PrinterSettings.DefaultPageSettings.PaperSize.Height * 1440 / 100
            bIPSLandscape = PSDlg.PageSettings.Landscape

            ' Margins in hundredths of an inch to twips: 100 gives 1440.
            pl = PSDlg.PageSettings.Margins.Left * 14.4
            pr = PSDlg.PageSettings.Margins.Right * 14.4
            pt = PSDlg.PageSettings.Margins.Top * 14.4
            pb = PSDlg.PageSettings.Margins.Bottom * 14.4

            If bIPSLandscape Then
                Dim tmp As Long = w
                w = h
                h = tmp
            End If

        End If

        ' Notice that we arent ever actually changing the page size if we dont alter it 
        ' from what it was already set at.  This is especially important when dealing 
        ' with the default size values of zero.
        If (h <> currPortrait) Or (w <> currLandscape) Or _
            (bl <> pl) Or (br <> pr) Or (bt <> pt) Or (bb <> pb) Then
            Dirty = True

            ' reset the OriginX and OriginY to compensate for the delta in page size

            Globals.LogLine("Changing page size: " + vbCrLf + _
                            "old canvas size: (" & xPDCtl.ActivePage.CanvasWidth & "," & xPDCtl.ActivePage.CanvasHeight & ")" + vbCrLf + _
                            "old page size: (" & xPDCtl.ActivePage.Width & "," & xPDCtl.ActivePage.Height & ")" + vbCrLf + _
                            "new page size: (" & w & "," & h & ")" + vbCrLf)

            If ChangeCanvasSize(w, h) Then
                ' This gets reset by the ChangeCanvasSize function but it will get clobbered
                ' when we change the page dimensions.
                xPDCtl.ActivePage.CanvasWidth = m_nCanvasW
                xPDCtl.ActivePage.CanvasHeight = m_nCanvasH
            End If
            Globals.LogLine("new canvas size: (" & xPDCtl.ActivePage.CanvasWidth & "," & xPDCtl.ActivePage.CanvasHeight & ")")

            ' Rendering stays off while size, orientation and origin change. It is turned back
            ' on with a single Render at the end.
            xPDCtl.EnableRendering = False

            ' Now, change the page size.
            If PSDlg Is Nothing Then
                ' Custom Page size
                xPDCtl.ActivePage.Width = m_form.CustomWidth
                xPDCtl.ActivePage.Height = m_form.CustomHeight
            Else
                xPDCtl.ActivePage.Width = PSDlg.PrinterSettings.DefaultPageSettings.PaperSize.Width * 1440 / 100
                xPDCtl.ActivePage.Height = PSDlg.PrinterSettings.DefaultPageSettings.PaperSize.Height * 1440 / 100
            End If
            xPDCtl.ActivePage.Landscape = bIPSLandscape

            ' NOTE: we must set the page width BEFORE
            ' setting the margin.  If we try to set the margin
            ' first PolarDraw will override our value.
            xPDCtl.ActivePage.OriginX = (m_nCanvasW - w) / 2
            xPDCtl.ActivePage.OriginY = (m_nCanvasH - h) / 2

            m_formPage.LMargin = pl
            m_formPage.RMargin = pr
            m_formPage.TMargin = pt
            m_formPage.BMargin = pb

            FitToWindow()
            CreateGuidelines()

            xPDCtl.EnableRendering = True
            xPDCtl.Render()
        End If


    End Sub

    ''' <summary>Launches the Page Setup dialog.  Can also be used to setup _
    ''' the FormView's Page Setup dialogs at startup.</summary>
    ''' <param name="showDialog">When <b>True</b> causes the <b>Page Setup</b> dialog to be
    ''' presented to the user.  When <b>False</b> the dialog is not shown.  In
    ''' either situation the dialog is initialized with the correct settings.</param>
    Public Sub PageSetup(ByVal showDialog As Boolean)
        Dim psSave As Printing.PageSettings
        Dim ps As Printing.PageSettings = New Printing.PageSettings
        Dim ri As System.Globalization.RegionInfo
        Dim psz As PaperSize

        ' With no stored paper name, the printer's first paper size is used. Otherwise width
        ' and height must match exactly, and with no match ps keeps its default paper size.
        If m_formPage.PaperSizeName = "" Then
            ps.PaperSize = PageSetupDialog1.PageSettings.PrinterSettings.PaperSizes(0)
        Else
            For Each psz In PageSetupDialog1.PageSettings.PrinterSettings.PaperSizes
                Globals.LogLine("Comparing (" & m_formPage.PaperSizeWidth & "x" & m_formPage.PaperSizeHeight & ") to (" & psz.Width & "x" & psz.Height & ")")
                If (psz.Width = m_formPage.PaperSizeWidth) And _
                   (psz.Height = m_formPage.PaperSizeHeight) Then
                    ps.PaperSize = psz
                    Exit For
                End If
            Next
        End If
        ps.Landscape = PDCtl.ActivePage.Landscape

        ri = New System.Globalization.RegionInfo("gb")
        ri = System.Globalization.RegionInfo.CurrentRegion
        If ri.IsMetric = True Then
            ' The control was set up to only deal in mm... twips to mm conversion
            ps.Margins.Left = m_formPage.LMargin / 144 * 25.4
            ps.Margins.Right = m_formPage.RMargin / 144 * 25.4
            ps.Margins.Top = m_formPage.TMargin / 144 * 25.4
            ps.Margins.Bottom = m_formPage.BMargin / 144 * 25.4
        Else
            ' twips to hundredths of an inch conversion
            ps.Margins.Left = m_formPage.LMargin / 14.4
            ps.Margins.Right = m_formPage.RMargin / 14.4
            ps.Margins.Top = m_formPage.TMargin / 14.4
            ps.Margins.Bottom = m_formPage.BMargin / 14.4
        End If

        ' Always initialize the Page Setup Dialog box in case the user has
        ' changed the Page settings from anywhere since the last Page Setup
        ' dialog call or startup.
        ' Since this could change the orientation to Lanscape, need to
        ' set the Page to Landscape.

        psSave = m_PrintDoc.DefaultPageSettings
        ' The previous settings are kept in psSave so a cancelled dialog can restore them.
        ' With showDialog False, ps is installed and SetPageSize runs with it.
        m_PrintDoc.DefaultPageSettings = ps
        PageSetupDialog1.PageSettings = ps
        PageSetupDialog1.AllowPrinter = True
        Try
            If showDialog Then
                If PageSetupDialog1.ShowDialog <> DialogResult.OK Then
                    m_PrintDoc.DefaultPageSettings = psSave
                    Exit Sub
                End If
            End If

        Catch ex As InvalidPrinterException
            If PrinterSettings.InstalledPrinters.Count > 0 Then
                MFDMsgBox(rm.GetString("Err_NoDefaultPrinter"), MsgBoxStyle.Exclamation)
            Else
                MFDMsgBox(ex.Message)
            End If
            Exit Sub
        Catch ex As Exception
            MFDMsgBox(ex.Message)
            Exit Sub
        End Try
        SetPageSize(PDCtl)
    End Sub


    ''' <summary>Copies the current selection to the clipboard.</summary>
    Public Sub CopyToClipboard()
        ' MdiParent must be a MainForm, which owns the shared clipboard hashtable. It is
        ' cleared before each copy or cut.
        Dim ht As Hashtable = CType(MdiParent, MainForm).Clipboard

        ht.Clear()
        PDCtl.Copy(False)

        CType(MdiParent, MainForm).UpdateActionMenuItems()
    End Sub

    ''' <summary>Cuts the current selection into the clipboard.</summary>
    Public Sub CutToClipboard()
        Dim ht As Hashtable

        ' Any page or control lock stops the cut before the clipboard is cleared.
        If IsFormPageEditLocked(True) Then Exit Sub
        If IsFormControlDeleteLocked(True) Then Exit Sub
        If IsFormControlEditLocked(True) Then Exit Sub


        ht = CType(MdiParent, MainForm).Clipboard
        ht.Clear()
        m_bFreezeFieldList = True
        ' The dirty flag is cleared first, so the single refresh below runs only if this cut
        ' changed managed shapes.
        m_bFieldListDirty = False
        PDCtl.Cut(False)
        m_bFreezeFieldList = False
        If m_bFieldListDirty Then
            RefreshFieldList(Nothing)
        End If

        ' Update the Edit Menu item to reflect the state of the Paste button.
        CType(MdiParent, MainForm).UpdateActionMenuItems()
    End Sub

    ''' <summary>Pastes the current contents of the 
    ''' clipboard at the current cursor location on the Form.  
    ''' The pasted contents of the clipboard remain in the 
    ''' clipboard so that the contents are available for 
    ''' subsequent pastes.</summary>
    Public Sub PasteFromClipboard(Optional ByVal bPostPasteMove As Boolean = True)
        If IsFormPageEditLocked(True) Then Exit Sub
        If IsAddingNewFormControlLocked(True) Then Exit Sub

        ' Rendering and field-list updates are held off during the paste. One refresh and one
        ' render follow it.
        PDCtl.EnableRendering = False
        m_bFreezeFieldList = True
        m_bFieldListDirty = False

        PDCtl.PasteEx(False, bPostPasteMove)

        m_bFreezeFieldList = False
        If m_bFieldListDirty Then
            RefreshFieldList(Nothing)
        End If

        PDCtl.EnableRendering = True
        PDCtl.Render()
    End Sub

    '''<summary>Reverses the last change made.</summary>
    Public Sub Undo()
        ' The Field List should be refreshed once every operation.
        m_bFreezeFieldList = True
        m_bFieldListDirty = False

        PDCtl.Undo()

        m_bFreezeFieldList = False
        If m_bFieldListDirty Then
            RefreshFieldList(Nothing)
        End If

        ' The form is marked dirty whether or not there was anything to undo.
        Dirty = True
    End Sub

    '''<summary>Redoes the last change in case it was undone.</summary>
    Public Sub Redo()
        m_bFreezeFieldList = True
        m_bFieldListDirty = False

        PDCtl.Redo()

        m_bFreezeFieldList = False
        If m_bFieldListDirty Then
            RefreshFieldList(Nothing)
        End If

        Dirty = True
    End Sub

    ''' <summary>Sets the mouse cursor to addPicture mode so that the user can place a picture </summary>
    Public Sub AddPicture(ByVal filename As String)
        ' The filename is kept until the user places the picture in AddPicture mode.
        m_strPictureFilename = filename
        SetMode(FormView.FPMode.AddPicture)
    End Sub

End Class
