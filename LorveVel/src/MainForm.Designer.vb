<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents MenuBar1 As TD.SandBar.MenuBar
    Friend WithEvents ActionsToolbar As TD.SandBar.ToolBar
    Friend WithEvents ViewToolBar As TD.SandBar.ToolBar
    Friend WithEvents ToolsToolbar As TD.SandBar.ToolBar
    Friend WithEvents MnuFile As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmFileNew As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileOpen As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileClose As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileSave As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileSaveAs As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileImport As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmImportTELEform As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmImportXTF As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileExport As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmExportMFT As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmExportWPF As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmExportPDF As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmExportPDFForm As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmExportHTML As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmExportFieldReport As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileUpload As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFilePublishFAS As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFilePublishNOS As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFilePageSetup As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFilePrintPreview As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFilePrint As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileRecent As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFileExit As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuEdit As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmEditUndo As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditRedo As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditCut As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditCopy As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditPaste As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditDelete As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditGroup As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditUngroup As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditUngroupAll As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditAlign As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmAlignLeft As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmAlignCenter As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmAlignRight As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmAlignTop As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmAlignMiddle As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmAlignBottom As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditDistribute As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmDistributeH As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmDistributeV As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditSameSize As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmSameWidth As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmSameHeight As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmSameSize As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditRichToPlain As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditCaptions As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuView As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmViewZoomIn As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewZoomOut As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewFitWidth As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewFitHeight As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewFitWindow As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewCenter As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewGrid As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewGuidelines As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewSnap As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewRulers As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewGridSettings As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewNextPage As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmViewPrevPage As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuInsert As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmInsSel As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsRotate As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsCTextGroup As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsCheckboxGroup As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsFreeform As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsPicklist As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsGPS As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsBarcode As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsHotspot As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsInkEdit As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsAudioAnnotation As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsHidden As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsDynamicLabel As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsImageAnnotation As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsGrid As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsRegion As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsRectangle As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsRoundRectangle As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsEllipse As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsLine As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsPolygon As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsText As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsTextBox As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsRichText As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmInsPicture As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuPage As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmPageInsFirst As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPageInsLast As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPageInsBefore As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPageInsAfter As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPageDelete As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPageOrder As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuForm As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmFormProperties As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormTabOrder As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormValidation As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormScript As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormScriptWM As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormJSIDE As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormScriptJS As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormXMLSchema As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormSpell As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormSections As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormColumns As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormReapplyForm As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormReapplyPage As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmFormFASVersion As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuDataPalettes As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmAddPalette As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPaletteXSD As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPaletteXFD As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPaletteODBC As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPaletteCDISC As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmPaletteMCA As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmRemovePalette As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuTools As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmToolsDrawingPrefs As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmToolsOptions As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuWindow As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmWindowCascade As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmWindowTileH As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmWindowTileV As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuHelp As TD.SandBar.MenuBarItem
    Friend WithEvents MnuItmHelpTopics As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmHelpAbout As TD.SandBar.MenuButtonItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuBar1 = New TD.SandBar.MenuBar()
        Me.ActionsToolbar = New TD.SandBar.ToolBar()
        Me.ViewToolBar = New TD.SandBar.ToolBar()
        Me.ToolsToolbar = New TD.SandBar.ToolBar()
        Me.MnuFile = New TD.SandBar.MenuBarItem()
        Me.MnuItmFileNew = New TD.SandBar.MenuButtonItem("&New...")
        Me.MnuItmFileOpen = New TD.SandBar.MenuButtonItem("&Open...")
        Me.MnuItmFileClose = New TD.SandBar.MenuButtonItem("&Close")
        Me.MnuItmFileSave = New TD.SandBar.MenuButtonItem("&Save")
        Me.MnuItmFileSaveAs = New TD.SandBar.MenuButtonItem("Save &As...")
        Me.MnuItmFileImport = New TD.SandBar.MenuButtonItem("&Import")
        Me.MnuItmImportTELEform = New TD.SandBar.MenuButtonItem("&TELEform XML...")
        Me.MnuItmImportXTF = New TD.SandBar.MenuButtonItem("&FormBridge XTF...")
        Me.MnuItmFileExport = New TD.SandBar.MenuButtonItem("&Export")
        Me.MnuItmExportMFT = New TD.SandBar.MenuButtonItem("&MFT Template...")
        Me.MnuItmExportWPF = New TD.SandBar.MenuButtonItem("&WPF MFT Template...")
        Me.MnuItmExportPDF = New TD.SandBar.MenuButtonItem("&PDF...")
        Me.MnuItmExportPDFForm = New TD.SandBar.MenuButtonItem("PDF &Form...")
        Me.MnuItmExportHTML = New TD.SandBar.MenuButtonItem("&HTML Form...")
        Me.MnuItmExportFieldReport = New TD.SandBar.MenuButtonItem("Field &Report...")
        Me.MnuItmFileUpload = New TD.SandBar.MenuButtonItem("&Upload to Server...")
        Me.MnuItmFilePublishFAS = New TD.SandBar.MenuButtonItem("Publish to FAS + MOD&5...")
        Me.MnuItmFilePublishNOS = New TD.SandBar.MenuButtonItem("Publish to &NOS5...")
        Me.MnuItmFilePageSetup = New TD.SandBar.MenuButtonItem("Page Set&up...")
        Me.MnuItmFilePrintPreview = New TD.SandBar.MenuButtonItem("Print Pre&view...")
        Me.MnuItmFilePrint = New TD.SandBar.MenuButtonItem("&Print...")
        Me.MnuItmFileRecent = New TD.SandBar.MenuButtonItem("Recent &Files")
        Me.MnuItmFileExit = New TD.SandBar.MenuButtonItem("E&xit")
        Me.MnuEdit = New TD.SandBar.MenuBarItem()
        Me.MnuItmEditUndo = New TD.SandBar.MenuButtonItem("&Undo")
        Me.MnuItmEditRedo = New TD.SandBar.MenuButtonItem("&Redo")
        Me.MnuItmEditCut = New TD.SandBar.MenuButtonItem("Cu&t")
        Me.MnuItmEditCopy = New TD.SandBar.MenuButtonItem("&Copy")
        Me.MnuItmEditPaste = New TD.SandBar.MenuButtonItem("&Paste")
        Me.MnuItmEditDelete = New TD.SandBar.MenuButtonItem("&Delete")
        Me.MnuItmEditGroup = New TD.SandBar.MenuButtonItem("&Group")
        Me.MnuItmEditUngroup = New TD.SandBar.MenuButtonItem("U&ngroup")
        Me.MnuItmEditUngroupAll = New TD.SandBar.MenuButtonItem("Ungroup &All")
        Me.MnuItmEditAlign = New TD.SandBar.MenuButtonItem("A&lign")
        Me.MnuItmAlignLeft = New TD.SandBar.MenuButtonItem("&Left")
        Me.MnuItmAlignCenter = New TD.SandBar.MenuButtonItem("&Center")
        Me.MnuItmAlignRight = New TD.SandBar.MenuButtonItem("&Right")
        Me.MnuItmAlignTop = New TD.SandBar.MenuButtonItem("&Top")
        Me.MnuItmAlignMiddle = New TD.SandBar.MenuButtonItem("&Middle")
        Me.MnuItmAlignBottom = New TD.SandBar.MenuButtonItem("&Bottom")
        Me.MnuItmEditDistribute = New TD.SandBar.MenuButtonItem("D&istribute")
        Me.MnuItmDistributeH = New TD.SandBar.MenuButtonItem("&Horizontally")
        Me.MnuItmDistributeV = New TD.SandBar.MenuButtonItem("&Vertically")
        Me.MnuItmEditSameSize = New TD.SandBar.MenuButtonItem("Make Same &Size")
        Me.MnuItmSameWidth = New TD.SandBar.MenuButtonItem("&Width")
        Me.MnuItmSameHeight = New TD.SandBar.MenuButtonItem("&Height")
        Me.MnuItmSameSize = New TD.SandBar.MenuButtonItem("&Both")
        Me.MnuItmEditRichToPlain = New TD.SandBar.MenuButtonItem("Convert Rich Text to Plain Te&xt")
        Me.MnuItmEditCaptions = New TD.SandBar.MenuButtonItem("Set Captions from Na&mes")
        Me.MnuView = New TD.SandBar.MenuBarItem()
        Me.MnuItmViewZoomIn = New TD.SandBar.MenuButtonItem("Zoom &In")
        Me.MnuItmViewZoomOut = New TD.SandBar.MenuButtonItem("Zoom &Out")
        Me.MnuItmViewFitWidth = New TD.SandBar.MenuButtonItem("Fit &Width")
        Me.MnuItmViewFitHeight = New TD.SandBar.MenuButtonItem("Fit &Height")
        Me.MnuItmViewFitWindow = New TD.SandBar.MenuButtonItem("Fit Win&dow")
        Me.MnuItmViewCenter = New TD.SandBar.MenuButtonItem("&Center")
        Me.MnuItmViewGrid = New TD.SandBar.MenuButtonItem("&Grid")
        Me.MnuItmViewGuidelines = New TD.SandBar.MenuButtonItem("G&uidelines")
        Me.MnuItmViewSnap = New TD.SandBar.MenuButtonItem("&Snap to Grid")
        Me.MnuItmViewRulers = New TD.SandBar.MenuButtonItem("&Rulers")
        Me.MnuItmViewGridSettings = New TD.SandBar.MenuButtonItem("Grid and Ruler Se&ttings...")
        Me.MnuItmViewNextPage = New TD.SandBar.MenuButtonItem("&Next Page")
        Me.MnuItmViewPrevPage = New TD.SandBar.MenuButtonItem("&Previous Page")
        Me.MnuInsert = New TD.SandBar.MenuBarItem()
        Me.MnuItmInsSel = New TD.SandBar.MenuButtonItem("&Select")
        Me.MnuItmInsRotate = New TD.SandBar.MenuButtonItem("&Rotate")
        Me.MnuItmInsCTextGroup = New TD.SandBar.MenuButtonItem("&Text Field")
        Me.MnuItmInsCheckboxGroup = New TD.SandBar.MenuButtonItem("&Checkbox Group")
        Me.MnuItmInsFreeform = New TD.SandBar.MenuButtonItem("&Freeform")
        Me.MnuItmInsPicklist = New TD.SandBar.MenuButtonItem("Pick&list")
        Me.MnuItmInsGPS = New TD.SandBar.MenuButtonItem("&GPS")
        Me.MnuItmInsBarcode = New TD.SandBar.MenuButtonItem("&Barcode")
        Me.MnuItmInsHotspot = New TD.SandBar.MenuButtonItem("&Hotspot")
        Me.MnuItmInsInkEdit = New TD.SandBar.MenuButtonItem("&Ink Edit")
        Me.MnuItmInsAudioAnnotation = New TD.SandBar.MenuButtonItem("&Audio Annotation")
        Me.MnuItmInsHidden = New TD.SandBar.MenuButtonItem("Hi&dden Field")
        Me.MnuItmInsDynamicLabel = New TD.SandBar.MenuButtonItem("Dynamic La&bel")
        Me.MnuItmInsImageAnnotation = New TD.SandBar.MenuButtonItem("I&mage Annotation")
        Me.MnuItmInsGrid = New TD.SandBar.MenuButtonItem("Gri&d")
        Me.MnuItmInsRegion = New TD.SandBar.MenuButtonItem("R&egion")
        Me.MnuItmInsRectangle = New TD.SandBar.MenuButtonItem("Rectangle")
        Me.MnuItmInsRoundRectangle = New TD.SandBar.MenuButtonItem("Rounded Rectangle")
        Me.MnuItmInsEllipse = New TD.SandBar.MenuButtonItem("Ellipse")
        Me.MnuItmInsLine = New TD.SandBar.MenuButtonItem("Line")
        Me.MnuItmInsPolygon = New TD.SandBar.MenuButtonItem("Polygon")
        Me.MnuItmInsText = New TD.SandBar.MenuButtonItem("Plain Text")
        Me.MnuItmInsTextBox = New TD.SandBar.MenuButtonItem("Text Box")
        Me.MnuItmInsRichText = New TD.SandBar.MenuButtonItem("Rich Text")
        Me.MnuItmInsPicture = New TD.SandBar.MenuButtonItem("Picture...")
        Me.MnuPage = New TD.SandBar.MenuBarItem()
        Me.MnuItmPageInsFirst = New TD.SandBar.MenuButtonItem("Insert Page &First")
        Me.MnuItmPageInsLast = New TD.SandBar.MenuButtonItem("Insert Page &Last")
        Me.MnuItmPageInsBefore = New TD.SandBar.MenuButtonItem("Insert Page &Before")
        Me.MnuItmPageInsAfter = New TD.SandBar.MenuButtonItem("Insert Page &After")
        Me.MnuItmPageDelete = New TD.SandBar.MenuButtonItem("&Delete Page")
        Me.MnuItmPageOrder = New TD.SandBar.MenuButtonItem("Page &Order...")
        Me.MnuForm = New TD.SandBar.MenuBarItem()
        Me.MnuItmFormProperties = New TD.SandBar.MenuButtonItem("Form &Properties...")
        Me.MnuItmFormTabOrder = New TD.SandBar.MenuButtonItem("&Tab Order...")
        Me.MnuItmFormValidation = New TD.SandBar.MenuButtonItem("&Validation Rules...")
        Me.MnuItmFormScript = New TD.SandBar.MenuButtonItem("Edit &Script...")
        Me.MnuItmFormScriptWM = New TD.SandBar.MenuButtonItem("Edit &Windows Mobile Script...")
        Me.MnuItmFormJSIDE = New TD.SandBar.MenuButtonItem("&JavaScript IDE...")
        Me.MnuItmFormScriptJS = New TD.SandBar.MenuButtonItem("&Mobile Web Script...")
        Me.MnuItmFormXMLSchema = New TD.SandBar.MenuButtonItem("Edit &XML Schema...")
        Me.MnuItmFormSpell = New TD.SandBar.MenuButtonItem("Spell Chec&k")
        Me.MnuItmFormSections = New TD.SandBar.MenuButtonItem("Auto Set Sect&ions")
        Me.MnuItmFormColumns = New TD.SandBar.MenuButtonItem("Auto Set &Columns and Rows")
        Me.MnuItmFormReapplyForm = New TD.SandBar.MenuButtonItem("Reapply Drawing Preferences to &Form")
        Me.MnuItmFormReapplyPage = New TD.SandBar.MenuButtonItem("Reapply Drawing Preferences to P&age")
        Me.MnuItmFormFASVersion = New TD.SandBar.MenuButtonItem("Check FAS &Version")
        Me.MnuDataPalettes = New TD.SandBar.MenuBarItem()
        Me.MnuItmAddPalette = New TD.SandBar.MenuButtonItem("&Add Data Palette")
        Me.MnuItmPaletteXSD = New TD.SandBar.MenuButtonItem("&XML Schema (XSD)...")
        Me.MnuItmPaletteXFD = New TD.SandBar.MenuButtonItem("&Workplace Forms (XFD)...")
        Me.MnuItmPaletteODBC = New TD.SandBar.MenuButtonItem("&ODBC Data Source...")
        Me.MnuItmPaletteCDISC = New TD.SandBar.MenuButtonItem("&CDISC ODM...")
        Me.MnuItmPaletteMCA = New TD.SandBar.MenuButtonItem("&MCA")
        Me.MnuItmRemovePalette = New TD.SandBar.MenuButtonItem("&Remove Data Palette")
        Me.MnuTools = New TD.SandBar.MenuBarItem()
        Me.MnuItmToolsDrawingPrefs = New TD.SandBar.MenuButtonItem("&Drawing Preferences...")
        Me.MnuItmToolsOptions = New TD.SandBar.MenuButtonItem("&Options...")
        Me.MnuWindow = New TD.SandBar.MenuBarItem()
        Me.MnuItmWindowCascade = New TD.SandBar.MenuButtonItem("&Cascade")
        Me.MnuItmWindowTileH = New TD.SandBar.MenuButtonItem("Tile &Horizontally")
        Me.MnuItmWindowTileV = New TD.SandBar.MenuButtonItem("Tile &Vertically")
        Me.MnuHelp = New TD.SandBar.MenuBarItem()
        Me.MnuItmHelpTopics = New TD.SandBar.MenuButtonItem("&Help Topics")
        Me.MnuItmHelpAbout = New TD.SandBar.MenuButtonItem("&About...")
        Me.SuspendLayout()
        '
        'MenuBar1
        '
        Me.MenuBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuFile, Me.MnuEdit, Me.MnuView, Me.MnuInsert, Me.MnuPage, Me.MnuForm, Me.MnuDataPalettes, Me.MnuTools, Me.MnuWindow, Me.MnuHelp})
        Me.MenuBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MenuBar1.Name = "MenuBar1"
        Me.MenuBar1.OwnerForm = Me
        Me.MenuBar1.TabIndex = 0
        '
        'MnuFile
        '
        Me.MnuFile.Text = "&File"
        Me.MnuItmFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.MnuItmFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.MnuItmFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.MnuItmFileSave.BeginGroup = True
        Me.MnuItmFileImport.BeginGroup = True
        Me.MnuItmFileImport.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmImportTELEform, Me.MnuItmImportXTF})
        Me.MnuItmExportPDF.BeginGroup = True
        Me.MnuItmExportHTML.BeginGroup = True
        Me.MnuItmFileExport.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmExportMFT, Me.MnuItmExportWPF, Me.MnuItmExportPDF, Me.MnuItmExportPDFForm, Me.MnuItmExportHTML, Me.MnuItmExportFieldReport})
        Me.MnuItmFileUpload.BeginGroup = True
        Me.MnuItmFilePageSetup.BeginGroup = True
        Me.MnuItmFilePrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.MnuItmFileRecent.BeginGroup = True
        Me.MnuItmFileExit.BeginGroup = True
        Me.MnuFile.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmFileNew, Me.MnuItmFileOpen, Me.MnuItmFileClose, Me.MnuItmFileSave, Me.MnuItmFileSaveAs, Me.MnuItmFileImport, Me.MnuItmFileExport, Me.MnuItmFileUpload, Me.MnuItmFilePublishFAS, Me.MnuItmFilePublishNOS, Me.MnuItmFilePageSetup, Me.MnuItmFilePrintPreview, Me.MnuItmFilePrint, Me.MnuItmFileRecent, Me.MnuItmFileExit})
        '
        'MnuEdit
        '
        Me.MnuEdit.Text = "&Edit"
        Me.MnuItmEditUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.MnuItmEditRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlY
        Me.MnuItmEditCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.MnuItmEditCut.BeginGroup = True
        Me.MnuItmEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.MnuItmEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.MnuItmEditDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.MnuItmEditGroup.BeginGroup = True
        Me.MnuItmEditAlign.BeginGroup = True
        Me.MnuItmAlignTop.BeginGroup = True
        Me.MnuItmEditAlign.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmAlignLeft, Me.MnuItmAlignCenter, Me.MnuItmAlignRight, Me.MnuItmAlignTop, Me.MnuItmAlignMiddle, Me.MnuItmAlignBottom})
        Me.MnuItmEditDistribute.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmDistributeH, Me.MnuItmDistributeV})
        Me.MnuItmEditSameSize.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmSameWidth, Me.MnuItmSameHeight, Me.MnuItmSameSize})
        Me.MnuItmEditRichToPlain.BeginGroup = True
        Me.MnuEdit.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmEditUndo, Me.MnuItmEditRedo, Me.MnuItmEditCut, Me.MnuItmEditCopy, Me.MnuItmEditPaste, Me.MnuItmEditDelete, Me.MnuItmEditGroup, Me.MnuItmEditUngroup, Me.MnuItmEditUngroupAll, Me.MnuItmEditAlign, Me.MnuItmEditDistribute, Me.MnuItmEditSameSize, Me.MnuItmEditRichToPlain, Me.MnuItmEditCaptions})
        '
        'MnuView
        '
        Me.MnuView.Text = "&View"
        Me.MnuItmViewGrid.BeginGroup = True
        Me.MnuItmViewNextPage.BeginGroup = True
        Me.MnuView.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmViewZoomIn, Me.MnuItmViewZoomOut, Me.MnuItmViewFitWidth, Me.MnuItmViewFitHeight, Me.MnuItmViewFitWindow, Me.MnuItmViewCenter, Me.MnuItmViewGrid, Me.MnuItmViewGuidelines, Me.MnuItmViewSnap, Me.MnuItmViewRulers, Me.MnuItmViewGridSettings, Me.MnuItmViewNextPage, Me.MnuItmViewPrevPage})
        '
        'MnuInsert
        '
        Me.MnuInsert.Text = "&Insert"
        Me.MnuItmInsSel.Tag = FormView.FPMode.Sel
        Me.MnuItmInsRotate.Tag = FormView.FPMode.Rotate
        Me.MnuItmInsCTextGroup.BeginGroup = True
        Me.MnuItmInsCTextGroup.Tag = FormView.FPMode.AddCTextGroup
        Me.MnuItmInsCheckboxGroup.Tag = FormView.FPMode.AddCheckboxGroup
        Me.MnuItmInsFreeform.Tag = FormView.FPMode.AddFreeform
        Me.MnuItmInsPicklist.Tag = FormView.FPMode.AddPicklist
        Me.MnuItmInsGPS.Tag = FormView.FPMode.AddGPS
        Me.MnuItmInsBarcode.Tag = FormView.FPMode.AddBarcode
        Me.MnuItmInsHotspot.Tag = FormView.FPMode.AddHotspot
        Me.MnuItmInsInkEdit.Tag = FormView.FPMode.AddInkEdit
        Me.MnuItmInsAudioAnnotation.Tag = FormView.FPMode.AddAudioAnnotation
        Me.MnuItmInsHidden.Tag = FormView.FPMode.AddHidden
        Me.MnuItmInsDynamicLabel.Tag = FormView.FPMode.AddDynamicLabel
        Me.MnuItmInsImageAnnotation.Tag = FormView.FPMode.AddImageAnnotation
        Me.MnuItmInsGrid.Tag = FormView.FPMode.AddGrid
        Me.MnuItmInsRegion.Tag = FormView.FPMode.AddRegion
        Me.MnuItmInsRectangle.BeginGroup = True
        Me.MnuItmInsRectangle.Tag = FormView.FPMode.AddRectangle
        Me.MnuItmInsRoundRectangle.Tag = FormView.FPMode.AddRoundRectangle
        Me.MnuItmInsEllipse.Tag = FormView.FPMode.AddEllipse
        Me.MnuItmInsLine.Tag = FormView.FPMode.AddLine
        Me.MnuItmInsPolygon.Tag = FormView.FPMode.AddPolygon
        Me.MnuItmInsText.Tag = FormView.FPMode.AddText
        Me.MnuItmInsTextBox.Tag = FormView.FPMode.AddTextBox
        Me.MnuItmInsRichText.Tag = FormView.FPMode.AddRichText
        Me.MnuItmInsPicture.Tag = FormView.FPMode.AddPicture
        Me.MnuInsert.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmInsSel, Me.MnuItmInsRotate, Me.MnuItmInsCTextGroup, Me.MnuItmInsCheckboxGroup, Me.MnuItmInsFreeform, Me.MnuItmInsPicklist, Me.MnuItmInsGPS, Me.MnuItmInsBarcode, Me.MnuItmInsHotspot, Me.MnuItmInsInkEdit, Me.MnuItmInsAudioAnnotation, Me.MnuItmInsHidden, Me.MnuItmInsDynamicLabel, Me.MnuItmInsImageAnnotation, Me.MnuItmInsGrid, Me.MnuItmInsRegion, Me.MnuItmInsRectangle, Me.MnuItmInsRoundRectangle, Me.MnuItmInsEllipse, Me.MnuItmInsLine, Me.MnuItmInsPolygon, Me.MnuItmInsText, Me.MnuItmInsTextBox, Me.MnuItmInsRichText, Me.MnuItmInsPicture})
        '
        'MnuPage
        '
        Me.MnuPage.Text = "&Page"
        Me.MnuItmPageDelete.BeginGroup = True
        Me.MnuItmPageOrder.BeginGroup = True
        Me.MnuPage.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmPageInsFirst, Me.MnuItmPageInsLast, Me.MnuItmPageInsBefore, Me.MnuItmPageInsAfter, Me.MnuItmPageDelete, Me.MnuItmPageOrder})
        '
        'MnuForm
        '
        Me.MnuForm.Text = "F&orm"
        Me.MnuItmFormScript.BeginGroup = True
        Me.MnuItmFormXMLSchema.BeginGroup = True
        Me.MnuItmFormSpell.Shortcut = System.Windows.Forms.Shortcut.F7
        Me.MnuItmFormReapplyForm.BeginGroup = True
        Me.MnuItmFormFASVersion.BeginGroup = True
        Me.MnuForm.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmFormProperties, Me.MnuItmFormTabOrder, Me.MnuItmFormValidation, Me.MnuItmFormScript, Me.MnuItmFormScriptWM, Me.MnuItmFormJSIDE, Me.MnuItmFormScriptJS, Me.MnuItmFormXMLSchema, Me.MnuItmFormSpell, Me.MnuItmFormSections, Me.MnuItmFormColumns, Me.MnuItmFormReapplyForm, Me.MnuItmFormReapplyPage, Me.MnuItmFormFASVersion})
        '
        'MnuDataPalettes
        '
        Me.MnuDataPalettes.Text = "&Data Palettes"
        Me.MnuItmAddPalette.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmPaletteXSD, Me.MnuItmPaletteXFD, Me.MnuItmPaletteODBC, Me.MnuItmPaletteCDISC, Me.MnuItmPaletteMCA})
        Me.MnuDataPalettes.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmAddPalette, Me.MnuItmRemovePalette})
        '
        'MnuTools
        '
        Me.MnuTools.Text = "&Tools"
        Me.MnuTools.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmToolsDrawingPrefs, Me.MnuItmToolsOptions})
        '
        'MnuWindow
        '
        Me.MnuWindow.Text = "&Window"
        Me.MnuWindow.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmWindowCascade, Me.MnuItmWindowTileH, Me.MnuItmWindowTileV})
        '
        'MnuHelp
        '
        Me.MnuHelp.Text = "&Help"
        Me.MnuItmHelpTopics.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.MnuHelp.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmHelpTopics, Me.MnuItmHelpAbout})
        '
        'ActionsToolbar
        '
        Me.ActionsToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionsToolbar.Name = "ActionsToolbar"
        Me.ActionsToolbar.TabIndex = 1
        Me.ActionsToolbar.Text = "Actions"
        '
        'ViewToolBar
        '
        Me.ViewToolBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ViewToolBar.Name = "ViewToolBar"
        Me.ViewToolBar.TabIndex = 2
        Me.ViewToolBar.Text = "View"
        '
        'ToolsToolbar
        '
        Me.ToolsToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolsToolbar.Name = "ToolsToolbar"
        Me.ToolsToolbar.TabIndex = 3
        Me.ToolsToolbar.Text = "Tools"
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 740)
        Me.Controls.Add(Me.ToolsToolbar)
        Me.Controls.Add(Me.ViewToolBar)
        Me.Controls.Add(Me.ActionsToolbar)
        Me.Controls.Add(Me.MenuBar1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuBar1
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Designer"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
