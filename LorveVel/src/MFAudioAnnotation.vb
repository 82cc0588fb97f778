Imports System
Imports TalroVel.MiForms

''' <summary>
''' An audio-recording field on the form, written as an AUDIO_ANNOTATION element.
''' </summary>
<Serializable()> Public Class MFAudioAnnotation
    Inherits MFFormControl

#Region "Member variables"
    Private m_bDefault As Boolean = False
    ''' <summary>
    ''' The defaults are 16-bit samples at 11025 samples per second, in mono.
    ''' </summary>
    Private m_nResolution As Integer = 16
    Private m_nSampleRate As Integer = 11025
    Private m_bStereo As Boolean = False
    Private m_bShowButtons As Boolean = True
#End Region

#Region " Property Set/Get Methods "
    ' Property:  Default
    ' Purpose :  Get or Set the Default property.  The Default property indicates 
    '            whether or not the field will be displayed the next time the form
    '            is rendered.
    ' ----------------------------------------------------------------------------
    Public Property DefaultAA() As Boolean
        Get
            Return m_bDefault
        End Get
        Set(ByVal oValue As Boolean)
            m_bDefault = oValue
        End Set
    End Property

    ' Property:  Resolution
    ' Purpose :  Get or Set the Resolution property.  The Resolution property indicates
    '            how many bits will be captured with each audio sample.
    ' ----------------------------------------------------------------------------
    Public Property Resolution() As Integer
        Get
            Return m_nResolution
        End Get
        Set(ByVal nValue As Integer)
            m_nResolution = nValue
        End Set
    End Property

    ' Property:  SampleRate
    ' Purpose :  Get or Set the SampleRate property.  The SampleRate property
    '            indicates how many samples per second will be taken for each
    '            audio recording.
    ' ----------------------------------------------------------------------------
    Public Property SampleRate() As Integer
        Get
            Return m_nSampleRate
        End Get
        Set(ByVal nValue As Integer)
            m_nSampleRate = nValue
        End Set
    End Property

    ' Property:  Stereo
    ' Purpose :  Get or Set the Stereo property.  The Stereo property indicates
    '            whether the audio annotation will store mono or stereo audio.
    ' ----------------------------------------------------------------------------
    Public Property Stereo() As Boolean
        Get
            Return m_bStereo
        End Get
        Set(ByVal bValue As Boolean)
            m_bStereo = bValue
        End Set
    End Property

    ' Property:  ShowButtons
    ' Purpose :  Get or Set the ShowButtons property.  The ShowButtons property
    '            indicates whether the audio buttons will be shown on the form.
    ' ----------------------------------------------------------------------------
    Public Property ShowButtons() As Boolean
        Get
            Return m_bShowButtons
        End Get
        Set(ByVal bValue As Boolean)
            m_bShowButtons = bValue
        End Set
    End Property

#End Region

#Region " Constructors and Initialization "
    ' Constructor: Default constructor.
    ' Purpose : Initializes the object
    ' -------------------------------------
    Sub New()
        ' The base constructor runs first, so the type, runtime name and icon set below override
        ' the base defaults.
        MyBase.New()

        'set defaults
        m_shapeType = MFForm.ShapeType.AudioAnnotation
        m_strRuntimeTypeName = "AudioAnnotation"
        ' The index of this control's icon in the designer's image list.
        m_nIconIndex = 17
    End Sub
#End Region

