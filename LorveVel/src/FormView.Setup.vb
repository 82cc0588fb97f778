' Sets up the FormView editor and switches between its pages. Construction builds the XML
' serializer for the form's object graph, restores the palette height and field list width from
' the registry, creates a default printer device context and fills the reserved-word lookup
' tables. SetupView then prepares the designer's drawing control. GotoPage keeps one AxPOLARDraw
' control per page number in m_PDCtls, creating and loading a page's control on its first visit,
' moving every event handler from the previous control to the current one, and carrying grid,
' ruler, zoom and page-size settings across. The canvas is kept at twice the largest page
' dimension seen so far and the page is centred on it, so SetupView must run before the first
' GotoPage, which reads the canvas fields it sets.
Imports System
Imports System.Collections
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports TalroVel.MiForms
Imports TalroVel.MiForms.XFD
Imports AxPOLARDRAW20Lib
Imports POLARDRAW20Lib

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

    Private Const VERTRES As Integer = 10 ' device-specific vertical resolution

    Public Sub New()
        InitializeComponent()
        ' InitializeFormView uses FieldList and PageSetupDialog1, so it has to come after
        ' InitializeComponent has created them.
        InitializeFormView()
        ' Needs only the designer's PDCtl, and must run before the first GotoPage.
        SetupView()
    End Sub

    ''' <summary>
    ''' Registers extra types with the XmlSerializer for MFForm, so that members of the form graph
    ''' can hold these types when serialized. It also restores layout sizes from the registry,
    ''' creates the default printer DC and builds the reserved-word tables. If the serializer cannot
    ''' be built, the method exits before the printer DC and the reserved-word tables are set up.
    ''' </summary>
    Private Sub InitializeFormView()
        ' to allow us to construct object graphs
        Dim aryTypes(82) As Type
        aryTypes(0) = GetType(MFFormPage)
        aryTypes(1) = GetType(MFDatapath)
        aryTypes(2) = GetType(MFDatamap)
        aryTypes(3) = GetType(MFImagemap)
        aryTypes(4) = GetType(MFBusinessRule)
        aryTypes(5) = GetType(MFFormControl)
        aryTypes(6) = GetType(MFCTextGroup)
        aryTypes(7) = GetType(MFCheckboxGroup)
        aryTypes(8) = GetType(MFCheckbox)
        aryTypes(9) = GetType(MFFreeform)
        aryTypes(10) = GetType(MFFeedback)
        aryTypes(11) = GetType(MFAudioData)
        aryTypes(12) = GetType(MFExtensionData)
        aryTypes(13) = GetType(MFHidden)
        aryTypes(14) = GetType(MFPicklist)
        aryTypes(15) = GetType(MFGPS)
        aryTypes(16) = GetType(MFBarcode)
        aryTypes(17) = GetType(MFHotspot)
        aryTypes(18) = GetType(MFInkEdit)
        aryTypes(19) = GetType(MFAudioAnnotation)
        aryTypes(20) = GetType(MFPicklistValueTuple)
        aryTypes(21) = GetType(DrawingPrefs)
        aryTypes(22) = GetType(MFAnotoInfo)
        aryTypes(23) = GetType(MFStatic)
        aryTypes(24) = GetType(MFImageAnnotation)
        aryTypes(25) = GetType(MFCustomLexicon)
        aryTypes(26) = GetType(MFScript)
        aryTypes(27) = GetType(MFScriptReference)
        aryTypes(28) = GetType(MFAttachmentData)
        aryTypes(29) = GetType(XMLInstanceTree)
        aryTypes(30) = GetType(XMLInstanceElement)
        aryTypes(31) = GetType(ControlTypePriority)
        aryTypes(32) = GetType(TalroVel.MiForms.Schema.Attribute)
        aryTypes(33) = GetType(TalroVel.MiForms.Schema.Choice)
        aryTypes(34) = GetType(TalroVel.MiForms.Schema.ComplexType)
        aryTypes(35) = GetType(TalroVel.MiForms.Schema.Element)
        aryTypes(36) = GetType(TalroVel.MiForms.Schema.Facet)
        aryTypes(37) = GetType(TalroVel.MiForms.Schema.SchemaType)
        aryTypes(38) = GetType(TalroVel.MiForms.Schema.SimpleType)
        aryTypes(39) = GetType(TalroVel.MiForms.Schema.Union)
        aryTypes(40) = GetType(TalroVel.MiForms.Schema.Sequence)
        aryTypes(41) = GetType(TalroVel.MiForms.Schema.All)
        aryTypes(42) = GetType(MFValidationRule)
        aryTypes(43) = GetType(TalroVel.MiForms.Validation.SubExp)
        aryTypes(44) = GetType(TalroVel.MiForms.Validation.Field)
        aryTypes(45) = GetType(TalroVel.MiForms.Validation.ComparisonOperator)
        aryTypes(46) = GetType(TalroVel.MiForms.Validation.NumericRHSExpression)
        aryTypes(47) = GetType(TalroVel.MiForms.Validation.StringRHSExpression)
        aryTypes(48) = GetType(TalroVel.MiForms.Validation.DateRHSExpression)
        aryTypes(49) = GetType(TalroVel.MiForms.Validation.OpTuple)
        aryTypes(50) = GetType(TalroVel.MiForms.Validation.NumericOpTuple)
        aryTypes(51) = GetType(TalroVel.MiForms.Validation.StringOpTuple)
        aryTypes(52) = GetType(TalroVel.MiForms.Validation.DateOpTuple)
        aryTypes(53) = GetType(MFRegion)
        aryTypes(54) = GetType(DataPalette)
        aryTypes(55) = GetType(DataPalettePage)
        aryTypes(56) = GetType(DataPaletteItem)
        aryTypes(57) = GetType(XFDDataPalette)
        aryTypes(58) = GetType(ODBCDataPalette)
        aryTypes(59) = GetType(XSDDataPalette)
        aryTypes(60) = GetType(MFPicklistValueTupleItem)
        aryTypes(61) = GetType(MFGrid)
        aryTypes(62) = GetType(MCADataPalette)
        aryTypes(63) = GetType(FormLock)
        aryTypes(64) = GetType(MFSubformTemplate)
        aryTypes(65) = GetType(CDISCDataPalette)
        aryTypes(66) = GetType(CDISC_DataPalette.CaseReportForm)
        aryTypes(67) = GetType(CDISC_DataPalette.Item)
        aryTypes(68) = GetType(CDISC_DataPalette.ItemGroup)
        aryTypes(69) = GetType(CDISC_DataPalette.MetaDataVersion)
        aryTypes(70) = GetType(CDISC_DataPalette.OperationalDataModel)
        aryTypes(71) = GetType(CDISC_DataPalette.RequiredDetails)
        aryTypes(72) = GetType(CDISC_DataPalette.Study)
        aryTypes(73) = GetType(CDISC_DataPalette.StudyEvent)
        aryTypes(74) = GetType(CDISC_DataPalette.CDISC_DataTypes.oid)
        aryTypes(75) = GetType(CDISC_DataPalette.CDISC_DataTypes.oidref)
        aryTypes(76) = GetType(CDISC_DataPalette.CDISC_DataTypes.name)
        aryTypes(77) = GetType(CDISC_DataPalette.CDISC_DataTypes.YesOrNo)
        aryTypes(78) = GetType(CDISC_DataPalette.CDISC_DataTypes.text)
        aryTypes(79) = GetType(CDISC_DataPalette.CDISC_DataTypes.EventType)
        aryTypes(80) = GetType(CDISC_DataPalette.CDISC_DataTypes.DataType)
        aryTypes(81) = GetType(CDISC_DataPalette.CDISC_DataTypes.FileType)
        aryTypes(82) = GetType(CDISC_DataPalette.CDISC_DataTypes.datetime)
        ' The height is read before HidePalette is called; a stored 0 is treated as no value and
        ' replaced by 33.
        m_nPaletteHeight = RegMgr.ReadDwordValue("Palette_Height", "")
        If m_nPaletteHeight = 0 Then m_nPaletteHeight = 33
        HidePalette()

        ' Only a positive stored width overrides the designer width of FieldList; zero or a
        ' negative value keeps it.
        Dim nWidth As Integer = RegMgr.ReadDwordValue("FieldList_Width", "")
        If nWidth > 0 Then
            FieldList.Width = nWidth
        End If

        Try
            ' The serializer is built only once; an existing m_xmlser and the type list it was
            ' built with are kept.
            If m_xmlser Is Nothing Then
                m_xmlser = New XmlSerializer(GetType(MFForm), aryTypes)
            End If
        Catch ex As Exception
            ' On failure the user is told and the exception is dumped, and m_xmlser stays Nothing.
            Globals.MFDMsgBox("Error creating XmlSerializer", MsgBoxStyle.Critical)
            Utils.DumpException(ex)
            Exit Sub
        End Try

        ' PageSetupDialog1 edits the settings of m_PrintDoc.
        Me.PageSetupDialog1.Document = m_PrintDoc
        ' A fresh PageSettings describes the default printer, whose name is passed to CreateDC.
        Dim pagesetup As New PageSettings
        Dim sPrinterName As String = pagesetup.PrinterSettings.PrinterName

        Try
            ' With a valid default printer, a DC for that printer is created; otherwise a display
            ' DC is created so the canvas still gets a device context.
            If pagesetup.PrinterSettings.IsValid Then
                m_hDefPrinterDC = CreateDC(Nothing, sPrinterName, Nothing, Nothing)
            Else
                Globals.LogLine("creating DISPLAY-based printer DC...")
                m_hDefPrinterDC = CreateDC("DISPLAY", "", "", Nothing)
                Globals.LogLine("m_hDefPrinterDC = " & CStr(m_hDefPrinterDC.ToInt32))
            End If
        Catch ex As Exception ' no gdi32 CreateDC off Windows: the canvas gets no printer DC (0)
        End Try

        Dim s As String
        ' Words are stored lower-cased as keys, so lookups must lower-case too. Hashtable.Add
        ' throws ArgumentException on a repeated key, so each list must not contain two words that
        ' differ only by case.
        For Each s In m_aryVBResWords
            m_hashVBResWords.Add(s.ToLower, 1)
        Next
        For Each s In m_aryCSResWords
            m_hashCSResWords.Add(s.ToLower, 1)
        Next

    End Sub

    ''' <summary>
    ''' Switches the zoom and page combo boxes, mouse-wheel scrolling and the MDI parent's view and
    ''' actions toolbars together, and sets m_bIgnoreKeystrokes so that key handling can check it.
    ''' MdiParent must be a MainForm: DirectCast throws InvalidCastException for another form type,
    ''' and a missing parent gives a NullReferenceException.
    ''' </summary>
    Private Sub DisableViewControls(ByVal bDisable As Boolean)
        m_bIgnoreKeystrokes = bDisable

        If bDisable Then
            Me.ZoomComboBox.Enabled = False
            Me.PageComboBox.Enabled = False
            Me.PDCtl.AllowWheel = False
            DirectCast(MdiParent, MainForm).ViewToolBar.Enabled = False
            DirectCast(MdiParent, MainForm).ActionsToolbar.Enabled = False
        Else
            Me.ZoomComboBox.Enabled = True
            Me.PageComboBox.Enabled = True
            Me.PDCtl.AllowWheel = True
            DirectCast(MdiParent, MainForm).ViewToolBar.Enabled = True
            DirectCast(MdiParent, MainForm).ActionsToolbar.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Makes the designer's PDCtl the scratch control and applies the default view settings, page
    ''' size and canvas size. Rendering and undo are turned off first, so the setup steps below
    ''' neither draw nor record anything.
    ''' </summary>
    Public Sub SetupView()
        m_scratchPD = PDCtl

        ' turn off rendering while we're working on the page
        m_scratchPD.EnableRendering = False

        ' temporarily disable undo
        m_scratchPD.UndoSize = 1
        m_scratchPD.RecordUndo = False

        ' A 10-by-10 rectangle is added, selected, copied and pasted, then every shape is deleted,
        ' so the page ends empty after one copy-and-paste round trip through the control.
        m_scratchPD.ActivePage.Shapes.Delete()
        m_scratchPD.ActivePage.Shapes.Add(polShapeType.polRectangle, 0, 0, 10, 10)
        m_scratchPD.ActivePage.Shapes.SelectAll()
        m_scratchPD.Copy(True)
        m_scratchPD.Paste(True)
        m_scratchPD.ActivePage.Shapes.Delete()

        ' Clears the modified flag set by the shape round trip, so a freshly opened view does not
        ' count as changed.
        PDCtl.Modified = False

        PDCtl.ShowPaper = True
        PDCtl.Appearance = polAppearance.polAppearanceFlat
        PDCtl.MeasurementUnits = polMeasurementUnits.polPoints

        PDCtl.ShowGrid = False
        PDCtl.ShowGuidelines = False

        PDCtl.ShowHorizontalRuler = False
        PDCtl.ShowVerticalRuler = False

        PDCtl.RulerMeasurementUnits = polMeasurementUnits.polInches

        ' The origin is reset before the page is resized; the final origin is computed below once
        ' the canvas size is known.
        PDCtl.ActivePage.OriginX = 1
        PDCtl.ActivePage.OriginY = 1

        PDCtl.ActivePage.Width = 12240
        PDCtl.ActivePage.Height = 15840

        ' set up canvas size for rendering performance
        m_nCanvasW = CInt(PDCtl.ActivePage.Width * 2)
        m_nCanvasH = CInt(PDCtl.ActivePage.Height * 2)

        PDCtl.ActivePage.CanvasWidth = m_nCanvasW
        PDCtl.ActivePage.CanvasHeight = m_nCanvasH

        ' The page is centred on the canvas. For example, a width of 12240 gives a canvas of 24480
        ' and OriginX = (24480 - 12240) / 2 = 6120; a height of 15840 gives a canvas of 31680 and
        ' OriginY = 7920.
        PDCtl.ActivePage.OriginX = (m_nCanvasW - PDCtl.ActivePage.Width) / 2
        PDCtl.ActivePage.OriginY = (m_nCanvasH - PDCtl.ActivePage.Height) / 2


        ' Fits the whole page into the window and keeps the resulting zoom in m_zoom.
        PDCtl.ActiveWindow.FitTo(polFitType.polFitPage)
        m_zoom = PDCtl.Zoom
    End Sub

    ''' <summary>
    ''' Grows each stored canvas dimension to twice the given page dimension when the current value
    ''' is smaller, never shrinks it, and returns True if either value grew. It only updates
    ''' m_nCanvasW and m_nCanvasH, so the caller must apply them to the page. Example: with a canvas
    ''' 24480 wide, a width of 15840 gives 31680 and True, while a width of 12240 leaves 24480
    ''' unchanged.
    ''' </summary>
    Private Function ChangeCanvasSize(ByVal w As Integer, ByVal h As Integer) As Boolean
        ' set up canvas size for rendering performance
        Dim bChanged As Boolean = False
        If m_nCanvasW < (w * 2) Then
            m_nCanvasW = CInt(w * 2)
            bChanged = True
        End If
        If m_nCanvasH < (h * 2) Then
            m_nCanvasH = CInt(h * 2)
            bChanged = True
        End If
        Return bChanged
    End Function

    ''' <summary>
    ''' Replaces all guidelines with four margin lines taken from m_formPage, which must already be
    ''' the current page. In landscape, the horizontal guidelines come from the left and right
    ''' margins measured against Width, and the vertical guidelines from the top and bottom margins
    ''' measured against Height.
    ''' </summary>
    Private Sub CreateGuidelines()
        PDCtl.ActivePage.HorGuidelines.DeleteAll()
        PDCtl.ActivePage.VertGuidelines.DeleteAll()

        If PDCtl.ActivePage.Landscape Then
            PDCtl.ActivePage.HorGuidelines.Add(m_formPage.LMargin)
            PDCtl.ActivePage.HorGuidelines.Add(PDCtl.ActivePage.Width - m_formPage.RMargin)
            PDCtl.ActivePage.VertGuidelines.Add(m_formPage.TMargin)
            PDCtl.ActivePage.VertGuidelines.Add(PDCtl.ActivePage.Height - m_formPage.BMargin)
        Else
            PDCtl.ActivePage.HorGuidelines.Add(m_formPage.TMargin)
            PDCtl.ActivePage.HorGuidelines.Add(PDCtl.ActivePage.Height - m_formPage.BMargin)
            PDCtl.ActivePage.VertGuidelines.Add(m_formPage.LMargin)
            PDCtl.ActivePage.VertGuidelines.Add(PDCtl.ActivePage.Width - m_formPage.RMargin)
        End If
    End Sub

    ''' <summary>
    ''' Makes pagenum the current page and shows its drawing control. Controls are cached in
    ''' m_PDCtls by page number, with a matching shape map in m_shapeToControl, so each page's
    ''' control is created only once. It returns False only when loading a new page's stored vector
    ''' data is cancelled or fails, and in that case the previous control, page number and form page
    ''' are restored. With bCreatePage, the new page copies its size, orientation, margins and paper
    ''' size from the page being left.
    ''' </summary>
    Public Function GotoPage(ByVal pagenum As Integer, Optional ByVal bCreatePage As Boolean = False) As Boolean
        ' kill any broken group
        CheckForBrokenGroup()

        ' The previous form page and page number are kept so that a failed load can roll back.
        Dim oldFormPage As MFFormPage = CType(m_formPage, MFFormPage)
        Dim oldPageNum As Integer = m_form.PageNum

        m_form.GotoPage(pagenum)
        m_formPage = CType(m_form.Pages(pagenum), MFFormPage)

        Dim oldPD As AxPOLARDraw = Me.PDCtl
        Dim bFirstTime As Boolean = False
        ' An empty cache means this is the first page shown: oldPD is then the designer's control,
        ' no settings are copied from it, and the page is fitted only after it is made visible.
        If m_PDCtls.Count = 0 Then
            bFirstTime = True
        End If

        ' The host panel stays hidden while the controls are swapped and is shown again on both
        ' return paths.
        SplitContainer3.Panel1.Visible = False

        If m_PDCtls.Contains(pagenum) Then
            ' A cached control keeps its shapes; it is only hidden and kept from rendering until
            ' the switch is complete.
            Me.PDCtl = CType(m_PDCtls(pagenum), AxPOLARDraw)
            Me.PDCtl.Visible = False
            Me.PDCtl.EnableRendering = False
        Else
            Dim sName As String
            Dim nPgLen As Integer

            ' Each new control takes the OcxState saved for PDCtl in the form's resources, and is
            ' added to the panel between BeginInit and EndInit.
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LorveVel.FormView))

            Dim ctl As New AxPOLARDraw
            CType(ctl, System.ComponentModel.ISupportInitialize).BeginInit()

            ctl.Name = "PDCtl: page " & pagenum
            ctl.OcxState = CType(resources.GetObject("PDCtl.OcxState"), System.Windows.Forms.AxHost.State)
            ctl.TabIndex = 4
            SplitContainer3.Panel1.Controls.Add(ctl)
            CType(ctl, System.ComponentModel.ISupportInitialize).EndInit()

            ctl.Visible = False
            ' Undo recording follows the current m_bRecordUndo setting.
            ctl.RecordUndo = m_bRecordUndo

            PDCtl = ctl

            ' Every new control is given the one default printer DC handle created in
            ' InitializeFormView.
            PDCtl.SetPrinterDC(m_hDefPrinterDC.ToInt64)
            PDCtl.EnableRendering = False
            PDCtl.ShowPaper = True
            PDCtl.Appearance = polAppearance.polAppearanceFlat
            PDCtl.MeasurementUnits = polMeasurementUnits.polPoints
            ' examine this key to decide how many undo levels to allow
            sName = RegMgr.ReadStrValue("UndoCommands", "")
            ' The undo depth comes from the UndoCommands registry string. An empty value is
            ' replaced with 100 and written back, so later pages read 100; a non-numeric stored
            ' string makes CInt throw.
            If sName = "" Then
                sName = CStr(100)
                RegMgr.WriteStrValue("UndoCommands", sName, "")
            End If
            PDCtl.UndoSize = CInt(sName)
            ' The control and an empty shape map are cached before loading, and the failure branch
            ' below removes both again.
            m_PDCtls.Item(pagenum) = PDCtl
            m_shapeToControl.Item(pagenum) = New Hashtable

            ' A representation whose first dimension has length 0 or 1 counts as a page with no
            ' stored drawing; it is not loaded and gets the view's grid, guideline and ruler flags
            ' instead.
            nPgLen = m_formPage.VectorRepresentation.GetLength(0)
            If nPgLen > 1 Then
                ' The rollback also takes the new control out of the panel and disposes of it
                ' before returning False.
                If Not LoadPDRepresentation() Then
                    ' returns False if it is cancelled, or aborts due to an error.
                    m_PDCtls.Remove(pagenum)
                    m_shapeToControl.Remove(pagenum)
                    SplitContainer3.Panel1.Controls.Remove(ctl)
                    ctl.Dispose()
                    Me.PDCtl = oldPD
                    m_form.GotoPage(oldPageNum)
                    m_formPage = oldFormPage
                    SplitContainer3.Panel1.Visible = True
                    Return False
                End If
            Else
                Me.PDCtl.SnapToGrid = m_bSnapGrid
                Me.PDCtl.ShowGrid = m_bShowGrid
                Me.PDCtl.ShowGuidelines = m_bShowGuidelines
                Me.PDCtl.ShowHorizontalRuler = m_bShowRuler
                Me.PDCtl.ShowVerticalRuler = m_bShowRuler
            End If

            ' Page item locks are applied and shape positions recorded only for a newly created
            ' control, after any loading is done.
            FormLock_LockPageItems(m_form.PageNum)

            RecordPositionOfAllShapes()

        End If

        ' Handlers are added to the new control before they are removed from the old one. When the
        ' same cached page is opened again, oldPD is the same control, so each handler is added
        ' once more and then removed once, leaving exactly one subscription.
        AddHandler PDCtl.MouseUpEvent, AddressOf PDCtls_MouseUpEvent
        AddHandler PDCtl.ClickEvent, AddressOf PDCtls_ClickEvent
        AddHandler PDCtl.RulerClicked, AddressOf PDCtls_RulerClicked
        AddHandler PDCtl.ShapeClicked, AddressOf PDCtls_ShapeClicked
        AddHandler PDCtl.DblClick, AddressOf PDCtls_DblClick
        AddHandler PDCtl.KeyDownEvent, AddressOf PDCtls_KeyDownEvent
        AddHandler PDCtl.KeyUpEvent, AddressOf PDCtls_KeyUpEvent
        AddHandler PDCtl.MouseMoveEvent, AddressOf PDCtls_MouseMoveEvent

        AddHandler PDCtl.ClientUndo, AddressOf PDCtls_ClientUndo
        AddHandler PDCtl.ClientRedo, AddressOf PDCtls_ClientRedo
        AddHandler PDCtl.SelectionChanged, AddressOf PDCtls_SelectionChanged

        AddHandler PDCtl.ManagedObjectCopied, AddressOf PDCtls_ManagedObjectCopied
        AddHandler PDCtl.ManagedObjectDeleted, AddressOf PDCtls_ManagedObjectDeleted
        AddHandler PDCtl.ManagedObjectPasted, AddressOf PDCtls_ManagedObjectPasted
        AddHandler PDCtl.ManagedObjectRestored, AddressOf PDCtls_ManagedObjectRestored
        AddHandler PDCtl.ClientDefinedShapeDragged, AddressOf PDCtls_ClientDefinedShapeDragged
        AddHandler PDCtl.ModifiedEvent, AddressOf PDCtls_ModifiedEvent

        AddHandler PDCtl.BeforeShapeAdded, AddressOf PDCtls_BeforeShapeAdded
        AddHandler PDCtl.ShapeAdded, AddressOf PDCtls_ShapeAdded
        AddHandler PDCtl.ShapeStarted, AddressOf PDCtls_ShapeStarted

        ' remove old handlers to be tidy
        RemoveHandler oldPD.MouseUpEvent, AddressOf PDCtls_MouseUpEvent
        RemoveHandler oldPD.ClickEvent, AddressOf PDCtls_ClickEvent
        RemoveHandler oldPD.RulerClicked, AddressOf PDCtls_RulerClicked
        RemoveHandler oldPD.ShapeClicked, AddressOf PDCtls_ShapeClicked
        RemoveHandler oldPD.DblClick, AddressOf PDCtls_DblClick
        RemoveHandler oldPD.KeyDownEvent, AddressOf PDCtls_KeyDownEvent
        RemoveHandler oldPD.KeyUpEvent, AddressOf PDCtls_KeyUpEvent
        RemoveHandler oldPD.MouseMoveEvent, AddressOf PDCtls_MouseMoveEvent

        RemoveHandler oldPD.ClientUndo, AddressOf PDCtls_ClientUndo
        RemoveHandler oldPD.ClientRedo, AddressOf PDCtls_ClientRedo
        RemoveHandler oldPD.SelectionChanged, AddressOf PDCtls_SelectionChanged

        RemoveHandler oldPD.ManagedObjectCopied, AddressOf PDCtls_ManagedObjectCopied
        RemoveHandler oldPD.ManagedObjectDeleted, AddressOf PDCtls_ManagedObjectDeleted
        RemoveHandler oldPD.ManagedObjectPasted, AddressOf PDCtls_ManagedObjectPasted
        RemoveHandler oldPD.ManagedObjectRestored, AddressOf PDCtls_ManagedObjectRestored
        RemoveHandler oldPD.ClientDefinedShapeDragged, AddressOf PDCtls_ClientDefinedShapeDragged
        RemoveHandler oldPD.ModifiedEvent, AddressOf PDCtls_ModifiedEvent

        RemoveHandler oldPD.BeforeShapeAdded, AddressOf PDCtls_BeforeShapeAdded
        RemoveHandler oldPD.ShapeAdded, AddressOf PDCtls_ShapeAdded
        RemoveHandler oldPD.ShapeStarted, AddressOf PDCtls_ShapeStarted

        ' The new control takes the old one's size and position and fills the panel; the old
        ' control is undocked only when it is a different control.
        Me.PDCtl.Size = oldPD.Size
        Me.PDCtl.Location = oldPD.Location
        Me.PDCtl.Dock = DockStyle.Fill
        If oldPD IsNot Me.PDCtl Then oldPD.Dock = DockStyle.None

        ' Ruler units and grid spacing come from the form. After the first page, the old control's
        ' grid spacing, grid and ruler visibility, snapping, edit mode and shape tool override
        ' them, so the user's view carries over.
        PDCtl.RulerMeasurementUnits = CType(m_form.RulerUnits, polMeasurementUnits)
        PDCtl.HorizontalGrid = m_form.GridSpacing
        PDCtl.VerticalGrid = m_form.GridSpacing

        If Not bFirstTime Then
            PDCtl.VerticalGrid = oldPD.VerticalGrid
            PDCtl.HorizontalGrid = oldPD.HorizontalGrid
            PDCtl.ShowGrid = oldPD.ShowGrid
            PDCtl.SnapToGrid = oldPD.SnapToGrid
            PDCtl.ShowHorizontalRuler = oldPD.ShowHorizontalRuler
            PDCtl.ShowVerticalRuler = oldPD.ShowVerticalRuler
            PDCtl.CtlEditMode = oldPD.CtlEditMode
            PDCtl.CurrentShapeType = oldPD.CurrentShapeType
        End If

        If bCreatePage Then
            ' new page gets dimensions from current page
            PDCtl.ActivePage.Width = oldPD.ActivePage.Width
            PDCtl.ActivePage.Height = oldPD.ActivePage.Height
            PDCtl.ActivePage.Landscape = oldPD.ActivePage.Landscape
            m_formPage.LMargin = oldFormPage.LMargin
            m_formPage.RMargin = oldFormPage.RMargin
            m_formPage.TMargin = oldFormPage.TMargin
            m_formPage.BMargin = oldFormPage.BMargin
            m_formPage.PaperSizeName = oldFormPage.PaperSizeName
            m_formPage.PaperSizeWidth = oldFormPage.PaperSizeWidth
            m_formPage.PaperSizeHeight = oldFormPage.PaperSizeHeight
        End If

        ' The origin is reset before the canvas is grown and the page is centred again.
        PDCtl.ActivePage.OriginX = 1
        PDCtl.ActivePage.OriginY = 1

        ' set up canvas size for rendering performance
        Dim bSizeChanged As Boolean = False
        ' In landscape, Height is used as the horizontal extent and Width as the vertical one,
        ' both to grow the canvas and to centre the page. In portrait, 12240 by 15840 on a 24480
        ' by 31680 canvas gives an origin of 6120, 7920.
        If PDCtl.ActivePage.Landscape Then
            bSizeChanged = ChangeCanvasSize(PDCtl.ActivePage.Height, PDCtl.ActivePage.Width)
            PDCtl.ActivePage.CanvasWidth = m_nCanvasW
            PDCtl.ActivePage.CanvasHeight = m_nCanvasH
            PDCtl.ActivePage.OriginX = (m_nCanvasW - PDCtl.ActivePage.Height) / 2
            PDCtl.ActivePage.OriginY = (m_nCanvasH - PDCtl.ActivePage.Width) / 2
        Else
            bSizeChanged = ChangeCanvasSize(PDCtl.ActivePage.Width, PDCtl.ActivePage.Height)
            PDCtl.ActivePage.CanvasWidth = m_nCanvasW
            PDCtl.ActivePage.CanvasHeight = m_nCanvasH
            PDCtl.ActivePage.OriginX = (m_nCanvasW - PDCtl.ActivePage.Width) / 2
            PDCtl.ActivePage.OriginY = (m_nCanvasH - PDCtl.ActivePage.Height) / 2
        End If

        CreateGuidelines()

        ' If the canvas grew, the page is fitted again; otherwise the old zoom and viewport origin
        ' are reused so that switching pages keeps the same view.
        If Not bFirstTime Then
            If bSizeChanged Then
                PDCtl.ActiveWindow.FitTo(polFitType.polFitPage)
            Else
                PDCtl.Zoom = oldPD.Zoom
                PDCtl.ActiveWindow.ViewportOriginX = oldPD.ActiveWindow.ViewportOriginX
                PDCtl.ActiveWindow.ViewportOriginY = oldPD.ActiveWindow.ViewportOriginY
            End If
        End If

        SetDefaultFont(m_form.DPrefs)

        ' When oldPD is the same control, hiding it and then showing PDCtl leaves it visible.
        oldPD.Visible = False
        Me.PDCtl.Visible = True

        SplitContainer3.Panel1.Visible = True

        If bFirstTime Then
            PDCtl.ActiveWindow.FitTo(polFitType.polFitPage)
        End If
        DirectCast(MdiParent, MainForm).UpdateActionMenuItems()
        ' Rendering is turned back on only when m_bEnableRendering is set; otherwise it stays off
        ' as set above. Zoom is then synced from the control.
        If m_bEnableRendering Then
            PDCtl.EnableRendering = True
            Zoom = PDCtl.Zoom
        End If
        ' Clears the modified flag so that the page switch itself is not counted as an edit.
        PDCtl.Modified = False

        PDCtl.Focus()

        Return True
    End Function
End Class
