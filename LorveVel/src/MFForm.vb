' Holds a complete form definition and writes it out as one MI-FORM XML element. The definition
' covers an ordered list of pages and their controls, data paths, business and validation rules,
' audio, extension and attachment data, subform templates, custom lexica, up to three scripts, and
' the session, security, server and web preferences. WriteXML writes the form-level attributes and
' preference elements itself and hands each child collection to that object's own WriteXML. A page
' cursor, m_pageNum, starts at -1; NextPage, PrevPage and GotoPage move it, and the InsertPage
' methods insert relative to it. The rename methods keep stored references and script source in
' step by rewriting them with regular expressions. CompensateForEarlierVersion upgrades data
' loaded from an older system version, and PrepareForVersionedSave adapts the data to
' m_nSystemVersion before it is written.
Imports TalroVel.MiForms
Imports TalroVel.MiForms.Validation
Imports TalroVel.MiForms.BizRules
Imports System.Text.RegularExpressions

''' <summary>
''' Marked Serializable, so runtime serialization copies the whole object graph. Every field type
''' reachable from here must also be serializable: the page and collection contents, the scripts,
''' and the subscriber list that backs the PageSizePropertyChanged event.
''' </summary>
<System.Serializable()> _
Public Class MFForm

    ''' <summary>
    ''' Members run as consecutive integers from 0 (Version4_x) to 9 (Version10_0).
    ''' CompensateForEarlierVersion receives these as plain integers, and EmitXMLSystemVersion maps
    ''' each member to its XML text, so a new member should go at the end and get its own
    ''' EmitXMLSystemVersion branch.
    ''' </summary>
    Enum SystemVersions
        Version4_x = 0
        Version5_0
        Version6_0
        Version7_0
        Version8_0
        Version8_5
        Version8_6
        Version9_0
        Version9_5
        Version10_0
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so CTextGroup = 1 and RadioButton = 16, and a default value of 0
    ''' matches no member. Controls report one of these through ShapeType, and several methods here
    ''' branch on it to pick the control class they cast to.
    ''' </summary>
    Enum ShapeType
        CTextGroup = 1
        CheckboxGroup
        Freeform
        Hidden
        Picklist
        GPS
        Barcode
        Hotspot
        InkEdit
        AudioAnnotation
        DynamicLabel
        ImageAnnotation
        Grid
        Region
        Checkbox
        RadioButton
    End Enum

    ''' <summary>
    ''' Explicit values 0 to 2; SetAnotoInfo stores the chosen mode in m_nAnotoMode and GetAnotoInfo
    ''' hands it back.
    ''' </summary>
    Enum AnotoModeType
        SinglePattern = 0
        PatternPerPage = 1
        Notebook = 2
    End Enum

    ''' <summary>
    ''' StartClosed is 0, the default for both web header settings. WriteXML maps each member to an
    ''' upper-case WEB_PREFS attribute value.
    ''' </summary>
    Enum ExpansionType
        StartClosed
        StartOpen
        AlwaysOpen
    End Enum

    ''' <summary>
    ''' Raised only when CustomPageSize actually changes value, or when CustomPageSize_PG is given a
    ''' size that differs from the stored one.
    ''' </summary>
    Public Event PageSizePropertyChanged()

    ''' <summary>
    ''' Unit selector passed to FormView.ConvertFromTwips and ConvertToTwips by CustomPageSize_PG,
    ''' so changing it changes how the stored twips sizes are shown and entered.
    ''' </summary>
    Private m_nRulerUnits As Integer = 2
    Private m_nGridSpacing As Integer = 2834646
    Private m_nSaveCount As Integer = 0
    ''' <summary>
    ''' Drives version-specific behaviour: PrepareForVersionedSave branches on it, WriteXML strips
    ''' descriptor brackets for Version4_x and emits SYSTEM_VERSION from it, and each page's
    ''' WriteXML receives it.
    ''' </summary>
    Private m_nSystemVersion As SystemVersions = SystemVersions.Version4_x
    ''' <summary>
    ''' MFFormPage objects in display order; the list index is the zero-based page index used by the
    ''' cursor methods, while WriteXML numbers pages from 1.
    ''' </summary>
    Private m_pages As New ArrayList
    ''' <summary>
    ''' MFAnotoInfo entries read by WriteXML: item 0 supplies the notebook and cache settings, and
    ''' each entry produces one pattern map per page.
    ''' </summary>
    Private m_AnotoInfo As New ArrayList
    Private m_AnotoInfoCompat As New MFAnotoInfo
    ''' <summary>
    ''' Page cursor, set to -1 in New so that the first NextPage call lands on index 0.
    ''' </summary>
    Private m_pageNum As Integer
    Private _xBGResolutions As List(Of UInt32) = New List(Of UInt32)
    ''' <summary>
    ''' Decimal digits built in New. PropGrid_FormID parses this text with Convert.ToUInt32, so any
    ''' replacement value must remain a non-negative decimal within UInt32 range for the property
    ''' grid to read it.
    ''' </summary>
    Private m_strFormID As String
    Private m_strVersion As String = "1.0"
    Private m_strVerLastPubFAS As String = ""
    Private m_bFASVerification As Boolean = False
    ''' <summary>
    ''' Set to the construction time. WriteXML emits a non-zero RELEASE_TIME only when this value is
    ''' later than the moment of writing.
    ''' </summary>
    Private m_dtRelease As Date = Now
    Private m_strName As String = "New Form"
    Private m_strDescription As String = "New Form"
    Private m_strDescriptor As String = ""
    Private m_bClientSideReco As Boolean = True
    Private m_bServerSideReco As Boolean = False
    ''' <summary>
    ''' Written with one decimal place as RECO_THRESHOLD. CompensateForEarlierVersion resets it to
    ''' 60 for target versions 3 through 9.
    ''' </summary>
    Private m_fRecoThreshold As Single = 60
    ''' <summary>
    ''' New creates m_xScript and m_xScriptJS. m_xScriptWM stays Nothing until EnableScriptWM runs,
    ''' which is why the rename methods check it before use.
    ''' </summary>
    Private m_xScript As MFScript
    Private m_xScriptWM As MFScript
    Private m_xScriptJS As MFScript

    Private m_POD As Boolean = False

    Private m_strAnotoPadData As String = ""
    ''' <summary>
    ''' Set together by SetAnotoInfo and returned by GetAnotoInfo. WriteXML builds pattern ranges
    ''' from the MFAnotoInfo objects in m_AnotoInfo, not from these fields.
    ''' </summary>
    Private m_nAnotoBeginOct1, m_nAnotoBeginOct2 As Integer
    Private m_nAnotoBeginOct3, m_nAnotoBeginOct4 As Integer
    Private m_nAnotoEndOct1, m_nAnotoEndOct2 As Integer
    Private m_nAnotoEndOct3, m_nAnotoEndOct4 As Integer
    Private m_nAnotoMode As AnotoModeType = AnotoModeType.SinglePattern

    Private m_bAllowSharedSessions As Boolean = False
    ''' <summary>
    ''' In WriteXML, 1 writes AUTO_EXPORT and 2 writes AUTO_SHARE; 0 or any other value writes
    ''' neither attribute.
    ''' </summary>
    Private m_nAutoAnotoInk As Integer = 0
    ''' <summary>
    ''' In WriteXML, 0, 1 and 2 become NOTHING, WARN and DISCARD. The default 1 gives WARN, and a
    ''' value outside 0 to 2 omits PICKLIST_EXPIRED.
    ''' </summary>
    Private m_nPicklistExpired As Integer = 1
    ''' <summary>
    ''' In WriteXML, 0, 1 and 2 become SAVE, DISCARD and NOTHING; a value outside that range omits
    ''' LOW_BATT.
    ''' </summary>
    Private m_nLowBatt As Integer = 0
    Private m_bAllowErase As Boolean = True
    Private m_bEncryption As Boolean = True
    ''' <summary>
    ''' In WriteXML, 0, 1 and 2 become WHEN_AVAILABLE, ALWAYS and NEVER inside CRYPT_PREFS.
    ''' </summary>
    Private m_nHTTPS As Integer = 0 'When available
    ''' <summary>
    ''' In WriteXML, 0, 1 and 2 become USER, USER_AND_DEVICE and USER_ON_DEVICE inside AUTH_PREFS.
    ''' </summary>
    Private m_nAuthType As Integer = 0 'User only

    Private m_bAuthOnStart As Boolean = False
    ''' <summary>
    ''' Written as AUTH_ON_START YES or NO inside AUTH_PREFS. The DefaultValue attribute only tells
    ''' the property grid which value counts as unchanged.
    ''' </summary>
    <System.ComponentModel.Category("Security")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.DisplayName("Authenticate On Start")> _
    <System.ComponentModel.Description("Require authentication when the form is loaded")> _
    Public Property AuthOnStart As Boolean
        Get
            Return m_bAuthOnStart
        End Get
        Set(value As Boolean)
            m_bAuthOnStart = value
        End Set
    End Property

    Private m_bAuthOnFinish As Boolean = False
    ''' <summary>
    ''' Written as AUTH_ON_FINISH YES or NO inside AUTH_PREFS, next to AUTH_ON_START.
    ''' </summary>
    <System.ComponentModel.Category("Security")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.DisplayName("Authenticate On Finish")> _
    <System.ComponentModel.Description("Require authentication when the form is finished")> _
    Public Property AuthOnFinish As Boolean
        Get
            Return m_bAuthOnFinish
        End Get
        Set(value As Boolean)
            m_bAuthOnFinish = value
        End Set
    End Property

    Private m_strHostName As String = ""
    ''' <summary>
    ''' Both ports are written with CStr into SERVER_PREFS and are not range-checked here.
    ''' </summary>
    Private m_nHTTPPort As Integer = 80
    Private m_nHTTPSPort As Integer = 443
    Private m_bForceAudio As Boolean = True
    Private m_bRecoFeedback As Boolean = False
    ''' <summary>
    ''' MFDatapath objects. ControlNameChange rewrites their datamaps' MiField, and
    ''' DeleteUnreferencedObjects scans their extension references and rule feedback.
    ''' </summary>
    Private m_aryDatapaths As New ArrayList
    ''' <summary>
    ''' Form-level MFBusinessRule objects. ConvertBizRules4xTo5xScripts turns some of them into an
    ''' OnValidate handler, and WriteXML writes each one.
    ''' </summary>
    Private m_aryBusinessRules As New ArrayList
    ''' <summary>
    ''' MFAudioData keyed by Name. AddAudioData replaces a same-named entry in place, and
    ''' DeleteUnreferencedObjects drops entries no wave feedback refers to.
    ''' </summary>
    Private m_aryAudioData As New ArrayList
    ''' <summary>
    ''' MFExtensionData keyed by Name. AddExtensionData replaces a same-named entry in place, and
    ''' DeleteUnreferencedObjects drops entries nothing refers to.
    ''' </summary>
    Private m_aryExtensionData As New ArrayList
    ''' <summary>
    ''' MFAttachmentData keyed by ID. The 4.x branch of PrepareForVersionedSave empties this list.
    ''' </summary>
    Private m_aryAttachmentData As New ArrayList
    Private m_arySubformTemplates As New ArrayList
    Private m_aryCustomLexica As New ArrayList 'Ver 1.57 feature
    ''' <summary>
    ''' Items are enumerated as MFValidationRule in PreLoadProcessing and PrepareForVersionedSave,
    ''' but as Validation.ValidationRule in WriteXML. Each stored item must therefore convert to
    ''' both types, or the typed For Each throws InvalidCastException.
    ''' </summary>
    Private m_aryValidationRules As New ArrayList
    ''' <summary>
    ''' CustomWidth and CustomHeight hold the custom size in twips; CustomPageSize_PG converts them
    ''' to and from ruler units.
    ''' </summary>
    Private m_bCustomPageSize As Boolean = False
    Private m_fCustomWidth As Single
    Private m_fCustomHeight As Single

    ''' <summary>
    ''' Plain integers written by WriteXML as BARCODESTART and BARCODESTOP through CStr.
    ''' </summary>
    Private m_nBarcodeStartChar As Integer = 27
    Private m_nBarcodeStopChar As Integer = 29

    <System.ComponentModel.Description("A list of background resolutions to include with the form in DPI")> _
    <System.ComponentModel.Category("General")> _
    <System.ComponentModel.DisplayName("Background Resolutions")> _
    Public Property BGResolutions() As List(Of UInt32)
        Get
            ' Returns the live list, so callers add or remove resolutions directly. The setter
            ' replaces the list reference outright.
            Return _xBGResolutions
        End Get
        Set(ByVal value As List(Of UInt32))
            _xBGResolutions = value
        End Set
    End Property

    '** Begin additions for ver 2.01 of XML package

    'Property: XMLRootElement
    'Data path root element
    <System.ComponentModel.Browsable(False)> _
    Public Property XMLRootElement() As String
        Get
            ' Kept only as stored state; nothing in this class reads it, and WriteXML does not
            ' emit it.
            Return _strXMLRootElement
        End Get
        Set(ByVal Value As String)
            _strXMLRootElement = Value
        End Set
    End Property
    Private _strXMLRootElement As String

    'Property: XMLInstanceTree
    'Tree of data path elements.
    <System.ComponentModel.Browsable(False)> _
    Public Property XMLTree() As XMLInstanceTree
        Get
            ' Returns the stored tree reference; WriteXML does not emit it.
            Return _xXMLTree
        End Get
        Set(ByVal Value As XMLInstanceTree)
            _xXMLTree = Value
        End Set
    End Property
    Private _xXMLTree As XMLInstanceTree

    '** End additions

    Public Property SystemVersion() As SystemVersions
        Get
            Return m_nSystemVersion
        End Get
        Set(ByVal Value As SystemVersions)
            m_nSystemVersion = Value
        End Set
    End Property

    Private m_dPrefs As New DrawingPrefs

    Public Overloads Property DPrefs() As DrawingPrefs
        Get
            ' Passed to each page's BuildPDFForm, so replacing it changes how the PDF export draws
            ' every page.
            Return m_dPrefs
        End Get
        Set(ByVal Value As DrawingPrefs)
            m_dPrefs = Value
        End Set
    End Property

    Public Overloads Property RulerUnits() As Integer
        Get
            Return m_nRulerUnits
        End Get
        Set(ByVal Value As Integer)
            m_nRulerUnits = Value
        End Set
    End Property

    Public Overloads Property GridSpacing() As Integer
        Get
            Return m_nGridSpacing
        End Get
        Set(ByVal Value As Integer)
            m_nGridSpacing = Value
        End Set
    End Property

    Public Overloads Property SaveCount() As Integer
        Get
            Return m_nSaveCount
        End Get
        Set(ByVal Value As Integer)
            m_nSaveCount = Value
        End Set
    End Property

    Public Property AnotoInfo() As ArrayList
        Get
            Return m_AnotoInfo
        End Get
        Set(ByVal Value As ArrayList)
            m_AnotoInfo = Value
        End Set
    End Property

    Public Overloads Property Pages() As ArrayList
        Get
            Return m_pages
        End Get
        Set(ByVal Value As ArrayList)
            m_pages = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only; only NextPage, PrevPage, GotoPage and InsertPageFirst move the cursor. It is -1
    ''' until one of them does, including after pages are added through InsertPageLast.
    ''' </summary>
    Public ReadOnly Property PageNum() As Integer
        Get
            Return m_pageNum
        End Get
    End Property

    Public ReadOnly Property PageCount() As Integer
        Get
            ' Counts the current m_pages list, so it follows any list assigned through Pages.
            Return m_pages.Count
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
     Public Overloads Property FormID() As String
        Get
            Return m_strFormID
        End Get
        Set(ByVal Value As String)
            ' Stores the new ID and then calls FormIdChange, whose body is empty. The MFScript
            ' objects that received the ID when they were built are not touched here.
            m_strFormID = Value
            FormIdChange(m_strFormID)
        End Set
    End Property

    ''' <summary>
    ''' Property-grid view of FormID as a number. Its setter goes through FormID, so FormIdChange
    ''' runs on that path as well.
    ''' </summary>
    <System.ComponentModel.DisplayName("ID")> _
    <System.ComponentModel.Category("General")> _
    <System.ComponentModel.Description("Unique ID for the form")> _
    Public Property PropGrid_FormID() As UInteger
        Get
            ' Convert.ToUInt32 parses the stored text as decimal. It returns 0 for Nothing and
            ' throws FormatException or OverflowException for text that is not digits or is
            ' outside UInt32.
            PropGrid_FormID = Convert.ToUInt32(m_strFormID)
        End Get
        Set(ByVal value As UInteger)
            FormID = CStr(value)
        End Set
    End Property

    <System.ComponentModel.Category("General")> _
    <System.ComponentModel.Description("Displayed form name")> _
    Public Overloads Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    <System.ComponentModel.Category("General")> _
    <System.ComponentModel.Description("Detailed description of the form")> _
    Public Overloads Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overloads Property Version() As String
        Get
            Return m_strVersion
        End Get
        Set(ByVal Value As String)
            m_strVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Property-grid view of the revision string as a whole number.
    ''' </summary>
    <System.ComponentModel.Category("General")> _
    <System.ComponentModel.Description("Revision number of the form")> _
    <System.ComponentModel.DisplayName("Revision")> _
    Public Overloads Property PropGrid_Version() As UInteger
        Get
            ' The text goes through Culture.ConvertToDouble, and Convert.ToUInt32 then rounds to
            ' the nearest integer, with halves going to the even neighbour. A string that converts
            ' to 1.0 shows as 1.
            PropGrid_Version = Convert.ToUInt32(Culture.ConvertToDouble(m_strVersion))
        End Get
        Set(ByVal value As UInteger)
            ' Stores the integer as plain text, so after an edit in the grid Version holds text
            ' like "3" with no decimal part.
            Version = value.ToString
        End Set
    End Property


    Public Property FASVerification() As Boolean
        Get
            Return m_bFASVerification
        End Get
        Set(ByVal Value As Boolean)
            m_bFASVerification = Value
        End Set
    End Property


    Public Overloads Property VerLastPubFAS() As String
        Get
            Return m_strVerLastPubFAS
        End Get
        Set(ByVal Value As String)
            m_strVerLastPubFAS = Value
        End Set
    End Property

    ''' <summary>
    ''' May embed control names in square brackets; ValidateDescriptor checks them.
    ''' ControlNameChange replaces the descriptor only when the whole string equals the old control
    ''' name, so bracketed names inside a longer descriptor are left unchanged.
    ''' </summary>
    <System.ComponentModel.DisplayName("Descriptor")> _
    <System.ComponentModel.TypeConverter(GetType(FormDescriptorPG))> _
    <System.ComponentModel.Description("The descriptor used to identify the form to an end user")> _
    <System.ComponentModel.Category("General")> _
    Public Overloads Property Descriptor() As String
        Get
            Return m_strDescriptor
        End Get
        Set(ByVal Value As String)
            m_strDescriptor = Value
        End Set
    End Property

    Public Property ClientSideReco() As Boolean
        Get
            Return m_bClientSideReco
        End Get
        Set(ByVal Value As Boolean)
            m_bClientSideReco = Value
        End Set
    End Property

    Public Property ServerSideReco() As Boolean
        Get
            Return m_bServerSideReco
        End Get
        Set(ByVal Value As Boolean)
            m_bServerSideReco = Value
        End Set
    End Property

    Public Property RecoThreshold() As Single
        Get
            Return m_fRecoThreshold
        End Get
        Set(ByVal Value As Single)
            m_fRecoThreshold = Value
        End Set
    End Property

    Public Overloads Property ReleaseTime() As Date
        Get
            Return m_dtRelease
        End Get
        Set(ByVal Value As Date)
            m_dtRelease = Value
        End Set
    End Property

    Public Property AllowSharedSessions() As Boolean
        Get
            Return m_bAllowSharedSessions
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowSharedSessions = Value
        End Set
    End Property

    Public Property AutoAnotoInk() As Integer
        Get
            Return m_nAutoAnotoInk
        End Get
        Set(ByVal Value As Integer)
            m_nAutoAnotoInk = Value
        End Set
    End Property

    Public Property PicklistExpired() As Integer
        Get
            Return m_nPicklistExpired
        End Get
        Set(ByVal Value As Integer)
            m_nPicklistExpired = Value
        End Set
    End Property

    Public Property LowBatt() As Integer
        Get
            Return m_nLowBatt
        End Get
        Set(ByVal Value As Integer)
            m_nLowBatt = Value
        End Set
    End Property

    Public Property Encryption() As Boolean
        Get
            Return m_bEncryption
        End Get
        Set(ByVal Value As Boolean)
            m_bEncryption = Value
        End Set
    End Property

    Public Property HTTPS() As Integer
        Get
            Return m_nHTTPS
        End Get
        Set(ByVal Value As Integer)
            m_nHTTPS = Value
        End Set
    End Property


    Public Property AuthType() As Integer
        Get
            Return m_nAuthType
        End Get
        Set(ByVal Value As Integer)
            m_nAuthType = Value
        End Set
    End Property


    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.DisplayName("Allow Erase")> _
    <System.ComponentModel.Description("Allow erasing on the form")> _
    <System.ComponentModel.Category("Security")> _
    Public Property AllowErase() As Boolean
        Get
            Return m_bAllowErase
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowErase = Value
        End Set
    End Property


    Public Property HostName() As String
        Get
            Return m_strHostName
        End Get
        Set(ByVal Value As String)
            m_strHostName = Value
        End Set
    End Property

    Public Property HTTPPort() As Integer
        Get
            Return m_nHTTPPort
        End Get
        Set(ByVal Value As Integer)
            m_nHTTPPort = Value
        End Set
    End Property

    Public Property HTTPSPort() As Integer
        Get
            Return m_nHTTPSPort
        End Get
        Set(ByVal Value As Integer)
            m_nHTTPSPort = Value
        End Set
    End Property

    Public Property ForceAudio() As Boolean
        Get
            Return m_bForceAudio
        End Get
        Set(ByVal Value As Boolean)
            m_bForceAudio = Value
        End Set
    End Property

    Public Property RecoFeedback() As Boolean
        Get
            Return m_bRecoFeedback
        End Get
        Set(ByVal Value As Boolean)
            m_bRecoFeedback = Value
        End Set
    End Property

    Public ReadOnly Property Datapaths() As ArrayList
        Get
            Return m_aryDatapaths
        End Get
    End Property

    Public ReadOnly Property BusinessRules() As ArrayList
        Get
            Return m_aryBusinessRules
        End Get
    End Property

    Public ReadOnly Property ValidationRules() As ArrayList
        Get
            Return m_aryValidationRules
        End Get
    End Property

    Public ReadOnly Property AudioData() As ArrayList
        Get
            Return m_aryAudioData
        End Get
    End Property

    Public ReadOnly Property ExtensionData() As ArrayList
        Get
            Return m_aryExtensionData
        End Get
    End Property

    Public ReadOnly Property AttachmentData() As ArrayList
        Get
            Return m_aryAttachmentData
        End Get
    End Property

    Public ReadOnly Property SubformTemplates() As ArrayList
        Get
            Return m_arySubformTemplates
        End Get
    End Property

    Public ReadOnly Property CustomLexica() As ArrayList
        Get
            Return m_aryCustomLexica
        End Get
    End Property

    Public Property Script() As MFScript
        Get
            Return m_xScript
        End Get
        Set(ByVal value As MFScript)
            m_xScript = value
        End Set
    End Property

    Public Property ScriptWM() As MFScript
        Get
            Return m_xScriptWM
        End Get
        Set(ByVal value As MFScript)
            m_xScriptWM = value
        End Set
    End Property

    Public Property ScriptJS() As MFScript
        Get
            Return m_xScriptJS
        End Get
        Set(ByVal value As MFScript)
            m_xScriptJS = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Custom Page Size")> _
    <System.ComponentModel.Category("Page Sizing")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Description("Use custom page size for form")> _
    Public Property CustomPageSize() As Boolean
        Get
            Return m_bCustomPageSize
        End Get
        Set(ByVal Value As Boolean)
            ' The event fires only on a real change, so setting the current value again does not
            ' trigger a page-size refresh.
            If Not m_bCustomPageSize = Value Then
                m_bCustomPageSize = Value
                RaiseEvent PageSizePropertyChanged()
            End If
        End Set
    End Property

    <System.ComponentModel.DisplayName("Page Size")> _
    <System.ComponentModel.DefaultValue("0, 0")> _
    <System.ComponentModel.Category("Page Sizing")> _
    <System.ComponentModel.Description("Specify custom page size")> _
    Public Property CustomPageSize_PG() As SizeF
        Get
            ' Converts the stored twips into the current ruler units and rounds each dimension to
            ' four decimal places for display.
            Return New SizeF(Math.Round(FormView.ConvertFromTwips(m_nRulerUnits, CustomWidth), 4), _
                             Math.Round(FormView.ConvertFromTwips(m_nRulerUnits, CustomHeight), 4))
        End Get
        Set(ByVal Value As SizeF)
            ' When either dimension differs from the stored CustomWidth or CustomHeight, both
            ' dimensions are converted to twips using the current ruler units, rounded to four
            ' places, and then PageSizePropertyChanged fires once.
            If Not Value.Width = CustomWidth Or Not Value.Height = CustomHeight Then
                CustomWidth = Math.Round(FormView.ConvertToTwips(m_nRulerUnits, Value.Width), 4)
                CustomHeight = Math.Round(FormView.ConvertToTwips(m_nRulerUnits, Value.Height), 4)
                RaiseEvent PageSizePropertyChanged()
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property CustomWidth() As Single
        Get
            Return m_fCustomWidth
        End Get
        Set(ByVal Value As Single)
            m_fCustomWidth = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property CustomHeight() As Single
        Get
            Return m_fCustomHeight
        End Get
        Set(ByVal Value As Single)
            m_fCustomHeight = Value
        End Set
    End Property

    ' Added in v2.04
    Public Overloads Property BarcodeStartChar() As Integer
        Get
            Return m_nBarcodeStartChar
        End Get
        Set(ByVal Value As Integer)
            m_nBarcodeStartChar = Value
        End Set
    End Property
    Public Overloads Property BarcodeStopChar() As Integer
        Get
            Return m_nBarcodeStopChar
        End Get
        Set(ByVal Value As Integer)
            m_nBarcodeStopChar = Value
        End Set
    End Property

    Public Property DataPalettes() As List(Of DataPalette)
        Get
            Return _DataPalettes
        End Get
        Set(ByVal value As List(Of DataPalette))
            _DataPalettes = value
        End Set
    End Property
    ''' <summary>
    ''' Instantiated at construction, so the getter returns a usable empty list until a caller
    ''' assigns another one.
    ''' </summary>
    Private _DataPalettes As New List(Of DataPalette)

    Public Property NextFormControlID() As Long
        Get
            Return _NextFormControlID
        End Get
        Set(ByVal value As Long)
            _NextFormControlID = value
        End Set
    End Property
    ''' <summary>
    ''' Starts at 1 and is advanced only through GetNextFormControlID or the setter, so
    ''' GetNextFormControlID never returns 0 on a new form.
    ''' </summary>
    Private _NextFormControlID As Long = 1

    Public Property ScriptProject() As MFScriptProject
        Get
            Return _ScriptProject
        End Get
        Set(ByVal value As MFScriptProject)
            _ScriptProject = value
        End Set
    End Property
    Private _ScriptProject As MFScriptProject = Nothing

    Public Property ScriptProjectWM() As MFScriptProject
        Get
            Return _ScriptProjectWM
        End Get
        Set(ByVal value As MFScriptProject)
            _ScriptProjectWM = value
        End Set
    End Property
    Private _ScriptProjectWM As MFScriptProject = Nothing

    ' Added in v5.23
    Public Property POD() As Boolean
        Get
            Return m_POD
        End Get
        Set(ByVal Value As Boolean)
            m_POD = Value
        End Set
    End Property

    Public Property Notes() As String
        Get
            Return _Notes
        End Get
        Set(ByVal value As String)
            _Notes = value
        End Set
    End Property
    Private _Notes As String = ""

    <System.ComponentModel.Category("Advanced")> _
    <System.ComponentModel.Description("If set to True, script is compiled at design time rather than run time")> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.DisplayName("Precompile Script")> _
    Public Property PrecompileScript() As Boolean
        Get
            Return _PrecompileScript
        End Get
        Set(ByVal value As Boolean)
            _PrecompileScript = value
        End Set
    End Property
    Private _PrecompileScript As Boolean = True

    Public Property FormLock() As FormLock
        Get
            Return _FormLock
        End Get
        Set(ByVal value As FormLock)
            _FormLock = value
        End Set
    End Property
    ''' <summary>
    ''' A FormLock object created at construction; only the property accessors touch it here.
    ''' </summary>
    Private _FormLock As New FormLock

    Public Property WebControlHeaderExpansion As ExpansionType
        Get
            Return _WebControlHeaderExpansion
        End Get
        Set(value As ExpansionType)
            _WebControlHeaderExpansion = value
        End Set
    End Property
    ''' <summary>
    ''' Both header settings start as StartClosed and are written as CONTROL_HEADER and PAGE_HEADER
    ''' inside WEB_PREFS.
    ''' </summary>
    Private _WebControlHeaderExpansion As ExpansionType = MFForm.ExpansionType.StartClosed

    Public Property WebPageHeaderExpansion As ExpansionType
        Get
            Return _WebPageHeaderExpansion
        End Get
        Set(value As ExpansionType)
            _WebPageHeaderExpansion = value
        End Set
    End Property
    Private _WebPageHeaderExpansion As ExpansionType = MFForm.ExpansionType.StartClosed

    ''' <summary>
    ''' Backed by _AllowWebSVG, which defaults to True; WriteXML does not emit this setting.
    ''' </summary>
    Public Property AlloweWebSVG As Boolean
        Get
            Return _AllowWebSVG
        End Get
        Set(value As Boolean)
            _AllowWebSVG = value
        End Set
    End Property
    Private _AllowWebSVG As Boolean = True

    Public Sub New()
        ' A cursor of -1 means no current page, so NextPage moves to page 0 and InsertPageAfter
        ' inserts at index 0.
        m_pageNum = -1

        Dim dtJan1970 As New Date(1970, 1, 1)
        Dim lSeconds As Long

        ' In VB, / binds tighter than Mod, so the divisor is 1000000000 / 1000 = 1000000 and the
        ' ID is the tick difference since 1970 modulo one million. A difference ending in 7654321
        ' gives 654321. The result always falls between 0 and 999999, which fits PropGrid_FormID's
        ' UInt32 parse.
        lSeconds = CType((Now.Ticks - dtJan1970.Ticks) Mod 1000000000 / 1000, Long)
        m_strFormID = lSeconds.ToString()
        m_dtRelease.AddSeconds(-1)
        ' Both scripts receive the new form ID at construction; the final True flag selects the JS
        ' variant used by ScriptJS, and no WM script is created here.
        m_xScript = New MFScript(m_strFormID, False, False)
        m_xScriptJS = New MFScript(m_strFormID, False, True)
    End Sub

    Public Sub EnableScriptWM()
        ' Safe to call repeatedly: an existing WM script is kept, and a new one is built only
        ' while the field is Nothing, using the current form ID with the WM flag set.
        If m_xScriptWM Is Nothing Then
            m_xScriptWM = New MFScript(m_strFormID, True, False)
        End If
    End Sub


    ' Purpose : Go to next page
    ' Inputs  : None
    ' Outputs : Returns existing next page, or null if at end 
    '           Also increments page num
    Public Overloads Function NextPage() As MFFormPage
        ' At the last index the cursor stays put and Nothing is returned. With no pages and the
        ' cursor at -1, Count - 1 is also -1, so an empty form returns Nothing too.
        If m_pageNum = m_pages.Count - 1 Then
            Return Nothing
        Else
            m_pageNum = m_pageNum + 1
            Return CType(m_pages.Item(m_pageNum), MFFormPage)
        End If
    End Function

    ' Purpose : Go to previous page
    ' Inputs  : None
    ' Outputs : Returns existing previous page, or null if top 
    '           Also decrements page num
    Public Overloads Function PrevPage() As MFFormPage
        ' Only index 0 counts as the top. The cursor must already be on a page, because from the
        ' initial -1 it would step to -2 and ArrayList.Item would throw.
        If m_pageNum = 0 Then
            Return Nothing
        Else
            m_pageNum = m_pageNum - 1
            Return CType(m_pages.Item(m_pageNum), MFFormPage)
        End If
    End Function

    ' Purpose : Go to indicated page
    ' Inputs  : pagenum - zero based page index
    ' Outputs : pagenum on success, -1 if pagenum out of range
    '           Sets internal page counter to pagenum on success
    Public Overloads Function GotoPage(ByVal pagenum As Integer) As Integer
        ' Valid indexes are 0 to Count - 1. On failure the cursor is left unchanged and -1 is
        ' returned, which is also the value the cursor holds before any navigation.
        If pagenum > m_pages.Count - 1 Or pagenum < 0 Then
            Return -1
        Else
            m_pageNum = pagenum
            Return pagenum
        End If
    End Function

    ' Purpose : Inserts a new page at the end
    ' Inputs  : none
    ' Outputs : Returns index of new page
    Public Overloads Function InsertPageLast() As Integer
        ' Appends without moving the cursor. The default name uses Count + 1, because + binds
        ' tighter than &, so a form with two pages proposes "Page 3" with the localized page word;
        ' GetUniquePageName adds a letter suffix if that name is already taken.
        Dim xNewPG As MFFormPage = New MFFormPage

        ' The back-reference to this form is set before the page is named or added, so the page
        ' already knows its form when it joins the list.
        xNewPG.SetForm(Me)
        xNewPG.Name = GetUniquePageName(rm.GetString("Page") & " " & m_pages.Count + 1)
        m_pages.Add(xNewPG)

        Return (m_pages.Count - 1)
    End Function

    ' Purpose : Inserts a new page at the head
    ' Inputs  : none
    ' Outputs : Returns index of new page
    Public Overloads Function InsertPageFirst() As Integer
        Dim xNewPG As MFFormPage = New MFFormPage

        xNewPG.SetForm(Me)

        ' The new page is always proposed as number 1; if that name exists, GetUniquePageName
        ' turns it into something like "Page 1a".
        xNewPG.Name = GetUniquePageName(rm.GetString("Page") & " 1")
        m_pages.Insert(0, xNewPG)
        ' Every existing page shifts down one index, so the cursor is incremented to stay on the
        ' same page. From -1 it becomes 0, which is the new page itself.
        m_pageNum = m_pageNum + 1

        Return (0)
    End Function

    ' Purpose : Inserts a new page before the current page
    ' Inputs  : none
    ' Outputs : Returns index of new page
    Public Overloads Function InsertPageBefore() As Integer
        Dim xNewPG As MFFormPage = New MFFormPage

        xNewPG.SetForm(Me)
        ' The new page takes the current index and the previously current page moves to m_pageNum
        ' + 1, so the cursor and return value now refer to the new page. The cursor must be
        ' between 0 and Count, since Insert throws for -1.
        xNewPG.Name = GetUniquePageName(rm.GetString("Page") & " " & m_pageNum + 1)
        m_pages.Insert(m_pageNum, xNewPG)
        m_pageNum = m_pageNum
        Return (m_pageNum)
    End Function

    ' Purpose : Inserts a new page after the current page
    ' Inputs  : none
    ' Outputs : Returns index of new page
    Public Overloads Function InsertPageAfter() As Integer
        Dim xNewPG As MFFormPage = New MFFormPage

        xNewPG.SetForm(Me)
        ' The new page goes directly after the current one and is named for position m_pageNum +
        ' 2. The cursor stays on the old page, and the return value is the new page's index; from
        ' -1 this inserts at index 0.
        xNewPG.Name = GetUniquePageName(rm.GetString("Page") & " " & m_pageNum + 2)
        m_pages.Insert(m_pageNum + 1, xNewPG)
        Return (m_pageNum + 1)
    End Function

    ''' <summary>
    ''' Stores the begin and end octets, mode and pad data in the scalar fields, and GetAnotoInfo
    ''' returns the same values through its ByRef arguments. Neither method touches m_AnotoInfo.
    ''' </summary>
    Public Sub SetAnotoInfo(ByVal bo1 As Integer, ByVal bo2 As Integer, ByVal bo3 As Integer, _
    ByVal bo4 As Integer, ByVal eo1 As Integer, ByVal eo2 As Integer, _
    ByVal eo3 As Integer, ByVal eo4 As Integer, ByVal mode As AnotoModeType, ByVal paddata As String)
        m_nAnotoBeginOct1 = bo1
        m_nAnotoBeginOct2 = bo2
        m_nAnotoBeginOct3 = bo3
        m_nAnotoBeginOct4 = bo4
        m_nAnotoEndOct1 = eo1
        m_nAnotoEndOct2 = eo2
        m_nAnotoEndOct3 = eo3
        m_nAnotoEndOct4 = eo4
        m_nAnotoMode = mode
        m_strAnotoPadData = paddata
    End Sub

    Public Sub GetAnotoInfo(ByRef bo1 As Integer, ByRef bo2 As Integer, ByRef bo3 As Integer, _
        ByRef bo4 As Integer, ByRef eo1 As Integer, ByRef eo2 As Integer, _
        ByRef eo3 As Integer, ByRef eo4 As Integer, ByRef mode As AnotoModeType, ByRef paddata As String)
        bo1 = m_nAnotoBeginOct1
        bo2 = m_nAnotoBeginOct2
        bo3 = m_nAnotoBeginOct3
        bo4 = m_nAnotoBeginOct4
        eo1 = m_nAnotoEndOct1
        eo2 = m_nAnotoEndOct2
        eo3 = m_nAnotoEndOct3
        eo4 = m_nAnotoEndOct4
        mode = m_nAnotoMode
        paddata = m_strAnotoPadData
    End Sub

    ''' <summary>
    ''' Removing first means a template that is already present is moved to the end instead of
    ''' appearing twice. ArrayList.Contains and Remove use Equals, which is reference equality
    ''' unless MFSubformTemplate overrides it.
    ''' </summary>
    Public Sub AddSubformTemplate(ByRef xsf As MFSubformTemplate)
        RemoveSubformTemplate(xsf)
        m_arySubformTemplates.Add(xsf)
    End Sub

    Public Sub RemoveSubformTemplate(ByRef xsf As MFSubformTemplate)
        If m_arySubformTemplates.Contains(xsf) Then
            m_arySubformTemplates.Remove(xsf)
        End If
    End Sub

    Public Overloads Sub AddAttachmentData(ByRef xad As MFAttachmentData)
        ' Drops any existing entry for xad.ID before appending, so the new object ends up last in
        ' the list.
        RemoveAttachmentData(xad.ID)
        m_aryAttachmentData.Add(xad)
    End Sub

    Public Overloads Sub RemoveAttachmentData(ByVal nWhich As Integer)
        ' Removes by position; an index outside 0 to Count - 1 makes ArrayList.RemoveAt throw
        ' ArgumentOutOfRangeException.
        m_aryAttachmentData.RemoveAt(nWhich)
    End Sub

    Public Function GetAttachmentDataByID(ByVal strID As String) As MFAttachmentData
        'Searches the list of attachments for item with ID matching strID.  If found
        'object is returned, if not, null is returned

        Dim xAttachment As MFAttachmentData

        ' Linear scan that returns the first attachment whose ID equals strID, or Nothing when
        ' none matches.
        For Each xAttachment In m_aryAttachmentData
            If xAttachment.ID = strID Then
                Return xAttachment
            End If
        Next

        Return Nothing
    End Function

    Public Overloads Sub RemoveAttachmentData(ByVal strID As String)
        Dim xad As MFAttachmentData = Nothing
        
        Dim xadTest As MFAttachmentData
        ' The loop only records the match, keeping the last one found, and the removal happens
        ' after it because changing an ArrayList during For Each throws InvalidOperationException.
        ' At most one entry is removed per call.
        For Each xadTest In m_aryAttachmentData
            If xadTest.ID = strID Then
                xad = xadTest
            End If
        Next

        If xad IsNot Nothing Then
            m_aryAttachmentData.Remove(xad)
        End If
    End Sub

    'v2.01 updated
    Public Overloads Sub AddExtensionData(ByRef xed As MFExtensionData)
        Dim i As Integer
        Dim xEDTest As MFExtensionData

        ' Replaces the first same-named entry in place. For [A, B, C] and a new B', Insert gives
        ' [A, B', B, C] and RemoveAt(i + 1) gives [A, B', C]. Exit Sub is needed because the list
        ' has just changed.
        For i = 0 To m_aryExtensionData.Count - 1
            xEDTest = CType(m_aryExtensionData.Item(i), MFExtensionData)
            If xEDTest.Name = xed.Name Then
                m_aryExtensionData.Insert(i, xed)
                m_aryExtensionData.RemoveAt(i + 1)
                Exit Sub
            End If
        Next

        m_aryExtensionData.Add(xed)
    End Sub

    'v2.01 updated
    Public Overloads Sub AddAudioData(ByRef xad As MFAudioData)
        Dim i As Integer
        Dim xADTest As MFAudioData

        ' Same in-place replacement as AddExtensionData: the first entry with the same Name is
        ' swapped out at its position, and a new name is appended at the end.
        For i = 0 To m_aryAudioData.Count - 1
            xADTest = CType(m_aryAudioData.Item(i), MFAudioData)
            If xADTest.Name = xad.Name Then
                m_aryAudioData.Insert(i, xad)
                m_aryAudioData.RemoveAt(i + 1)
                Exit Sub
            End If
        Next

        m_aryAudioData.Add(xad)
    End Sub

    ''' <summary>
    ''' Builds a set of every control name on every page, plus the names of the checkboxes inside
    ''' checkbox groups. Each rule's CheckFields then tests its field references against that set.
    ''' </summary>
    Public Function CheckValidationRuleFields(ByVal xrules As ArrayList, ByRef strRuleName As String, ByRef strRuleError As String) As Boolean
        'Checks that all rules in list have a source and target value.  On
        'success (all values populated) the function returns true.  On failure
        'strRuleName is filled with the string name of the first rule found with
        'problems, strRuleError is filled with the text indicating the error,
        'and false is returned

        Dim xControls As Hashtable = New Hashtable
        For Each xPage As LorveVel.MFFormPage In m_pages
            For Each xControl As LorveVel.MFFormControl In xPage.ControlList
                ' Control names can repeat across pages, so Contains guards the first Add.
                If Not xControls.Contains(xControl.Name) Then
                    xControls.Add(xControl.Name, 1)
                End If
                If TypeOf xControl Is LorveVel.MFCheckboxGroup Then
                    For Each xCheckbox As LorveVel.MFCheckbox In TryCast(xControl, LorveVel.MFCheckboxGroup).Checkboxes
                        ' Checkbox names are added without that guard, so each must differ from
                        ' every name already collected; Hashtable.Add throws ArgumentException on
                        ' a repeat.
                        xControls.Add(xCheckbox.Name, 1)
                    Next
                End If
            Next
        Next

        ' Stops at the first failing rule and sets strRuleName to its ShortDescription, while
        ' CheckFields fills strRuleError. On success neither ByRef argument is changed by this
        ' method.
        For Each xrule As MFValidationRule In xrules
            If Not xrule.CheckFields(xControls, strRuleError) Then
                strRuleName = xrule.ShortDescription
                Return False
            End If
        Next

        Return True
    End Function

    Public Overloads Sub CustomLexiconNameChange(ByVal strOld As String, ByVal strNew As String)
        'Update all references to old custom lexicon name to new name

        Dim xPage As MFFormPage
        Dim xControl As MFFormControl
        Dim xLexCtrl As MFCTextGroup
        Dim xFF As MFFreeform

        For Each xPage In m_pages
            For Each xControl In xPage.ControlList
                ' Only CTextGroup and Freeform controls carry a CustomLexicon here; other shape
                ' types are left alone.
                Select Case xControl.ShapeType
                    Case MFForm.ShapeType.CTextGroup
                        xLexCtrl = CType(xControl, MFCTextGroup)
                        If xLexCtrl.CustomLexicon = strOld Then
                            xLexCtrl.CustomLexicon = strNew
                        End If
                    Case MFForm.ShapeType.Freeform
                        xFF = CType(xControl, MFFreeform)
                        If xFF.CustomLexicon = strOld Then
                            xFF.CustomLexicon = strNew
                        End If
                End Select
            Next
        Next

        'Update script
        m_xScript.Source = System.Text.RegularExpressions.Regex.Replace(m_xScript.Source, "(<MiCode\(Page.*"")" & System.Text.RegularExpressions.Regex.Escape(strOld) & "(""\)>)", "$1" & strNew & "$2")
        ' The preceding line has already rewritten m_xScript, which dereferences it without a
        ' check. Matches are text that opens with <MiCode(Page and ends with "old")>, with strOld
        ' escaped so that regex characters in it are taken literally. The WM script is rewritten
        ' only when it exists, and ScriptJS is not rewritten.
        If m_xScriptWM IsNot Nothing Then
            m_xScriptWM.Source = System.Text.RegularExpressions.Regex.Replace(m_xScriptWM.Source, "(<MiCode\(Page.*"")" & System.Text.RegularExpressions.Regex.Escape(strOld) & "(""\)>)", "$1" & strNew & "$2")
        End If
    End Sub

    Public Sub PageNameChange(ByVal strOld As String, ByVal strNew As String)
        'Originally added because the compiler folks didn't want to use an ID
        'to reference a page in the Page_Access script calls, so instead they
        'use the names. If the user changes the page name, need to find all references
        'to the old name in the script so it can be rewritten

        m_xScript.Source = System.Text.RegularExpressions.Regex.Replace(m_xScript.Source, "(<MiCode\(Page.*"")" & System.Text.RegularExpressions.Regex.Escape(strOld) & "(""\)>)", "$1" & strNew & "$2")
        ' The preceding line rewrites m_xScript without a Nothing check, so it must exist before a
        ' page is renamed. The greedy .* does not cross line breaks, so each match stays within
        ' one line of script. For example, text like <MiCode(Page, "Intro")> becomes <MiCode(Page,
        ' "Welcome")> when Intro is renamed to Welcome.
        If m_xScriptWM IsNot Nothing Then _
            m_xScriptWM.Source = System.Text.RegularExpressions.Regex.Replace(m_xScriptWM.Source, "(<MiCode\(Page.*"")" & System.Text.RegularExpressions.Regex.Escape(strOld) & "(""\)>)", "$1" & strNew & "$2")
    End Sub

    ''' <summary>
    ''' This method was called previously to adjust the form ID in the script project
    ''' Since the form ID is no longer used for the app name, this current action does nothing
    ''' </summary>
    ''' <param name="strNew"></param>
    ''' <remarks></remarks>
    Public Sub FormIdChange(ByVal strNew As String)
    End Sub

    ''' <summary>
    ''' Updates the descriptor, every datamap's MiField, and MiCode(Control ...) attributes in the
    ''' main and WM scripts. Business rule actions and ScriptJS are not rewritten.
    ''' </summary>
    Public Sub ControlNameChange(ByVal strOld As String, ByVal strNew As String)
        'The 2 objects that reference controls are datamaps and bizrule actions
        'Datamap objects are tied to the control via the MiField property, which
        'is the control name.  Directly updated here
        'Business rule action objects reference controls via the Object property.
        'But this is supposed to be the control ID that is concatenated with the
        'page index.  So won't update the MFFormControls object.  But could contain
        'the name in the event that the control name was changed.  Are currently not
        'adjusting for this case.

        Dim xDP As MFDatapath
        Dim xDM As MFDatamap

        ' Only an exact whole-string match is replaced; a descriptor such as "[Old]-[ID]" is left
        ' unchanged.
        If m_strDescriptor = strOld Then
            m_strDescriptor = strNew
        End If

        For Each xDP In m_aryDatapaths
            For Each xDM In xDP.Datamaps
                If xDM.MiField = strOld Then
                    xDM.MiField = strNew
                End If
            Next
        Next

        ' Ver 9.1 update
        If m_xScript IsNot Nothing Then
            ' Same pattern as the page rename, but anchored on <MiCode(Control; m_xScript is
            ' checked here, unlike in PageNameChange.
            m_xScript.Source = System.Text.RegularExpressions.Regex.Replace(m_xScript.Source, "(<MiCode\(Control.*"")" & System.Text.RegularExpressions.Regex.Escape(strOld) & "(""\)>)", "$1" & strNew & "$2")
        End If
        If m_xScriptWM IsNot Nothing Then _
        m_xScriptWM.Source = System.Text.RegularExpressions.Regex.Replace(m_xScriptWM.Source, "(<MiCode\(Control.*"")" & System.Text.RegularExpressions.Regex.Escape(strOld) & "(""\)>)", "$1" & strNew & "$2")
    End Sub

    ''' <summary>
    ''' Returns a page name that is not already a page name and whose identifier form does not
    ''' collide either. The identifier form is the name with every run of characters outside
    ''' letters, digits and underscore replaced by a single underscore.
    ''' </summary>
    Public Function GetUniquePageName(ByVal xbasename As String) As String
        'Checks all existing pages to find the next available unique name

        Dim xPage As MFFormPage
        Dim i As Integer
        Dim strExistName, strNewName, strNewVarName As String
        Dim xNames As New Hashtable
        Dim xVars As New Hashtable
        strNewName = xbasename
        ' Example: "Page 3" gives "Page_3", and "A - B" gives "A_B".
        strNewVarName = Regex.Replace(xbasename, "[^A-Za-z0-9_]+", "_")

        Try

            For Each xPage In m_pages
                strExistName = xPage.Name
                If strExistName Is Nothing Then
                    strExistName = ""
                End If
                If strExistName <> "" Then
                    ' Hashtable.Add throws if two pages share a name, or if two names reduce to
                    ' the same identifier, such as "A B" and "A-B". The Catch then logs the
                    ' exception and the method returns whatever name it holds at that point,
                    ' unchecked.
                    xNames.Add(strExistName, 1)
                    xVars.Add(Regex.Replace(strExistName, "[^A-Za-z0-9_]+", "_"), 1)
                End If
            Next

            i = 0
            ' The suffix runs from a to z, starting at a when i = 0. After z the base gains an "a"
            ' and the count restarts, so "Page 2" goes to "Page 2a" through "Page 2z" and then
            ' "Page 2aa" onward.
            Do While xNames.Contains(strNewName)
                If i = 26 Then
                    xbasename = xbasename & "a"
                    i = 0
                End If
                strNewName = xbasename & Chr(i + Asc("a"))
                i = i + 1
            Loop

            ' i carries over from the first loop, and strNewVarName starts as the identifier form
            ' of the base. Example: with one page named "Page 1", the first loop yields "Page 1a"
            ' with i = 1; "Page_1" is then found in xVars, so this loop produces "Page 1b" and
            ' returns it.
            Do While xVars.Contains(strNewVarName) Or xNames.Contains(strNewVarName)
                If i = 26 Then
                    xbasename = xbasename & "a"
                    strNewVarName = strNewVarName & "a"
                    i = 0
                End If
                strNewVarName = xbasename & Chr(i + Asc("a"))
                strNewName = xbasename & Chr(i + Asc("a"))
                i = i + 1
            Loop
        Catch ex As Exception
            DumpException(ex)
        End Try

        Return strNewName
    End Function

    ''' <summary>
    ''' A mark-and-sweep pass. Every extension and audio name starts at 0, every reference found
    ''' sets its name to 1, and entries still at 0 are removed.
    ''' </summary>
    Public Sub DeleteUnreferencedObjects()
        'Check extension and audio objects in the form and delete any
        'found that are not referenced by biz rules or actions
        Dim i, j, k, l As Integer

        ' Nothing can be removed when both lists are empty, so the full scan is skipped.
        If m_aryExtensionData.Count = 0 And m_aryAudioData.Count = 0 Then Exit Sub
        Dim xEDCheck As MFExtensionData
        Dim xADCheck As MFAudioData
        Dim xDP As MFDatapath
        Dim xRL As MFBusinessRule
        Dim xFB As MFFeedback
        Dim xBR As MFBusinessRule
        Dim xPage As MFFormPage
        Dim xCtrl As MFFormControl
        Dim xHS As MFHotspot
        Dim xCtrlBR As MFBusinessRule
        Dim xCtrlFB As MFFeedback
        Dim xFB2 As MFFeedback
        Dim xED As MFExtensionData
        Dim xAD As MFAudioData

        'Collect the names of the extension and audio data objects
        Dim xExtDataIsInUse As New Hashtable
        For i = 0 To m_aryExtensionData.Count - 1
            xEDCheck = CType(m_aryExtensionData.Item(i), MFExtensionData)
            ' Names are seeded once each, so duplicate names share one flag and are kept or
            ' removed together.
            If Not xExtDataIsInUse.ContainsKey(xEDCheck.Name) Then xExtDataIsInUse.Add(xEDCheck.Name, 0)
        Next

        Dim xAudioDataIsInUse As New Hashtable
        For i = 0 To m_aryAudioData.Count - 1
            xADCheck = CType(m_aryAudioData.Item(i), MFAudioData)
            If Not xAudioDataIsInUse.ContainsKey(xADCheck.Name) Then xAudioDataIsInUse.Add(xADCheck.Name, 0)
        Next

        For i = 0 To m_aryDatapaths.Count - 1
            xDP = CType(m_aryDatapaths.Item(i), MFDatapath)

            If xDP.Type = MFDatapath.DPType.Extension Then
                ' Hashtable's indexer adds a missing key, so a reference to a name that has no
                ' data object just adds an unused entry and throws nothing.
                xExtDataIsInUse(xDP.Extension) = 1
            End If

            For j = 0 To xDP.BusinessRules.Count - 1
                xRL = CType(xDP.BusinessRules.Item(j), MFBusinessRule)
                If xRL.Type = MFBusinessRule.BusinessRuleType.Extension Then
                    xExtDataIsInUse(xRL.ExtensionName) = 1
                End If

                For k = 0 To xRL.Feedback.Count - 1
                    xFB = CType(xRL.Feedback.Item(k), MFFeedback)
                    If xFB.Type = MFFeedback.FeedbackType.Wave Then
                        xAudioDataIsInUse(xFB.AudioDataName) = 1
                    End If
                Next
            Next
        Next

        ' Form-level rules are checked only for extension names. Their Feedback lists are not
        ' scanned, so audio used only there does not count as referenced here.
        For i = 0 To m_aryBusinessRules.Count - 1
            xBR = CType(m_aryBusinessRules.Item(i), MFBusinessRule)
            If xBR.Type = MFBusinessRule.BusinessRuleType.Extension Then
                xExtDataIsInUse(xBR.ExtensionName) = 1
            End If
        Next

        For i = 0 To m_pages.Count - 1
            xPage = CType(m_pages.Item(i), MFFormPage)

            For j = 0 To xPage.ControlList.Count - 1
                xCtrl = CType(xPage.ControlList.Item(j), MFFormControl)

                ' A hotspot of Extension type stores the extension's name in Value, so that counts
                ' as a reference.
                If xCtrl.ShapeType = MFForm.ShapeType.Hotspot Then
                    xHS = CType(xCtrl, MFHotspot)
                    If xHS.Type = MFHotspot.HotspotType.Extension Then
                        xExtDataIsInUse(xHS.Value) = 1
                    End If
                End If

                For k = 0 To xCtrl.BusinessRules.Count - 1
                    xCtrlBR = CType(xCtrl.BusinessRules.Item(k), MFBusinessRule)
                    If xCtrlBR.Type = MFBusinessRule.BusinessRuleType.Extension Then
                        xExtDataIsInUse(xCtrlBR.ExtensionName) = 1
                    End If

                    For l = 0 To xCtrlBR.Feedback.Count - 1
                        xCtrlFB = CType(xCtrlBR.Feedback.Item(l), MFFeedback)
                        If xCtrlFB.Type = MFFeedback.FeedbackType.Wave Then
                            xAudioDataIsInUse(xCtrlFB.AudioDataName) = 1
                        End If
                    Next
                Next

                ' A control's own feedback, separate from its business rules' feedback, can also
                ' play wave audio.
                For k = 0 To xCtrl.Feedback.Count - 1
                    xFB2 = CType(xCtrl.Feedback.Item(k), MFFeedback)
                    If xFB2.Type = MFFeedback.FeedbackType.Wave Then
                        xAudioDataIsInUse(xFB2.AudioDataName) = 1
                    End If
                Next
            Next
        Next

        'Delete extension data that is not referenced
        For i = m_aryExtensionData.Count - 1 To 0 Step -1
            xED = CType(m_aryExtensionData.Item(i), MFExtensionData)
            ' Walking from the end backwards lets RemoveAt run without shifting indexes that have
            ' not been visited yet.
            If xExtDataIsInUse(xED.Name) = 0 Then
                m_aryExtensionData.RemoveAt(i)
            End If
        Next

        'Delete audio data that is not referenced
        For i = m_aryAudioData.Count - 1 To 0 Step -1
            xAD = CType(m_aryAudioData.Item(i), MFAudioData)
            If xAudioDataIsInUse(xAD.Name) = 0 Then
                m_aryAudioData.RemoveAt(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' For every control flagged Required that has no matching required rule, adds one through
    ''' MFValidationRule.NewRequiredRule. The ContainsRequiredRule check keeps repeated calls from
    ''' adding duplicates. PrepareForVersionedSave does the reverse, deriving Required from the
    ''' rules.
    ''' </summary>
    Public Sub PreLoadProcessing()
        Dim xPage As MFFormPage
        Dim xCtrl As MFFormControl

        For Each xPage In Pages
            For Each xCtrl In xPage.ControlList
                If xCtrl.Required Then
                    If Not MFValidationRule.ContainsRequiredRule(xCtrl, m_aryValidationRules) Then
                        m_aryValidationRules.Add(MFValidationRule.NewRequiredRule(xCtrl))
                    End If
                End If
            Next
        Next
    End Sub

    Public Sub CompensateForEarlierVersion(ByVal FromVersion As Integer, ByVal ToVersion As Integer)
        'Fill this routine with items to change based upon the intervening versions
        'between FromVersion and ToVersion
        'Versions are mapped as follows:
        '0=Version_4_x(or 2.04 through 2.08)
        '1=Version_5_0 (introduce in 2.09)
        '2=Version_6_0 (introduced in v3.0)
        '3=Version 7.0 (Introduced in v3.10)
        '4=Version 8.0 (Introduced in 4.50)
        '5=Version 8.5 (Introduced in 4.51)
        '6=Version 8.6 (Introduced in 4.60)
        '7=Version 9.0 as well as 9.0L/R/W (Introduced in 5.00)
        '8=Version 9.5 as well as 9.5L/R/W (Introduced in 5.20)
        '9=Version 10.0 (Introduced in 5.23.243))

        Dim i As Integer = 0
        
        ' Any target version from 3 to 9 resets the threshold to 60.0; targets 0 to 2 keep the
        ' loaded value.
        If ToVersion = 3 Or ToVersion = 4 Or ToVersion = 5 Or ToVersion = 6 Or ToVersion = 7 Or ToVersion = 8 Or ToVersion = 9 Then
            m_fRecoThreshold = 60.0
        End If

        ' i counts pages from 0, so an unnamed third page is proposed as "Page 3" and then made
        ' unique.
        For Each xPage As MFFormPage In Pages
            If xPage.Name = "" Then
                xPage.Name = GetUniquePageName(rm.GetString("Page") + " " + (i + 1).ToString())
            End If
            i = i + 1
            For Each xCtrl As MFFormControl In xPage.ControlList
                'Check for corrupt checkbox group items
                If xCtrl.ShapeType = ShapeType.CheckboxGroup Then
                    xCtrl.Name = xCtrl.Name
                    'This does nothing... but wanted to show corruption fix was considered
                End If

                ' Each string in tuple.Values is appended to tuple.Tuples as a new item, without
                ' checking what Tuples already holds, so running this twice adds each value twice.
                If xCtrl.ShapeType = ShapeType.Picklist Then
                    Dim picklist As MFPicklist = CType(xCtrl, MFPicklist)

                    For Each tuple As MFPicklistValueTuple In picklist.ValueTuples
                        Dim value As String

                        For Each value In tuple.Values
                            Dim newValue As New MFPicklistValueTupleItem
                            newValue.Value = value

                            tuple.Tuples.Add(newValue)
                        Next
                    Next
                End If
            Next
        Next

        ' Each upgrade block tests FromVersion for equality, so a form from version 0 runs only
        ' this block and not the picklist script rewrite or the JS conversion. Any existing Script
        ' is replaced by a fresh one, and a conversion failure is reported and logged while the
        ' upgrade carries on.
        If FromVersion = 0 Then
            Script = New MFScript(FormID, False, False) 'Version 1.x forms had a static script.
            Script.UpdateAutoScript(Me)
            Try
                ConvertBizRules4xTo5xScripts()
            Catch ex As Exception
                MFDMsgBox(String.Format(rm.GetString("Err_BizruleConversion"), ex.Message), MsgBoxStyle.Exclamation)
                DumpException(ex)
            End Try
        End If

        If FromVersion = 1 Then ' Version 5.x code controls were validated using Values (strings), Version 6.x is Tuples
            ConvertPicklistValueTuples5xTo6xScripts()
        End If

        ' Conversion needs ScriptJS to be non-Nothing. When TryConvertJSScript9xTo10x fails, the
        ' old source is kept unchanged and the user is told to check it.
        If FromVersion = 8 Then ' JS Scripting
            Dim NewScript As String = Nothing
            If TryConvertJSScript9xTo10x(ScriptJS.Source, NewScript) Then
                ScriptJS.Source = NewScript
            Else
                MFDMsgBox("Could not convert old JavaScript to new. Please review the JavaScript code to ensure it works.", MsgBoxStyle.OkOnly, "JavaScript Update Error")
            End If
        End If

    End Sub

    Public Sub ConvertBizRules4xTo5xScripts()
        ' Collect all form level validation rules so they can be converted to a single OnValidate script
        Dim validationRuleSpecs As New ArrayList

        ' Copies each form-level rule into a BusinessRuleSpec. Only Validation, Assignment and
        ' TextAssignment rules are collected for the form OnValidate handler; form-level rules of
        ' other types produce no script here.
        For Each oldRuleSpec As MFBusinessRule In BusinessRules
            Dim newRuleSpec As New BusinessRuleSpec

            newRuleSpec.Expression = oldRuleSpec.Expression
            newRuleSpec.Name = oldRuleSpec.Name
            ' The first feedback entry's text becomes the description, and the rule's own
            ' Description is used when there is no feedback or that text is empty.
            If oldRuleSpec.Feedback.Count > 0 Then
                Dim validationFeedback As MFFeedback
                validationFeedback = oldRuleSpec.Feedback(0)
                newRuleSpec.Description = validationFeedback.Text
            End If
            If newRuleSpec.Description = "" Then
                newRuleSpec.Description = oldRuleSpec.Description
            End If
            newRuleSpec.IsNonCritical = oldRuleSpec.NonCritical
            newRuleSpec.ResultField = oldRuleSpec.ResultField
            newRuleSpec.SourceField = oldRuleSpec.SourceField
            ' Stores the enum member's name rather than its number; for example, a Validation rule
            ' gets the string "Validation".
            newRuleSpec.Type = [Enum].GetName(GetType(MFBusinessRule.BusinessRuleType), oldRuleSpec.Type)

            If oldRuleSpec.Type = MFBusinessRule.BusinessRuleType.Validation Then validationRuleSpecs.Add(newRuleSpec)
            If oldRuleSpec.Type = MFBusinessRule.BusinessRuleType.Assignment Then validationRuleSpecs.Add(newRuleSpec)
            If oldRuleSpec.Type = MFBusinessRule.BusinessRuleType.TextAssignment Then validationRuleSpecs.Add(newRuleSpec)
        Next
        ' Iterate through each page and control to convert every biz rule to code
        For Each page As MFFormPage In Pages
            For Each control As MFFormControl In page.ControlList
                ' Each control converts its own rules into m_xScript, the same object that the
                ' Script property appends the OnValidate handler to below.
                control.ConvertBizRules4xTo5xScripts(m_xScript)
            Next
        Next

        ' The OnValidate handler is added only when at least one qualifying form-level rule
        ' exists.
        If validationRuleSpecs.Count > 0 Then
            Dim strFormValidate As New System.Text.StringBuilder

            Dim validationConverter As New BizRuleToVbScriptConverter
            validationConverter.AppendFormOnValidationScript(strFormValidate, validationRuleSpecs)
            Script.AppendFormEventHandler("OnValidate", strFormValidate.ToString)
        End If
    End Sub

    ''' <summary>
    ''' The leading . in the pattern matches any single character, and the whole match, that
    ''' character included, is replaced. So obj.ValueTuples becomes obj.ValueTuplesAsStrings, and
    ''' text that already ends in AsStrings gains a second suffix if this runs again.
    ''' </summary>
    Public Sub ConvertPicklistValueTuples5xTo6xScripts()
        ' Find "  .ValueTuples  " replace with "  .ValueTuplesAsStrings  "

        ' Script is the entire script for the form
        m_xScript.Source = Regex.Replace(m_xScript.Source, ".ValueTuples", ".ValueTuplesAsStrings")
    End Sub


    ''' <summary>
    ''' Converts a Version 9.x style event only script to new runtime fiendly version
    ''' that will work with the new SE.NET editor
    ''' </summary>
    ''' <param name="OldScript"></param>
    ''' <param name="NewScript"></param>
    ''' <returns>True for successful conversions.</returns>
    ''' <remarks>
    ''' This old script upgrade is somewhat specific to legacy event's only code.
    ''' It relies on finding a form init event, but the form init event, may contain
    ''' non-legacy code that will not be converted properly.  THerefore, this routine 
    ''' should only be used on forms that absolutely only contain legacy events
    ''' scripts. Some of the more complex legacy forms need some manual JS editing
    ''' after the script is upgraded to maintain proper operation.
    ''' </remarks>
    Public Shared Function TryConvertJSScript9xTo10x(ByVal OldScript As String, ByRef NewScript As String) As Boolean
        ' Expects three regions, matched in Singleline mode so that . spans lines: a header up to
        ' the first "// End Region" after "// Region auto validation", a lazily matched body, and
        ' a footer running from "// Region Public members" to the end. Inside the brackets $ is a
        ' literal dollar sign, so the footer must not contain a $ character.
        Dim result As Boolean = False
        Dim SBNewScript As New System.Text.StringBuilder

        ' match known header and existing code body
        Dim m As Match = Regex.Match(OldScript, "(^.*// Region auto validation.*?// End Region)(.*?)(// Region Public members[^$]*$)", RegexOptions.Singleline)

        ' NewScript is assigned only by TryUpgradeLegacyEventsToNew. When the pattern does not
        ' match or an exception occurs, the caller's NewScript is left as passed in and False is
        ' returned.
        Try
            If m.Success Then
                ' goal is to convert something like:
                '
                'function MiEvent_FormOnInit()
                '{
                '}
                '
                'function MiEvent_Page_FirstPage_SubFrmOnEnter()
                '{
                '}
                '
                ' The JS event handler function names the events with underscores in place of ., as in API calls,
                ' with "MiEvent_" prepended.
                ' So the form init event handler function is simply "MiEvent_FormOnInit" and a page event handler function is "MiEvent_Page_FirstPage_SubFrmOnEnter"


                SBNewScript.AppendLine("///!BEGIN_HEADER") ' BEGIN header marker
                ' Enum ToString yields the member name, so the header records Version9_5 and
                ' Version10_0 as text inside triple-slash tags, followed by a fixed skeleton
                ' number of 2.
                SBNewScript.AppendLine(String.Format("{0}{1}{2}{3}", "///", "<UpgradedFromMiFormsVersion>", CType(MFForm.SystemVersions.Version9_5, MFForm.SystemVersions).ToString(), "</UpgradedFromMiFormsVersion>"))
                SBNewScript.AppendLine(String.Format("{0}{1}{2}{3}", "///", "<UpgradedToMiFormsVersion>", CType(MFForm.SystemVersions.Version10_0, MFForm.SystemVersions).ToString(), "</UpgradedToMiFormsVersion>"))
                SBNewScript.AppendLine(String.Format("{0}{1}{2}{3}", "///", "<SkeletonVersion>", 2, "</SkeletonVersion>"))
                SBNewScript.AppendLine(m.Groups(1).Value)
                SBNewScript.AppendLine("///!END_HEADER") ' END Header

                ' The body goes between the END_HEADER and BEGIN_FOOTER markers unchanged; only
                ' TryUpgradeLegacyEventsToNew rewrites its event handlers.
                SBNewScript.AppendLine(m.Groups(2).Value)

                SBNewScript.AppendLine("///!BEGIN_FOOTER") ' BEGIN footer
                SBNewScript.AppendLine(m.Groups(3).Value)
                SBNewScript.AppendLine("///!END_FOOTER") ' END footer

                ' Success requires both the region match and a successful event upgrade; the
                ' assembled marker text is the input to that upgrade.
                If MiJSBuiltInFunctions.TryUpgradeLegacyEventsToNew(SBNewScript.ToString(), NewScript) Then
                    result = True
                End If
            Else
                ' not a 9.x Js script
                result = False
            End If
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    Public Sub PrepareForVersionedSave()
        'Used for situation where the form version being saved is lower than the version
        'used to create the form.  This method will remove or replace system values
        'as required to make them compatible for the declared system version in the form

        If (m_nSystemVersion = SystemVersions.Version4_x) Then
            ' For Version4_x, custom lexica, the main script and all attachments are dropped.
            ' ScriptWM and ScriptJS are left as they are in this branch.
            CustomLexica.Clear()
            Me.Script = Nothing

            ' Version 6.51 fix & update
            m_aryAttachmentData.Clear()

            ' Controls to drop are collected first and removed after the inner loop, so
            ' ControlList is not changed while it is being enumerated.
            For Each xPage As MFFormPage In m_pages
                Dim xRemove As New ArrayList
                For Each xCtrl As MFFormControl In xPage.ControlList
                    Select Case xCtrl.ShapeType
                        Case ShapeType.ImageAnnotation
                            xRemove.Add(xCtrl)
                        Case ShapeType.CTextGroup
                            Dim ct As MFCTextGroup = CType(xCtrl, MFCTextGroup)
                            ' Each bracketed run is collapsed, shortest match first, into a single
                            ' X; for example, "[A-Z][0-9]-X" becomes "XX-X".
                            ct.Template = Regex.Replace(ct.Template, "\[.+?\]", "X")
                        Case ShapeType.Hotspot
                            Dim hs As MFHotspot = CType(xCtrl, MFHotspot)
                            ' Only hotspots of Script type are removed; other hotspots stay.
                            If hs.Type = MFHotspot.HotspotType.Script Then
                                xRemove.Add(xCtrl)
                            End If
                    End Select
                Next

                For Each xCtrl As MFFormControl In xRemove
                    xPage.ControlList.Remove(xCtrl)
                Next
            Next
        Else
            'New system
            'Set required for control objects in the .nLayer structure
            ' this logic sets any form control that should be
            ' required to have the Required=True property

            Dim xHashCtrls As New Hashtable
            ' Every control's Required flag is cleared, then set again only for controls named by
            ' a single-control rule that reports IsRequired, so the flags end up mirroring the
            ' rules. Hashtable.Add throws if two controls on any pages share a name.
            For Each xPage As MFFormPage In m_pages
                Dim xctrls As New ArrayList
                For Each xCtrl As MFFormControl In xPage.ControlList
                    xHashCtrls.Add(xCtrl.Name, xCtrl)
                    xCtrl.Required = False
                Next
            Next

            For Each xRule As MFValidationRule In m_aryValidationRules
                Dim strControl As String = xRule.GetOnlyFormControl
                ' An empty name means the rule does not target exactly one control, so it cannot
                ' mark anything Required.
                If strControl <> "" Then
                    If xHashCtrls.Contains(strControl) Then
                        Dim xCtrl As MFFormControl = CType(xHashCtrls.Item(strControl), MFFormControl)
                        If xRule.IsRequired(xCtrl) Then
                            xCtrl.Required = True
                        End If
                    End If
                End If
            Next

            If ScriptWM IsNot Nothing Then ScriptWM.UpdateAutoScript(Me)
            If ScriptJS IsNot Nothing Then ScriptJS.UpdateAutoScript(Me)

            ' A 4.x save leaves Script as Nothing.
            If Script IsNot Nothing Then Script.UpdateAutoScript(Me)
        End If
    End Sub

    ''' <summary>
    ''' Exports every page in order, updating the optional status form before and after each one.
    ''' m_pages.Item returns Object, so the page's BuildPDFForm call is late-bound and receives the
    ''' zero-based index and the form's DPrefs.
    ''' </summary>
    Public Sub BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, _
                            ByRef frmStatus As FrmUploadStatus)
        Dim i As Integer

        For i = 0 To m_pages.Count - 1
            If frmStatus IsNot Nothing Then
                frmStatus.lblStatus.Text = String.Format(rm.GetString("PDFStatus_ExportingPage"), (i + 1).ToString)
                frmStatus.lblStatus.Update()
            End If
            m_pages.Item(i).BuildPDFForm(xfields, xpd, i, DPrefs)
            If frmStatus IsNot Nothing Then frmStatus.pbStatus.PerformStep()
        Next
    End Sub

    ''' <summary>
    ''' Maps each system version to the SYSTEM_VERSION text. Version10_0 instead takes the executing
    ''' assembly's major and minor version numbers joined by a dot, and any value with no branch
    ''' gives an empty string.
    ''' </summary>
    Private Function EmitXMLSystemVersion() As String

        Dim strVer As String = ""

        If m_nSystemVersion = SystemVersions.Version4_x Then
            strVer = "4.5"
        ElseIf m_nSystemVersion = SystemVersions.Version5_0 Then
            strVer = "5.0"
        ElseIf m_nSystemVersion = SystemVersions.Version6_0 Then
            strVer = "6.0"
        ElseIf m_nSystemVersion = SystemVersions.Version7_0 Then
            strVer = "7.0"
        ElseIf m_nSystemVersion = SystemVersions.Version8_0 Then
            strVer = "8.0"
        ElseIf m_nSystemVersion = SystemVersions.Version8_5 Then
            strVer = "8.5"
        ElseIf m_nSystemVersion = SystemVersions.Version8_6 Then
            strVer = "8.6"
        ElseIf m_nSystemVersion = SystemVersions.Version9_0 Then
            strVer = "9.0"
        ElseIf m_nSystemVersion = SystemVersions.Version9_5 Then
            strVer = "9.5"
        ElseIf m_nSystemVersion = SystemVersions.Version10_0 Then
            strVer = System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Minor
        End If

        Return strVer
    End Function

    ''' <summary>
    ''' Writes the MI-FORM element in a fixed order: form attributes, VR elements, SESSION_PREFS
    ''' with its nested preference elements, data paths, audio, extensions, attachments, subform
    ''' templates, business rules, ANOTO_INFO, scripts, lexica, and finally pages.
    ''' PrepareForVersionedSave is expected to have adjusted the data for m_nSystemVersion first.
    ''' </summary>
    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal nImgRes As Long, ByVal bUseTiff As Boolean, ByRef frmStatus As FrmUploadStatus, ByVal wpfExport As Boolean)
        'Write XML version
        Dim i As Integer
        Dim dtJan1970, dtUTC As System.DateTime
        Dim lReleaseTime As Integer
        Dim strDescriptor As String

        ' Opened here and closed by the final WriteEndElement, so every later element nests inside
        ' MI-FORM.
        xfile.WriteStartElement("MI-FORM")
        xfile.WriteAttributeString("FORM_ID", "", m_strFormID)
        xfile.WriteAttributeString("VERSION", "", m_strVersion)

        xfile.WriteAttributeString("SYSTEM_VERSION", "", EmitXMLSystemVersion())

        dtJan1970 = New Date(1970, 1, 1)

        ' Only a future release time is encoded, as whole seconds since 1970 in UTC, so one day
        ' after the epoch gives 86400. Any time not in the future writes 0, and a value beyond
        ' Integer range makes CType throw OverflowException.
        If m_dtRelease > Now Then
            dtUTC = m_dtRelease.ToUniversalTime
            lReleaseTime = CType((dtUTC.Ticks - dtJan1970.Ticks) / 10000000.0, Integer)
            xfile.WriteAttributeString("RELEASE_TIME", "", lReleaseTime.ToString)
        Else
            xfile.WriteAttributeString("RELEASE_TIME", "", "0")
        End If

        xfile.WriteAttributeString("NAME", "", m_strName)
        xfile.WriteAttributeString("DESCRIPTION", "", m_strDescription)

        If Me.m_nSystemVersion = SystemVersions.Version4_x Then
            ' Version4_x descriptors lose their brackets, so "[Name]-[ID]" is written as
            ' "Name-ID".
            strDescriptor = Regex.Replace(m_strDescriptor, "[\[\]]+", "")
            xfile.WriteAttributeString("DESCRIPTOR", "", strDescriptor)
        Else
            xfile.WriteAttributeString("DESCRIPTOR", "", m_strDescriptor)
        End If

        If m_bClientSideReco Then
            xfile.WriteAttributeString("CLIENT_RECO", "", "YES")
        Else
            xfile.WriteAttributeString("CLIENT_RECO", "", "NO")
        End If

        If m_bServerSideReco Then
            xfile.WriteAttributeString("SERVER_RECO", "", "YES")
        Else
            xfile.WriteAttributeString("SERVER_RECO", "", "NO")
        End If

        xfile.WriteAttributeString("RECO_THRESHOLD", "", TalroVel.MiForms.Culture.SingleToString(m_fRecoThreshold, "0.0"))

        ' These use the two-argument WriteAttributeString overload; like the three-argument calls
        ' with an empty namespace, it writes an attribute with no prefix.
        xfile.WriteAttributeString("BARCODESTART", CStr(m_nBarcodeStartChar))
        xfile.WriteAttributeString("BARCODESTOP", CStr(m_nBarcodeStopChar))

        ' Each rule is cloned and the clone is serialized to JSON with the rule's extra known
        ' types, so derived rule classes round-trip. The JSON becomes the VR element's text, which
        ' XmlTextWriter escapes.
        For Each xvr As TalroVel.MiForms.Validation.ValidationRule In m_aryValidationRules
            xfile.WriteStartElement("VR")
            Dim vrdc As TalroVel.MiForms.Validation.ValidationRule = Validation.ValidationRule.Clone(xvr)
            Using msVR As New System.IO.MemoryStream
                Dim js As New System.Runtime.Serialization.Json.DataContractJsonSerializer(GetType(Validation.ValidationRule), Validation.ValidationRule.GetExtraTypes.ToArray)
                js.WriteObject(msVR, vrdc)
                xfile.WriteString(System.Text.Encoding.UTF8.GetString(msVR.ToArray()))
            End Using
            xfile.WriteEndElement() '/VR
        Next

        ' Every SESSION_PREFS attribute must be written before the first nested element starts,
        ' because an XML writer cannot add attributes to an element once its content has begun.
        xfile.WriteStartElement("SESSION_PREFS")

        If m_bAllowSharedSessions Then
            xfile.WriteAttributeString("ALLOW_INCOMPLETE_TRANSMISSION", "", "YES")
        Else
            xfile.WriteAttributeString("ALLOW_INCOMPLETE_TRANSMISSION", "", "NO")
        End If

        If m_nAutoAnotoInk = 1 Then
            xfile.WriteAttributeString("AUTO_EXPORT", "", "YES")
        ElseIf m_nAutoAnotoInk = 2 Then
            xfile.WriteAttributeString("AUTO_SHARE", "", "YES")
        End If

        If m_nPicklistExpired = 0 Then
            xfile.WriteAttributeString("PICKLIST_EXPIRED", "", "NOTHING")
        ElseIf m_nPicklistExpired = 1 Then
            xfile.WriteAttributeString("PICKLIST_EXPIRED", "", "WARN")
        ElseIf m_nPicklistExpired = 2 Then
            xfile.WriteAttributeString("PICKLIST_EXPIRED", "", "DISCARD")
        End If

        If m_nLowBatt = 0 Then
            xfile.WriteAttributeString("LOW_BATT", "", "SAVE")
        ElseIf m_nLowBatt = 1 Then
            xfile.WriteAttributeString("LOW_BATT", "", "DISCARD")
        ElseIf m_nLowBatt = 2 Then
            xfile.WriteAttributeString("LOW_BATT", "", "NOTHING")
        End If

        If m_bAllowErase Then
            xfile.WriteAttributeString("ALLOW_ERASE", "", "YES")
        Else
            xfile.WriteAttributeString("ALLOW_ERASE", "", "NO")
        End If

        xfile.WriteStartElement("CRYPT_PREFS")
        If m_bEncryption Then
            xfile.WriteAttributeString("ENCRYPTION", "", "YES")
        Else
            xfile.WriteAttributeString("ENCRYPTION", "", "NO")
        End If

        If m_nHTTPS = 0 Then
            xfile.WriteAttributeString("HTTPS", "", "WHEN_AVAILABLE")
        ElseIf m_nHTTPS = 1 Then
            xfile.WriteAttributeString("HTTPS", "", "ALWAYS")
        ElseIf m_nHTTPS = 2 Then
            xfile.WriteAttributeString("HTTPS", "", "NEVER")
        End If
        xfile.WriteEndElement() 'CRYPT_PREFS

        ' Version 6.80 and higher
        xfile.WriteStartElement("AUTH_PREFS")
        If m_nAuthType = 0 Then
            xfile.WriteAttributeString("AUTH_TYPE", "USER")
        ElseIf m_nAuthType = 1 Then
            xfile.WriteAttributeString("AUTH_TYPE", "USER_AND_DEVICE")
        ElseIf m_nAuthType = 2 Then
            xfile.WriteAttributeString("AUTH_TYPE", "USER_ON_DEVICE")
        End If

        If m_bAuthOnStart Then
            xfile.WriteAttributeString("AUTH_ON_START", "YES")
        Else
            xfile.WriteAttributeString("AUTH_ON_START", "NO")
        End If

        If m_bAuthOnFinish Then
            xfile.WriteAttributeString("AUTH_ON_FINISH", "YES")
        Else
            xfile.WriteAttributeString("AUTH_ON_FINISH", "NO")
        End If
        xfile.WriteEndElement() 'AUTH_PREFS

        ' HOSTNAME is written even when empty; the ports come straight from the HTTPPort and
        ' HTTPSPort settings.
        xfile.WriteStartElement("SERVER_PREFS")
        xfile.WriteAttributeString("HOSTNAME", m_strHostName)
        xfile.WriteAttributeString("HTTP_PORT", CStr(m_nHTTPPort))
        xfile.WriteAttributeString("HTTPS_PORT", CStr(m_nHTTPSPort))
        xfile.WriteEndElement()

        xfile.WriteStartElement("FEEDBACK_PREFS")
        If m_bForceAudio Then
            xfile.WriteAttributeString("FORCE_AUDIO", "", "ON")
        Else
            xfile.WriteAttributeString("FORCE_AUDIO", "", "OFF")
        End If

        If m_bRecoFeedback Then
            xfile.WriteAttributeString("RECO_FEEDBACK", "", "YES")
        Else
            xfile.WriteAttributeString("RECO_FEEDBACK", "", "NO")
        End If
        xfile.WriteEndElement()

        ' Ver 9.2
        xfile.WriteStartElement("WEB_PREFS")
        ' Each ExpansionType member has its own case; a value outside the enum writes no
        ' CONTROL_HEADER attribute.
        Select Case _WebControlHeaderExpansion
            Case ExpansionType.AlwaysOpen
                xfile.WriteAttributeString("CONTROL_HEADER", "ALWAYS_OPEN")
            Case ExpansionType.StartClosed
                xfile.WriteAttributeString("CONTROL_HEADER", "START_CLOSED")
            Case ExpansionType.StartOpen
                xfile.WriteAttributeString("CONTROL_HEADER", "START_OPEN")
        End Select

        Select Case _WebPageHeaderExpansion
            Case ExpansionType.AlwaysOpen
                xfile.WriteAttributeString("PAGE_HEADER", "ALWAYS_OPEN")
            Case ExpansionType.StartClosed
                xfile.WriteAttributeString("PAGE_HEADER", "START_CLOSED")
            Case ExpansionType.StartOpen
                xfile.WriteAttributeString("PAGE_HEADER", "START_OPEN")
        End Select

        xfile.WriteEndElement() ' WEB_PREFS

        ' This closes SESSION_PREFS, which contains CRYPT_PREFS, AUTH_PREFS, SERVER_PREFS,
        ' FEEDBACK_PREFS and WEB_PREFS.
        xfile.WriteEndElement()

        ' Each collection writes its own elements; the items are cast from Object, so every entry
        ' must be of the listed class.
        For i = 0 To m_aryDatapaths.Count - 1
            CType(m_aryDatapaths.Item(i), MFDatapath).WriteXML(xfile)
        Next

        For i = 0 To m_aryAudioData.Count - 1
            CType(m_aryAudioData.Item(i), MFAudioData).WriteXML(xfile)
        Next

        For i = 0 To m_aryExtensionData.Count - 1
            CType(m_aryExtensionData.Item(i), MFExtensionData).WriteXML(xfile)
        Next

        For i = 0 To m_aryAttachmentData.Count - 1
            CType(m_aryAttachmentData.Item(i), MFAttachmentData).WriteXML(xfile)
        Next

        For i = 0 To m_arySubformTemplates.Count - 1
            CType(m_arySubformTemplates.Item(i), MFSubformTemplate).WriteXML(xfile)
        Next

        For i = 0 To m_aryBusinessRules.Count - 1
            CType(m_aryBusinessRules.Item(i), MFBusinessRule).WriteXML(xfile)
        Next

        ' ANOTO_INFO is written only when at least one entry exists, and item 0 supplies the
        ' form-wide settings.
        If m_AnotoInfo.Count > 0 Then
            Dim xAI As MFAnotoInfo = CType(m_AnotoInfo.Item(0), MFAnotoInfo)

            Dim utf8Encoding As New System.Text.UTF8Encoding()

            ' << v3.26.12 and earlier Anoto handling was in multiple entries of the array
            ' at each page, v3.26.13 and later, it is an array only of length 1
            xfile.WriteStartElement("ANOTO_INFO")
            ' Notebook mode is reported when there is more than one entry, when the first entry
            ' has more than one instance, or when its NotebookMode flag is set.
            If (m_AnotoInfo.Count > 1 Or CType(m_AnotoInfo.Item(0), MFAnotoInfo).Instances > 1) Or xAI.NotebookMode Then
                xfile.WriteAttributeString("NOTEBOOK_MODE", "YES")
            Else
                xfile.WriteAttributeString("NOTEBOOK_MODE", "NO")
            End If

            ' Ver 9.7
            xAI = CType(m_AnotoInfo.Item(0), MFAnotoInfo)
            ' Cache attributes come before any ANOTO_PATTERN_MAP child, as the writer requires;
            ' empty names and patterns are omitted.
            If xAI.UseCache Then
                xfile.WriteAttributeString("CACHE_INK", "YES")
                If xAI.CacheName <> "" Then
                    xfile.WriteAttributeString("CACHE_NAME", xAI.CacheName)
                End If
                If xAI.FlushPattern <> "" Then
                    xfile.WriteAttributeString("CACHE_FLUSH_PATTERN", xAI.FlushPattern)
                End If
            End If

            Dim startOctet As Integer

            For Each xAI In m_AnotoInfo
                For i = 1 To m_pages.Count
                    xfile.WriteStartElement("ANOTO_PATTERN_MAP")
                    xfile.WriteAttributeString("PAGE_NUM", CStr(i))

                    startOctet = xAI.BeginOct4 + i - 1

                    If m_AnotoInfo.Count = 1 And xAI.Instances = 1 Then
                        xfile.WriteAttributeString("PATTERNS", xAI.BeginOct1 & _
                            "." & _
                            xAI.BeginOct2 & _
                            "." & _
                            xAI.BeginOct3 & _
                            "." & _
                            startOctet)
                    Else
                        xfile.WriteAttributeString("PATTERNS", xAI.BeginOct1 & _
                            "." & _
                            xAI.BeginOct2 & _
                            "." & _
                            xAI.BeginOct3 & _
                            "." & _
                            startOctet & _
                            "-" & _
                            xAI.EndOct4 & _
                            "/" & _
                            m_pages.Count)
                    End If
                    xfile.WriteEndElement() 'ANOTO_PATTERN_MAP
                Next i

                ' Pad data is written as UTF-8 and then Base64. PATTERNS holds a single address
                ' when the begin and end fourth octets are equal, and a range otherwise.
                If xAI.PadData <> "" Then
                    xfile.WriteStartElement("ANOTO_PAD_FILE")

                    If (xAI.BeginOct4 = xAI.EndOct4) Then
                        xfile.WriteAttributeString("PATTERNS", xAI.BeginOct1 & _
                            "." & _
                            xAI.BeginOct2 & _
                            "." & _
                            xAI.BeginOct3 & _
                            "." & _
                            xAI.BeginOct4)
                    Else
                        xfile.WriteAttributeString("PATTERNS", xAI.BeginOct1 & _
                            "." & _
                            xAI.BeginOct2 & _
                            "." & _
                            xAI.BeginOct3 & _
                            "." & _
                            xAI.BeginOct4 & _
                            "-" & _
                            xAI.EndOct4)
                    End If

                    xfile.WriteString(Convert.ToBase64String(utf8Encoding.GetBytes(xAI.PadData)))

                    xfile.WriteEndElement() 'ANOTO_PAD_FILE
                End If
            Next xAI

            ' Ver 9.7
            xAI = CType(m_AnotoInfo.Item(0), MFAnotoInfo)
            ' The flush pattern pad is written once after all entries, using item 0's cache
            ' settings; its content comes from MFAnotoInfo.GetFlushPatternPad over the whole list.
            If xAI.UseCache And xAI.FlushPattern <> "" Then
                xfile.WriteStartElement("ANOTO_PAD_FILE")
                xfile.WriteAttributeString("PATTERNS", xAI.FlushPattern)

                xfile.WriteString(Convert.ToBase64String(utf8Encoding.GetBytes(MFAnotoInfo.GetFlushPatternPad(Me.AnotoInfo))))

                xfile.WriteEndElement() 'ANOTO_PAD_FILE
            End If

            xfile.WriteEndElement() 'ANOTO_INFO
        End If

        ' The scripts are written in the order main, WM, JS, each only when present, and each one
        ' receives this form so it can read form data while writing.
        If Not m_xScript Is Nothing Then
            m_xScript.WriteXML(Me, xfile)
        End If
        If Not m_xScriptWM Is Nothing Then
            m_xScriptWM.WriteXML(Me, xfile)
        End If
        If Not m_xScriptJS Is Nothing Then
            m_xScriptJS.WriteXML(Me, xfile)
        End If

        For Each xLex As MFCustomLexicon In m_aryCustomLexica
            xLex.WriteXML(xfile)
        Next

        ' Pages are numbered from 1 in the output, and each page receives the image settings, the
        ' system version and the export flag.
        For i = 0 To m_pages.Count - 1
            If Not frmStatus Is Nothing Then
                frmStatus.lblStatus.Text = String.Format(rm.GetString("MFTStatus_Export_Page"), ((i + 1).ToString))
                frmStatus.lblStatus.Update()
            End If
            CType(m_pages.Item(i), MFFormPage).WriteXML(xfile, xpd, i + 1, nImgRes, bUseTiff, SystemVersion, wpfExport)
            If Not frmStatus Is Nothing Then frmStatus.pbStatus.PerformStep()
        Next

        xfile.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Passing an empty string validates the stored descriptor instead, so an empty argument and an
    ''' empty stored descriptor both end at the no-variable check and return False.
    ''' </summary>
    Public Overloads Function ValidateDescriptor(Optional ByVal strDescriptor As String = "") As Boolean
        If strDescriptor = "" Then
            strDescriptor = m_strDescriptor
        End If

        Dim i As Integer = 0
        Dim nCount As Integer = 0

        ' Check opening/closing brackets
        For i = 0 To strDescriptor.Length - 1
            If CStr(strDescriptor.Chars(i)) = "[" Then
                nCount = nCount + 1
            ElseIf CStr(strDescriptor.Chars(i)) = "]" Then
                nCount = nCount - 1
            End If

            ' The nesting depth must stay at 0 or 1, so "[[x]]", a "]" before its "[", and an
            ' unclosed "[" all fail.
            If nCount > 1 Or nCount < 0 Then
                Return False
            End If
        Next

        If Not nCount = 0 Then
            Return False
        End If

        'At least one variable in format bracketed by [ ]...
        Dim matchColl As MatchCollection = System.Text.RegularExpressions.Regex.Matches(strDescriptor, "\[(.+?)\]")
        ' .+? needs at least one character, so "[]" counts as no variable, and a descriptor with
        ' only empty brackets fails.
        If matchColl.Count < 1 Then
            Return False
        End If

        ' Check for references to non-existant control
        Dim xControls As New Hashtable 'Holds control names for checking
        For Each xPage As MFFormPage In m_pages
            For Each xControl As MFFormControl In xPage.ControlList
                ' Only top-level control names are collected, without a Contains guard. Duplicate
                ' names across pages make Hashtable.Add throw, and a checkbox inside a group
                ' cannot be referenced.
                xControls.Add(xControl.Name, 1)
            Next
        Next

        For Each curMatch As System.Text.RegularExpressions.Match In matchColl
            ' The lookup is case-sensitive, unlike GetFormControlByName; "[Name]-[ID]" passes only
            ' if controls named exactly Name and ID exist.
            If Not xControls.Contains(curMatch.Groups(1).Value) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns the current value and then advances it, so a new form hands out 1, then 2, and so
    ''' on.
    ''' </summary>
    Public Function GetNextFormControlID() As Long
        Dim id As Long = NextFormControlID
        NextFormControlID += 1

        Return id
    End Function

    ''' <summary>
    ''' Linear search across all pages that returns the first control with that FormControlID, or
    ''' Nothing when there is none.
    ''' </summary>
    Public Function GetFormControlByID(ByVal ID As Long) As MFFormControl
        For Each page As MFFormPage In Pages
            For Each Control As MFFormControl In page.ControlList
                If Control.FormControlID = ID Then
                    Return Control
                End If
            Next
        Next

        Return Nothing
    End Function

    Public Function GetFormControlByName(ByVal strName As String) As MFFormControl
        For Each page As MFFormPage In Pages
            For Each Control As MFFormControl In page.ControlList
                ' Names are compared with ordinal ignore-case matching, so "name" finds "Name".
                If String.Compare(Control.Name, strName, StringComparison.OrdinalIgnoreCase) = 0 Then
                    Return Control
                End If

                ' A match on a checkbox inside a group returns the enclosing MFCheckboxGroup, not
                ' the checkbox itself.
                If TypeOf Control Is MFCheckboxGroup Then
                    For Each checkbox As MFCheckbox In CType(Control, MFCheckboxGroup).Checkboxes
                        If String.Compare(checkbox.Name, strName, StringComparison.OrdinalIgnoreCase) = 0 Then
                            Return Control
                        End If
                    Next
                End If
            Next
        Next

        Return Nothing
    End Function

End Class