#Region " Public Methods "
    ' Subroutine: WriteXML
    ' Purpose: Adds XML to the file representing the audio annotation
    ' object
    ' -------------------------------------
    Public Overloads Sub WriteXML(ByVal xfile As Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
        ' Enter it into the stream
        xfile.WriteStartElement("AUDIO_ANNOTATION")

        ' Write attributes (properties) 
        xfile.WriteAttributeString("NAME", m_strName)
        xfile.WriteAttributeString("TAB_ORDER", CStr(m_nTabOrder))
        xfile.WriteAttributeString("DESCRIPTION", m_strDescription)

        xfile.WriteAttributeString("CAPTION", m_strCaption)

        xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
        ' When the display is neither Above nor Below, the attribute is left out.
        If m_nWebDescriptionDisplay = DescriptionDisplay.Above Then
            xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
        ElseIf m_nWebDescriptionDisplay = DescriptionDisplay.Below Then
            xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
        End If

        If m_nWebCaptionDisplay = CaptionDisplay.Display Then
            xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
        ElseIf m_nWebCaptionDisplay = CaptionDisplay.Hide Then
            xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
        End If

        If m_bWebAutoCorrect Then
            xfile.WriteAttributeString("WEBAUTOCORRECT", "YES")
        Else
            xfile.WriteAttributeString("WEBAUTOCORRECT", "NO")
        End If
        If m_bWebAutoCaps Then
            xfile.WriteAttributeString("WEBAUTOCAPS", "YES")
        Else
            xfile.WriteAttributeString("WEBAUTOCAPS", "NO")
        End If

        If m_bWebAutoExpand Then
            xfile.WriteAttributeString("WEBAUTOEXPAND", "YES")
        Else
            xfile.WriteAttributeString("WEBAUTOEXPAND", "NO")
        End If


        If m_bWebTextBox = True Then
            xfile.WriteAttributeString("WEB_DISPLAY_TEXT_BOX", "YES")
        Else
            xfile.WriteAttributeString("WEB_DISPLAY_TEXT_BOX", "NO")
        End If

        If m_bDefault Then
            xfile.WriteAttributeString("DEFAULT", "YES")
        Else
            xfile.WriteAttributeString("DEFAULT", "NO")
        End If

        If m_bStereo Then
            xfile.WriteAttributeString("STEREO", "YES")
        Else
            xfile.WriteAttributeString("STEREO", "NO")
        End If

        ' CARRYOVER is written only when it is set. Unlike the other flags, it never appears as
        ' "NO".
        If m_bCarryover Then
            xfile.WriteAttributeString("CARRYOVER", "YES")
        End If

        xfile.WriteAttributeString("RESOLUTION", CStr(m_nResolution))
        xfile.WriteAttributeString("SAMPLE_RATE", CStr(m_nSampleRate))

        ' Get and convert the geometric info (position and size)
        Dim int_left, int_right As Integer
        Dim int_top, int_bottom As Integer
        Dim sng_x As Single
        Dim sng_y As Single
        Dim sng_width As Single
        Dim sng_height As Single
        Dim xshape As POLARDRAW20Lib.Shape
        ' The shape is looked up by ID on the active page only, so this control's shape must be on
        ' that page.
        xshape = CType(xpd.ActivePage, POLARDRAW20Lib.IPDPage).Shapes.ItemFromID(m_nShapeID)
        int_left = CType(xshape, POLARDRAW20Lib.IPDShape).Left
        int_right = CType(xshape, POLARDRAW20Lib.IPDShape).Right
        int_top = CType(xshape, POLARDRAW20Lib.IPDShape).Top
        int_bottom = CType(xshape, POLARDRAW20Lib.IPDShape).Bottom

        ' Min and Abs keep the position at the top-left corner and the size positive, whichever
        ' corner the shape was drawn from. For example, 1000 units becomes 1.764.
        sng_x = Math.Min(int_left, int_right) * 0.001764
        sng_y = Math.Min(int_top, int_bottom) * 0.001764
        sng_width = Math.Abs(int_right - int_left) * 0.001764
        sng_height = Math.Abs(int_bottom - int_top) * 0.001764
        xfile.WriteAttributeString("POSITION", Culture.SingleToString(sng_x, "0.00") & "," & Culture.SingleToString(sng_y, "0.00"))
        xfile.WriteAttributeString("SIZE", Culture.SingleToString(sng_width, "0.00") & "," & Culture.SingleToString(sng_height, "0.00"))

        If m_bShowButtons Then
            xfile.WriteAttributeString("SHOW_BUTTONS", "YES")
        Else
            xfile.WriteAttributeString("SHOW_BUTTONS", "NO")
        End If

        If m_strXPath <> "" Then
            xfile.WriteAttributeString("XPATH", m_strXPath)
        End If

        'Common attributes
        WriteCommonXML(xfile, sng_x, sng_y, sng_width, sng_height, False)
        ' End the element
        xfile.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Returns "" unless Required. The field is referred to by its name with a leading underscore.
    ''' </summary>
    Public Overrides Function BuildAutoScript() As String
        Dim strScript As New Text.StringBuilder
        If Required Then strScript.Append("       Me.FormControlRequired(_" & m_strName & ", (_" & m_strName & ".HasRecordings))" & vbCrLf)
        Return strScript.ToString
    End Function
#End Region

End Class
