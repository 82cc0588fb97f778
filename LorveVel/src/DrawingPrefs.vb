''' <summary>
''' Holds a serializable set of drawing defaults in three groups: a general font and line set, a
''' CB-prefixed set that adds fill, geometry and style fields, and a CT-prefixed set, plus a list of
''' custom colors. Every value lives in a private field whose initializer supplies its default, so a
''' freshly constructed instance is already usable. Colors are stored as Color but read and written
''' through Integer ARGB properties. Copy pulls field values from another instance and caps the
''' custom color list at sixteen entries.
''' </summary>
<Serializable()> Public Class DrawingPrefs
    ''' <summary>
    ''' Copy does not take this name over, so an instance keeps its own style name when values are
    ''' copied into it.
    ''' </summary>
    Private m_strStyleName As String = ""

    Private m_strFontTypeface As String = "Arial"
    ''' <summary>
    ''' Stored as a Color; the Int properties convert it, so Color.Black reads back as -16777216,
    ''' which is hex FF000000: alpha 255 with zero red, green and blue.
    ''' </summary>
    Private m_nFontColor As Color = Color.Black
    Private m_nFontStyle As FontStyle = FontStyle.Regular
    Private m_nFontSize As Integer = 12
    ''' <summary>
    ''' Widths and sizes are stored exactly as given, with no range check, so zero or negative
    ''' values pass through unchanged.
    ''' </summary>
    Private m_fLineWidth As Single = 0.5
    Private m_nLineColor As Color = Color.Black

    Private m_strCBFontTypeface As String = "Arial"
    Private m_nCBFontColor As Color = Color.Black
    Private m_nCBFontStyle As FontStyle = FontStyle.Regular
    Private m_nCBFontSize As Integer = 12
    Private m_fCBLineWidth As Single = 0.5
    Private m_nCBLineColor As Color = Color.Black
    Private m_bCBFilled As Boolean = False
    ''' <summary>
    ''' Transparent has alpha 0, so CBFillColor reads 16777215 (hex 00FFFFFF) until it is set;
    ''' m_bCBFilled is a separate flag and nothing in this class ties the two together.
    ''' </summary>
    Private m_nCBFillColor As Color = Color.Transparent
    Private m_strCBGeometry As String = ""
    Private m_nCBStyle As Integer = 0

    Private m_strCTFontTypeface As String = "Arial"
    Private m_nCTFontColor As Color = Color.Black
    Private m_nCTFontStyle As FontStyle = FontStyle.Regular
    Private m_fCTLineWidth As Single = 0.5
    Private m_nCTLineColor As Color = Color.Black

    Private m_strCTGeometry As String = ""
    Private m_nCTStyle As Integer = 0

    ''' <summary>
    ''' Created with the instance and never replaced, only cleared and refilled in place by Copy, so
    ''' a reference handed out by CustomColors stays the live list.
    ''' </summary>
    Private m_aryCustomColors As New ArrayList

    Public Property StyleName() As String
        Get
            Return m_strStyleName
        End Get
        Set(ByVal Value As String)
            m_strStyleName = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy; callers add and remove entries directly, and a later Copy
    ''' clears it under them.
    ''' </summary>
    Public ReadOnly Property CustomColors() As ArrayList
        Get
            Return m_aryCustomColors
        End Get
    End Property

    Public Property FontTypeface() As String
        Get
            Return m_strFontTypeface
        End Get
        Set(ByVal Value As String)
            m_strFontTypeface = Value
        End Set
    End Property

    Public Property FontStyle() As FontStyle
        Get
            Return m_nFontStyle
        End Get
        Set(ByVal Value As FontStyle)
            m_nFontStyle = Value
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_nFontSize
        End Get
        Set(ByVal Value As Integer)
            m_nFontSize = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores Color.FromArgb of the integer, which gives an unnamed color: after
    ''' FontColorInt = Color.Red.ToArgb the field has Red's ARGB but does not compare equal to
    ''' Color.Red with =, because Color equality also checks the name.
    ''' </summary>
    Public Property FontColorInt() As Integer
        Get
            Return m_nFontColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            m_nFontColor = Color.FromArgb(Value)
        End Set
    End Property

    Public Property LineWidth() As Single
        Get
            Return m_fLineWidth
        End Get
        Set(ByVal Value As Single)
            m_fLineWidth = Value
        End Set
    End Property

    Public Property LineColorInt() As Integer
        Get
            Return m_nLineColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            m_nLineColor = Color.FromArgb(Value)
        End Set
    End Property

    'Checkbox preferences
    Public Property CBFontTypeface() As String
        Get
            Return m_strCBFontTypeface
        End Get
        Set(ByVal Value As String)
            m_strCBFontTypeface = Value
        End Set
    End Property

    Public Property CBFontStyle() As FontStyle
        Get
            Return m_nCBFontStyle
        End Get
        Set(ByVal Value As FontStyle)
            m_nCBFontStyle = Value
        End Set
    End Property

    Public Property CBFontSize() As Integer
        Get
            Return m_nCBFontSize
        End Get
        Set(ByVal Value As Integer)
            m_nCBFontSize = Value
        End Set
    End Property

    Public Property CBFontColorInt() As Integer
        Get
            Return m_nCBFontColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            m_nCBFontColor = Color.FromArgb(Value)
        End Set
    End Property

    Public Property CBLineWidth() As Single
        Get
            Return m_fCBLineWidth
        End Get
        Set(ByVal Value As Single)
            m_fCBLineWidth = Value
        End Set
    End Property

    Public Property CBLineColorInt() As Integer
        Get
            Return m_nCBLineColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            m_nCBLineColor = Color.FromArgb(Value)
        End Set
    End Property

    Public Property CBGeometry() As String
        Get
            Return m_strCBGeometry
        End Get
        Set(ByVal Value As String)
            m_strCBGeometry = Value
        End Set
    End Property

    Public Property CBStyle() As Integer
        Get
            Return m_nCBStyle
        End Get
        Set(ByVal Value As Integer)
            m_nCBStyle = Value
        End Set
    End Property

    Public Property CTGeometry() As String
        Get
            Return m_strCTGeometry
        End Get
        Set(ByVal Value As String)
            m_strCTGeometry = Value
        End Set
    End Property

    Public Property CTStyle() As Integer
        Get
            Return m_nCTStyle
        End Get
        Set(ByVal Value As Integer)
            m_nCTStyle = Value
        End Set
    End Property


    ' Checktext preferences
    Public Property CTFontTypeface() As String
        Get
            Return m_strCTFontTypeface
        End Get
        Set(ByVal Value As String)
            m_strCTFontTypeface = Value
        End Set
    End Property

    Public Property CTFontStyle() As FontStyle
        Get
            Return m_nCTFontStyle
        End Get
        Set(ByVal Value As FontStyle)
            m_nCTFontStyle = Value
        End Set
    End Property

    Public Property CTFontColorInt() As Integer
        Get
            Return m_nCTFontColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            m_nCTFontColor = Color.FromArgb(Value)
        End Set
    End Property

    Public Property CTLineWidth() As Single
        Get
            Return m_fCTLineWidth
        End Get
        Set(ByVal Value As Single)
            m_fCTLineWidth = Value
        End Set
    End Property

    Public Property CTLineColorInt() As Integer
        Get
            Return m_nCTLineColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            m_nCTLineColor = Color.FromArgb(Value)
        End Set
    End Property

    Public Property CBFilled() As Boolean
        Get
            Return m_bCBFilled
        End Get
        Set(ByVal value As Boolean)
            m_bCBFilled = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other color properties its name has no Int suffix, yet it too reads and writes an
    ''' ARGB integer.
    ''' </summary>
    Public Property CBFillColor() As Integer
        Get
            Return m_nCBFillColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            m_nCBFillColor = Color.FromArgb(Value)
        End Set
    End Property

    ''' <summary>
    ''' Does nothing; every default comes from the field initializers.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads the private fields of xprefs directly, which is allowed within the same class; xprefs
    ''' must not be Nothing, or the first assignment throws a NullReferenceException.
    ''' </summary>
    Public Sub Copy(ByVal xprefs As DrawingPrefs)
        m_strFontTypeface = xprefs.m_strFontTypeface
        m_nFontColor = xprefs.m_nFontColor
        m_nFontStyle = xprefs.m_nFontStyle
        m_nFontSize = xprefs.m_nFontSize
        m_fLineWidth = xprefs.m_fLineWidth
        m_nLineColor = xprefs.m_nLineColor

        m_strCBFontTypeface = xprefs.m_strCBFontTypeface
        m_nCBFontColor = xprefs.m_nCBFontColor
        m_nCBFontStyle = xprefs.m_nCBFontStyle
        m_nCBFontSize = xprefs.m_nCBFontSize
        m_fCBLineWidth = xprefs.m_fCBLineWidth
        m_nCBLineColor = xprefs.m_nCBLineColor
        m_strCBGeometry = xprefs.m_strCBGeometry
        m_nCBStyle = xprefs.m_nCBStyle

        m_strCTFontTypeface = xprefs.m_strCTFontTypeface
        m_nCTFontColor = xprefs.m_nCTFontColor
        m_nCTFontStyle = xprefs.m_nCTFontStyle
        m_fCTLineWidth = xprefs.m_fCTLineWidth
        m_nCTLineColor = xprefs.m_nCTLineColor
        m_strCTGeometry = xprefs.m_strCTGeometry
        m_nCTStyle = xprefs.m_nCTStyle

        ' copy the custom colors
        If xprefs.m_aryCustomColors.Count > 0 Then
            ' Only a non-empty source list replaces the current one; copying from an instance with
            ' no custom colors leaves this list as it was.
            m_aryCustomColors.Clear()
            ' Caps the copy at sixteen entries: a source with 20 colors gives nLast = Min(15, 19)
            ' = 15, copying indices 0 to 15, while a source with 3 gives Min(15, 2) = 2, copying
            ' all three.
            Dim nLast As Integer = Math.Min(15, xprefs.m_aryCustomColors.Count - 1)
            For i As Integer = 0 To nLast Step 1
                m_aryCustomColors.Add(xprefs.m_aryCustomColors(i))
            Next
        End If
    End Sub

End Class
